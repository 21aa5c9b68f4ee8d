Imports System.Configuration
Imports System.Reflection
Imports Infrastructure
Imports Utilities
Imports Utilities.UtilitiesHelper

''' <summary>
''' The front end's globals and shared helpers, and its start. Each gbln, gint, glng and gstr
''' setting is read at start from the appSettings key of the same name in the settings file, but
''' gstrTransactionPwd, the password once entered, which only frmLockTerminal sets.
''' </summary>
Public Module modMDI

#Region " Objects "
    Public gfrmMDIMain As frmMDI
    Public gobjBusinessLogic As BusinessLogic
    Public gobjUtilityEMS As UtilityEMS
    Public gobjUtilityScript As UtilityScript
    Public gobjUtilityLoginDetails As UtilityLoginDetails
    Public gobjGetDataForStocks As DataForStocks.GetDataForStocks
    ''' <summary>
    ''' The connection to DirectController: feed subscriptions go out on it, and each line it sends
    ''' is raised by its MessageReceived (on the reading thread), where the parts that read feed
    ''' lines add their handlers.
    ''' </summary>
    Public gobjDirectControllerSocket As ClientSocket
    ''' <summary>
    ''' The user's local SQL Server transaction database, opened at start in LDB mode (gblnLDBSelf or
    ''' gblnLDBAll), where each 61 line's last traded price is kept (LDB.CurrentMarketByPrice).
    ''' </summary>
    Public gobjLDBConnection As System.Data.SqlClient.SqlConnection
    Private mobjCurrentMarketByPrice As New LDB.CurrentMarketByPrice()
    ''' <summary>The order socket. Nothing in the settings names an order server, so it stays unconnected and orders take HTTP.</summary>
    Public gobjInteractiveSocket As New ClientSocket()
    ''' <summary>Open popup windows by form name; gstrActivePopupWin names the one in front.</summary>
    Public gfrmPopupWinColl As New Hashtable()
    Public gstrActivePopupWin As String = ""
#End Region

#Region " Settings "
    Public BROKER_ID As String = ""
    Public gstrMyTitle As String = ""
    Public gstrAccountPrefix As String = ""
    Public gstrFNOInstrumentName As String = ""
    Public gstrMaxOrderQuantity As String = ""
    Public gstrMinOrderQuantity As String = ""
    Public gstrMaxOrderValue As String = ""
    Public gstrOrdRetentionStatus As String = ""
    Public gstrOrderKey1 As String = ""
    Public gstrOrderKey2 As String = ""
    Public gstrSetFocusOnControl As String = ""
    Public gstrTransactionPwd As String = ""

    Public gblnAllowNLTOrders As Boolean
    Public gblnConnectOnHTTP As Boolean
    Public gblnControlOnOrderEntry As Boolean
    Public gblnCustomOrderEntryKeys As Boolean
    Public gblnDefaultSettingOfDelivery As Boolean
    Public gblnDefaultSettingOfProClientIfApplicable As Boolean
    Public gblnDisallowOrderEntryForSelfFOR_C_OR_T As Boolean
    Public gblnInstitutionalOrders As Boolean
    Public gblnIVRS_Configured As Boolean
    Public gblnLDBAll As Boolean
    Public gblnLDBSelf As Boolean
    Public gblnMarketWatchLocal As Boolean
    Public gblnOrdOverTCP As Boolean
    Public gblnProOrders As Boolean
    Public gblnPromptIf_T_GroupScrip As Boolean
    Public gblnSendOrderOverInteractiveIP As Boolean
    Public gblnShowOrderDetails As Boolean
    Public gblnShowOrderSent As Boolean
    Public gblnShowSingleLineBroadCast As Boolean
    Public gblnSpeculative As Boolean
    Public gblnUseDefaultDQ As Boolean
    Public gblnUseDefaultDQPercent As Boolean
    Public gblnUseDefaultPrice As Boolean
    Public gblnUseDefaultProtectionPercentage As Boolean
    Public gblnUseDefaultQuantity As Boolean

    Public gintHighlightedDecInMBPMW As Integer
    ''' <summary>Milliseconds between two accepted order keys.</summary>
    Public gintOrderDelayTime As Integer
    Public glngDQPercentage As Long
    Public glngDefaultDisclosedQuantity As Long
    Public glngDefaultPrice As Long
    Public glngDefaultQuantity As Long
    ''' <summary>Fractional, kept with the decimals it is written with ("0.0000").</summary>
    Public glngDefaultProtectionPercentage As Decimal
#End Region

    Private Declare Function SetFocus Lib "user32" (ByVal hwnd As IntPtr) As IntPtr

    ''' <summary>
    ''' Win32 SetFocus, for every screen of the front end. Off Windows (EntryPointNotFoundException or
    ''' DllNotFoundException) focus stays where it is and the caller goes on.
    ''' </summary>
    Public Function Putfocus(ByVal hwnd As IntPtr) As IntPtr
        Try
            Return SetFocus(hwnd)
        Catch ex As EntryPointNotFoundException
        Catch ex As DllNotFoundException
        End Try
        Return IntPtr.Zero
    End Function

    Public Enum MBPMessageCalledFrom
        MultiLegOrderEntry
    End Enum

#Region " Start "
    Public Sub Main()
        Application.EnableVisualStyles()
        Start(System.Reflection.Assembly.GetExecutingAssembly().Location & ".config")
        Application.Run(gfrmMDIMain)
    End Sub

    ''' <summary>
    ''' Reads the settings file, fills the login details and the globals, initialises the shared
    ''' helpers, connects to DirectController and creates the main window (not shown).
    ''' </summary>
    Public Sub Start(ByVal pstrSettingsFile As String)
        Dim lobjMap As New ExeConfigurationFileMap()
        lobjMap.ExeConfigFilename = pstrSettingsFile
        Dim lobjSettings As KeyValueConfigurationCollection = ConfigurationManager.OpenMappedExeConfiguration(lobjMap, ConfigurationUserLevel.None).AppSettings.Settings

        For Each lobjField As FieldInfo In GetType(modMDI).GetFields(BindingFlags.Public Or BindingFlags.Static)
            If lobjSettings(lobjField.Name) IsNot Nothing AndAlso lobjField.Name <> "gstrTransactionPwd" AndAlso (lobjField.Name = "BROKER_ID" OrElse _
               lobjField.Name.StartsWith("gbln") OrElse lobjField.Name.StartsWith("gint") OrElse lobjField.Name.StartsWith("glng") OrElse lobjField.Name.StartsWith("gstr")) Then
                lobjField.SetValue(Nothing, Convert.ChangeType(lobjSettings(lobjField.Name).Value, lobjField.FieldType, Globalization.CultureInfo.InvariantCulture))
            End If
        Next

        gobjUtilityLoginDetails = UtilityLoginDetails.GETInstance
        gobjUtilityLoginDetails.UserId = CLng(Setting(lobjSettings, "UserId"))
        gobjUtilityLoginDetails.UserLoginId = Setting(lobjSettings, "LoginId")
        gobjUtilityLoginDetails.LoginKeyValue = Setting(lobjSettings, "LoginKey")
        gobjUtilityLoginDetails.UserType = Setting(lobjSettings, "UserType")
        gstrUserTransactionPwd = Setting(lobjSettings, "TransactionPassword")
        ' The user's window placements, which the screens that keep them take as they load.
        GUI.FormDetails.WindowsLocationAndSize = If(gblnLDBSelf OrElse gblnLDBAll, UserWindowSettingsSQL.GetWindowsLocationAndSize(gobjUserScreenFieldsConn, gobjUtilityLoginDetails.UserId), _
            UserWindowSettings.GetWindowsLocationAndSize(gobjSQLLiteUserScreenFieldsCon, gobjUtilityLoginDetails.UserId))
        GUI.FormDetails.SaveWindowsLocationAndSize = True

        gobjUtilityEMS = UtilityEMS.GetInstance
        InitializeEMS(Setting(lobjSettings, "ExchangeMarketSegments"))
        gobjUtilityScript = UtilityScript.GetInstance
        BuySellCashControl.SymbolEquityNse = gobjUtilityScript.GetScriptSymbols(Constants.General.EX_NSE_VALUE, Constants.General.MKT_EQUITY_VALUE, "", "", False, False)
        BuySellCashControl.SymbolEquityBse = gobjUtilityScript.GetScriptSymbols(Constants.General.EX_BSE_VALUE, Constants.General.MKT_EQUITY_VALUE, "", "", False, False)
        BuySellCashControl.SEGMENT_VALUES = Setting(lobjSettings, "SEGMENT_VALUES")
        ' The exchange every ticket opens a new order on, when the flag is set (False and empty when absent).
        Boolean.TryParse(Setting(lobjSettings, "ALWAYS_USE_DEFAULT_EXCHANGE"), BuySellControl.ALWAYS_USE_DEFAULT_EXCHANGE)
        BuySellControl.DEFAULT_EXCHANGE = Setting(lobjSettings, "DEFAULT_EXCHANGE")
        BuySellCashControl.ALWAYS_USE_DEFAULT_EXCHANGE = BuySellControl.ALWAYS_USE_DEFAULT_EXCHANGE
        BuySellCashControl.DEFAULT_EXCHANGE = BuySellControl.DEFAULT_EXCHANGE
        BuySellFuturesControl.ALWAYS_USE_DEFAULT_EXCHANGE = BuySellControl.ALWAYS_USE_DEFAULT_EXCHANGE
        BuySellFuturesControl.DEFAULT_EXCHANGE = BuySellControl.DEFAULT_EXCHANGE

        gobjBusinessLogic = New BusinessLogic()

        gobjGetDataForStocks = DataForStocks.GetDataForStocks.GetInstance
        gobjGetDataForStocks.UserId = gobjUtilityLoginDetails.UserId
        gobjGetDataForStocks.ConnectionParameters.LoginKeyValue = gobjUtilityLoginDetails.LoginKeyValue
        If Setting(lobjSettings, DataForStocks.ConnectionParameters.SETTING_SERVLET_SERVER_URL) <> "" Then
            gobjGetDataForStocks.ConnectionParameters.ServletServerURL = Setting(lobjSettings, DataForStocks.ConnectionParameters.SETTING_SERVLET_SERVER_URL)
        End If

        gobjDirectControllerSocket = New ClientSocket()
        If gblnLDBSelf OrElse gblnLDBAll Then
            LDB.CurrentMarketByPrice.mstrAppPath = Application.StartupPath
            LDB.CurrentMarketByPrice.OpenTable(gobjLDBConnection, gobjUtilityLoginDetails.UserId, True)
            AddHandler gobjDirectControllerSocket.MessageReceived, AddressOf SaveLTP
        End If
        If gobjDirectControllerSocket.Connect(Setting(lobjSettings, "DirectControllerIP"), CInt(Setting(lobjSettings, "DirectControllerPort"))) Then
            gobjDirectControllerSocket.send("CONNECT|" & gobjUtilityLoginDetails.UserId & "|" & gobjUtilityLoginDetails.LoginKeyValue, True)
        End If

        gfrmMDIMain = New frmMDI()
        gfrmMDIMain.Text = gstrMyTitle & " - " & gobjUtilityLoginDetails.UserLoginId
        gfrmMDIMain.StartUserAlerts(IO.Path.Combine(IO.Path.GetDirectoryName(pstrSettingsFile), frmMDI.USER_ALERTS_FILE), gobjUtilityLoginDetails.UserId)
    End Sub

    ''' <summary>Keeps the last traded price of each 61 line DirectController sends (LDB mode).</summary>
    Private Sub SaveLTP(ByVal pstrMessage As String)
        Dim lstrFields() As String = pstrMessage.Split("|"c)
        If lstrFields(0) = "61" Then mobjCurrentMarketByPrice.SaveLTP_FromBroadCast(gobjLDBConnection, gobjUtilityLoginDetails.UserId, lstrFields)
    End Sub

    Private Function Setting(ByVal pobjSettings As KeyValueConfigurationCollection, ByVal pstrKey As String) As String
        If pobjSettings(pstrKey) Is Nothing Then Return ""
        Return pobjSettings(pstrKey).Value
    End Function

    ''' <summary>
    ''' Marks the exchange, market and segment combinations the user trades, given as
    ''' "exchangeId:marketId:segmentId" triples separated by commas (ids are positions in
    ''' UtilityEMS's tables).
    ''' </summary>
    Private Sub InitializeEMS(ByVal pstrCombinations As String)
        Dim lintMaxMarketId As Integer = gobjUtilityEMS.MARKETS.Length - 1
        Dim lintMaxSegmentId As Integer = gobjUtilityEMS.SEGMENTS.Length - 1
        Dim larrExchanges(gobjUtilityEMS.EXCHANGES.Length - 1) As Integer
        Dim larrMarkets(larrExchanges.Length - 1, lintMaxMarketId) As Integer
        Dim larrSegments(larrExchanges.Length - 1, lintMaxMarketId, lintMaxSegmentId) As Integer
        For Each lstrCombination As String In pstrCombinations.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim lstrIds() As String = lstrCombination.Trim().Split(":"c)
            Dim lintExchange As Integer = CInt(lstrIds(0)), lintMarket As Integer = CInt(lstrIds(1)), lintSegment As Integer = CInt(lstrIds(2))
            larrExchanges(lintExchange) = lintExchange
            larrMarkets(lintExchange, lintMarket) = lintMarket
            larrSegments(lintExchange, lintMarket, lintSegment) = lintSegment
        Next
        gobjUtilityEMS.InitializeEMS(larrExchanges, larrMarkets, larrSegments, lintMaxMarketId, lintMaxSegmentId)
    End Sub

#End Region

#Region " Helpers "
    Public Function MessageBox_Show(ByVal pobjOwner As Form, ByVal pstrText As String, ByVal pstrCaption As String, ByVal pstrTitle As String, ByVal penmIcon As MessageBoxIcon) As DialogResult
        Return MessageBox_Show(pobjOwner, pstrText, pstrCaption, pstrTitle, MessageBoxButtons.OK, penmIcon)
    End Function

    ''' <summary>The caption is the program's title; the title names the screen that asks.</summary>
    Public Function MessageBox_Show(ByVal pobjOwner As Form, ByVal pstrText As String, ByVal pstrCaption As String, ByVal pstrTitle As String, ByVal penmButtons As MessageBoxButtons, ByVal penmIcon As MessageBoxIcon) As DialogResult
        Return MessageBox.Show(pobjOwner, pstrText, pstrCaption & " - " & pstrTitle, penmButtons, penmIcon)
    End Function

    ''' <summary>Fills the order retention choices.</summary>
    Public Sub FillEOD(ByVal pcboRetention As ComboBox)
        pcboRetention.Items.Clear()
        pcboRetention.Items.AddRange(New Object() {"EOSESS", "EOSTLM", "EOTODY"})
    End Sub

    ''' <summary>Right-pads the value with spaces to the width.</summary>
    Public Function appendBlankSpaces(ByVal pstrValue As String, ByVal pintWidth As Integer) As String
        Return CStr(pstrValue).PadRight(pintWidth)
    End Function

    Public Function GetDataFromServer(ByVal pstrServlet As String, ByVal pstrNames() As String, ByVal pstrValues() As String, Optional ByVal pblnFlag As Boolean = False, _
                                      Optional ByVal pobjCallback As HTTPRequestHelper.HTTPHelper.ResponseReturned = Nothing, Optional ByVal pblnFlag2 As Boolean = False, Optional ByVal pstrExtra As String = "") As String
        Return gobjGetDataForStocks.GetDataFromServer(pstrServlet, pstrNames, pstrValues, pblnFlag, pobjCallback)
    End Function

    ''' <summary>The servlet client holds one server address, so this posts where GetDataFromServer does.</summary>
    Public Function GetDataFromInteractiveServer(ByVal pstrServlet As String, ByVal pstrNames() As String, ByVal pstrValues() As String, Optional ByVal pblnFlag As Boolean = False, _
                                      Optional ByVal pobjCallback As HTTPRequestHelper.HTTPHelper.ResponseReturned = Nothing, Optional ByVal pblnFlag2 As Boolean = False, Optional ByVal pstrExtra As String = "") As String
        Return gobjGetDataForStocks.GetDataFromServer(pstrServlet, pstrNames, pstrValues, pblnFlag, pobjCallback)
    End Function

    ''' <summary>
    ''' After a popup closes, focus goes to the popup in front, else to the active MDI child, else to
    ''' the main window.
    ''' </summary>
    Public Sub ShiftBetweenPopupWindowsOnEscape(ByVal pblnOnEscape As Boolean)
        Dim lfrmPopup As Form = TryCast(gfrmPopupWinColl(gstrActivePopupWin), Form)
        If lfrmPopup IsNot Nothing AndAlso lfrmPopup.Visible Then
            lfrmPopup.Activate()
        ElseIf gfrmMDIMain.ActiveMdiChild IsNot Nothing Then
            gfrmMDIMain.ActiveMdiChild.Activate()
        Else
            gfrmMDIMain.Activate()
        End If
    End Sub

    ''' <summary>
    ''' The line that opens (or closes) the market depth of one script, from "market||token||exchange".
    ''' </summary>
    Public Function GetMBPMessageString(ByVal penmCalledFrom As MBPMessageCalledFrom, ByVal pblnOpen As Boolean, ByVal pstrKey As String) As String
        Dim lstrParts() As String = pstrKey.Split(New String() {"||"}, StringSplitOptions.None)
        Dim lstrToken As String = lstrParts(1)
        Dim lstrScript As String = lstrToken & "^" & gobjUtilityEMS.GetExchangeId(lstrParts(2)) & "^" & lstrParts(0) & "^" & lstrToken & "^0"
        Return If(pblnOpen, "OPENMBP", "CLOSEMBP") & "|" & gobjUtilityLoginDetails.UserId & "|" & gobjUtilityLoginDetails.LoginKeyValue & "|" & lstrScript
    End Function

    ''' <summary>Sends a line to DirectController.</summary>
    Public Sub SendMessagesOverSocket(ByVal pstrMessage As String)
        If gobjDirectControllerSocket IsNot Nothing AndAlso gobjDirectControllerSocket.ConnectedToServer Then
            gobjDirectControllerSocket.send(pstrMessage, True)
        End If
    End Sub
#End Region

End Module
