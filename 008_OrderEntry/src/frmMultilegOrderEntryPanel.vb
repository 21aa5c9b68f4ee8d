Imports System.Collections
Imports Utilities
Imports Utilities.UtilitiesHelper
Imports Utilities.CommonVariables
Imports Utilities.UtilityValidateChar
Imports System.Exception
Imports Search
Imports ContractSelector
Imports Constants
Imports Constants.General
Imports CommonDialog
Imports Infrastructure

Public Class frmMultilegOrderEntryPanel
    Inherits GUI.cmpForm
    ''' <summary>
    ''' Holds an exchange value as a String. It is assigned only in the Load handler, to
    ''' EX_INDIAINX_VALUE. Validation and key building compare against it, and it is converted with
    ''' CInt for the search form.
    ''' </summary>
    Private mintExchangeId As String
    ''' <summary>
    ''' Read only by FillClientTypes, where together with mblnInstitutionalClient it decides which
    ''' client types are offered and which one is preselected.
    ''' </summary>
    Public PRO_CLIENT_INDICATOR As Boolean
    ''' <summary>
    ''' Copied from the shared OrderEntry.BuySellControl setting when this instance is created, so a
    ''' later change to that setting does not reach an instance that already exists.
    ''' </summary>
    Public RETAIN_CLIENT As Boolean = OrderEntry.BuySellControl.RETAIN_CLIENT
    ''' <summary>
    ''' When true, FillClientTypes adds INSTITUTION to the client type list; when false, only CLIENT
    ''' and SPLCLI are offered.
    ''' </summary>
    Private mblnInstitutionalClient As Boolean
    ''' <summary>
    ''' Keeps the back office id that was in the box when Pro was checked, so that unchecking Pro
    ''' can put it back once.
    ''' </summary>
    Public mstrTempBackOfficeId As String = ""
    ''' <summary>
    ''' Written by SetRetainClient after a submit and by the BackOfficeIdChanged handler while
    ''' RETAIN_CLIENT is on; a blank id never overwrites it.
    ''' </summary>
    Public BACKOFFICE_ID_OF_PREVIOUS_ORDER As String = ""
    Public CLIENT_TYPE_OF_PREVIOUS_ORDER As String = ""
    ''' <summary>
    ''' Capacity group of the first leg. Every later leg must match it, and it is reset to "" when
    ''' the rows are cleared or fewer than two controls remain in pnlBase.
    ''' </summary>
    Public CapacityGroup As String = ""
    ''' <summary>
    ''' Market of the first leg; 0 means no leg fixes it yet. Once set, it is passed to the search
    ''' form to lock the market and used to reject cross-market legs.
    ''' </summary>
    Public MarketID As Integer = 0
    ''' <summary>
    ''' Number of leg rows currently in pnlBase. It goes up when a row is added and down in
    ''' pnlBase_ControlRemoved, and its parity after an add picks the default side: odd is BUY, even
    ''' is SELL.
    ''' </summary>
    Public Property TotalNoLeg As Integer = 0
    ''' <summary>
    ''' Upper limit on legs; both add paths skip further contracts once TotalNoLeg reaches it.
    ''' </summary>
    Private Property MaxLeg As Integer = 4
    ''' <summary>
    ''' Search dialog of the add in progress; ReceiveSelectedScript detaches its handler and sets
    ''' this back to Nothing.
    ''' </summary>
    Private mobjSearchedScriptSearchForm As frmSearchContracts
    ''' <summary>
    ''' Keys of the form "Id^ExchangeId^MarketId" for the legs on screen. They block adding the same
    ''' contract twice and list what SendCloseMessage unsubscribes; pnlBase_ControlRemoved removes a
    ''' key when its row goes.
    ''' </summary>
    Public mobjTokenList As New ArrayList
    ''' <summary>
    ''' Same values as the literal record number 5 and displacement 0 used in
    ''' GetRatebyCallingServlet.
    ''' </summary>
    Private Const RECORD_POSITION_SERVLETCALL As Integer = 5
    Private Const DISPLACEMENT_SERVLETCALL As Integer = 0
    ''' <summary>
    ''' Set in Load to OrderResponseArrived and passed with the AddMultiLegOrder request, so the
    ''' server's reply is handled there.
    ''' </summary>
    Private mobjMessageArrivedDelegate As HTTPRequestHelper.HTTPHelper.ResponseReturned
    ''' <summary>
    ''' Equals the number of FNOBuySellParameters members, 0 through 39.
    ''' </summary>
    Public Const NO_OF_PARAMETERS As Integer = 40
    Private Shared mobjTokenColl_For_OPENMBP As New ArrayList
#Region "Enum for the FNO Buy Sell Parameters"
    ''' <summary>
    ''' Slot positions in the name and value arrays. Leg one and the order-wide fields use these
    ''' ordinals directly. Each later leg reuses the ordinals Market through SolicitorPeriod plus an
    ''' offset of 41, 57 or 73, which gives consecutive 16-slot blocks starting at index 42; indexes
    ''' 40 and 41 stay Nothing.
    ''' </summary>
    Enum FNOBuySellParameters
        Destination = 0
        Market
        Token
        NseToken
        Symbol
        Name
        InstrumentType
        ExpiryDate
        StrikePrice
        OptionType
        Volume
        Price
        TriggerPrice
        VolumeRemaining
        BuySellIndicator
        DisclosedVolume
        SolicitorPeriod
        BackOfficeId
        Reason
        GoodTillCancel
        IOC
        UserId
        LoginId
        ProClientIndicator
        ParticipantCode
        TransactionCode
        OrderId
        OrderNumber
        Source
        RowState
        OrderType
        ClientType
        Settlor
        UserRemarks
        Series
        ExcelFlag
        GoodTillDate
        AON
        OEFIELD3
        TotalMultiLegOrders
    End Enum
#End Region
    ''' <summary>
    ''' Wires the reply delegate, gives the back office control the login details, fixes the
    ''' exchange, bolds the header labels, fills the client types and restores the saved screen
    ''' position.
    ''' </summary>
    Private Sub frmMultilegOrderEntryPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mobjMessageArrivedDelegate = AddressOf OrderResponseArrived
        ctlbackofficeid.LoginDetails = gobjBusinessLogic.LoginDetails
        gobjUtilityEMS.FillExchangeCombo(cboExchange, False)
        ' The exchange combo shows EX_INDIAINX and is disabled, so every later exchange branch in
        ' this form runs with that exchange.
        cboExchange.Text = EX_INDIAINX
        mintExchangeId = EX_INDIAINX_VALUE
        cboExchange.Enabled = False
        Dim lintCount As Integer
        ' Sets every control on the label panel to the panel's font family at 8 point bold.
        For lintCount = 0 To pnlLable.Controls.Count - 1
            pnlLable.Controls(lintCount).Font = New Font(pnlLable.Font.FontFamily.Name, 8, FontStyle.Bold)
        Next
        ' Runs after mintExchangeId is set, because FillClientTypes adds the leading blank entry
        ' only when the exchange is not BSE.
        FillClientTypes()
        ' The saved entry is looked up under the trimmed, upper-cased form name. Only the location
        ' is applied, because the height is driven by the number of legs.
        If GUI.FormDetails.WindowsLocationAndSize IsNot Nothing AndAlso GUI.FormDetails.WindowsLocationAndSize.ContainsKey(UCase(Me.Name.Trim)) Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = CType(GUI.FormDetails.WindowsLocationAndSize(UCase(Me.Name.Trim)), GUI.WindowLocationAndSize).Location
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the client type list from the two flags. The first entry is blank unless the
    ''' exchange is BSE, and INSTITUTION is listed only for institutional clients.
    ''' </summary>
    Private Sub FillClientTypes()
        ' The pro and institutional branch sets no text, so the fallback at the end of this method
        ' selects CLIENT.
        If PRO_CLIENT_INDICATOR AndAlso mblnInstitutionalClient Then
            cboClientType.Items.Clear()
            If Not mintExchangeId = EX_BSE_VALUE Then cboClientType.Items.Add("")
            cboClientType.Items.Add(INSTITUTION)
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
        ElseIf PRO_CLIENT_INDICATOR AndAlso Not mblnInstitutionalClient Then
            cboClientType.Items.Clear()
            If Not mintExchangeId = EX_BSE_VALUE Then cboClientType.Items.Add("")
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
            cboClientType.Text = CLIENT
        ElseIf Not PRO_CLIENT_INDICATOR AndAlso mblnInstitutionalClient Then
            cboClientType.Items.Clear()
            If Not mintExchangeId = EX_BSE_VALUE Then cboClientType.Items.Add("")
            cboClientType.Items.Add(INSTITUTION)
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
            cboClientType.Text = CLIENT
        ElseIf Not PRO_CLIENT_INDICATOR AndAlso Not mblnInstitutionalClient Then
            cboClientType.Items.Clear()
            If Not mintExchangeId = EX_BSE_VALUE Then cboClientType.Items.Add("")
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
            cboClientType.Text = CLIENT
        End If
        ' Catches any branch that left nothing selected, for example pro with institutional, and
        ' selects CLIENT as long as the list has entries.
        If cboClientType.SelectedIndex = -1 AndAlso cboClientType.Items.Count > 0 Then
            cboClientType.Text = CLIENT
        End If
    End Sub
    ''' <summary>
    ''' Checking Pro stores the entered back office id and shows BROKER_ID in a disabled
    ''' box. Unchecking restores the stored id once and then clears it.
    ''' </summary>
    Private Sub chkProClient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProClient.CheckedChanged
        If chkProClient.Checked Then
            cboClientType.Text = ""
            cboClientType.Enabled = False
            ' Saved before the box is overwritten with BROKER_ID; otherwise the client id would be
            ' lost when Pro is unchecked.
            mstrTempBackOfficeId = ctlbackofficeid.SubUserDetail
            ctlbackofficeid.SetTxtBackOfficeId = BROKER_ID
            ctlbackofficeid.Enabled = False
        Else
            ' The stored id is restored only once and then cleared, so a second uncheck without a
            ' new Pro check does not bring back an old id.
            If mstrTempBackOfficeId IsNot Nothing AndAlso mstrTempBackOfficeId.Trim().Length > 0 Then
                ctlbackofficeid.SetTxtBackOfficeId = mstrTempBackOfficeId
                mstrTempBackOfficeId = ""
            End If
            ' If the box still shows the broker id, for example when no id was stored, it is
            ' emptied so that a client order cannot go out under BROKER_ID.
            If (ctlbackofficeid.SubUserBackOfficeId.Trim().ToUpper() = BROKER_ID OrElse ctlbackofficeid.Text.Trim().ToUpper() = BROKER_ID) Then
                ctlbackofficeid.SetTxtBackOfficeId = ""
            End If
            ctlbackofficeid.Enabled = True
            ctlbackofficeid.ResetControlDisplay = True
            ' For DGCX the client type stays disabled even when Pro is off.
            If mintExchangeId = EX_DGCX_VALUE Then
                cboClientType.Enabled = False
            Else
                cboClientType.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' With RETAIN_CLIENT on, records each non-blank sub-user entry as the id to reuse for the next
    ''' order.
    ''' </summary>
    Private Sub ctlBackOfficeId_BackOfficeIdChanged() Handles ctlbackofficeid.BackOfficeIdChanged
        If RETAIN_CLIENT Then
            If Not String.IsNullOrWhiteSpace(ctlbackofficeid.SubUserDetail) Then
                BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlbackofficeid.SubUserDetail
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens a multi-select contract search that reports back through ReceiveSelectedScript. The
    ''' exchange is always locked, and the market is locked once a first leg has set MarketID.
    ''' </summary>
    Private Sub btnAddLeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLeg.Click
        mobjSearchedScriptSearchForm = New frmSearchContracts()
        mobjSearchedScriptSearchForm.Caller = Me
        mobjSearchedScriptSearchForm.ReceiveFunctionName = "ReceiveSelectedScript"
        mobjSearchedScriptSearchForm.MultiSelect = True
        mobjSearchedScriptSearchForm.Show()
        mobjSearchedScriptSearchForm.Focus()
        mobjSearchedScriptSearchForm.ExchangeId = CInt(mintExchangeId)
        mobjSearchedScriptSearchForm.FixExchange()
        If MarketID > 0 Then
            mobjSearchedScriptSearchForm.MarketId = MarketID
            mobjSearchedScriptSearchForm.FixMarket()
        End If
        Dim lobjMultiLegOrderEntryControl As MultiLegOrderEntryControl
        ' Count above 1 means at least one leg exists. The search is then limited to the first
        ' leg's capacity group and preloaded with the symbol of the most recently added row.
        If pnlBase.Controls.Count > 1 Then
            lobjMultiLegOrderEntryControl = DirectCast(pnlBase.Controls.Item(pnlBase.Controls.Count - 1), MultiLegOrderEntryControl)
            mobjSearchedScriptSearchForm.CapacityGroup = CapacityGroup
            mobjSearchedScriptSearchForm.FixCapacityGroup()
            mobjSearchedScriptSearchForm.FindScrip(lobjMultiLegOrderEntryControl.ScriptDetail.Symbol, "", "", "", "", True)
        End If
        mobjSearchedScriptSearchForm.Activate()
        ' The handler is attached after the dialog is shown. ReceiveSelectedScript removes it in
        ' its Finally block, so each add uses a fresh dialog with one handler.
        AddHandler mobjSearchedScriptSearchForm.SelectionFinished, AddressOf ReceiveSelectedScript
    End Sub
    ''' <summary>
    ''' Stores the sub-user and client type of the order just submitted. The sub-user is stored only
    ''' when retain is on and the login has sub-users; the client type is stored in every case.
    ''' </summary>
    Public Sub SetRetainClient()
        If RETAIN_CLIENT AndAlso gobjUtilityLoginDetails.HasSubUsers Then
            If RETAIN_CLIENT Then
                BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlbackofficeid.SubUserDetail
            Else
                BACKOFFICE_ID_OF_PREVIOUS_ORDER = ""
            End If
        End If
        CLIENT_TYPE_OF_PREVIOUS_ORDER = cboClientType.Text
    End Sub
    ''' <summary>
    ''' Raised by OrderResponseArrived only for replies that are not success, carrying the server's
    ''' reason text and 1 or 2 for the side.
    ''' </summary>
    Public Event OrderSent(ByVal pstrReason As String, ByVal pintBuySellIndicator As String)
    ''' <summary>
    ''' Adds one row for each selected contract until MaxLeg is reached. The first leg seeds
    ''' CapacityGroup and MarketID, and later legs must match both. Duplicates, and markets below
    ''' MKT_DERIVATIVE_VALUE, are skipped without a message. Whatever happens, the Finally block
    ''' closes the dialog and detaches the handler.
    ''' </summary>
    Private Sub ReceiveSelectedScript(ByVal sender As Object, ByVal e As Search.ISearchEventArgs)
        Dim lintCount As Integer
        Try
            If e IsNot Nothing AndAlso e.Script IsNot Nothing Then
                Dim objScripColl As ScriptCollection = e.Script
                If objScripColl.Count > 0 Then
                    For lintCount = 0 To objScripColl.Count - 1
                        ' Selections beyond the cap are dropped silently. With three legs on
                        ' screen and three contracts selected, only the first selected contract is
                        ' added.
                        If TotalNoLeg < MaxLeg Then
                            Dim lobjScript As IScript = objScripColl.Item(lintCount)
                            ' A non-commodities contract stops the whole selection. Rows already
                            ' added from earlier selections stay, and Return still runs the
                            ' Finally block.
                            If lobjScript.MarketId <> MKT_COMMODITIES_VALUE Then
                                CommonDialog.MyMessage.Show("Multileg Order Entry Not Supported in Current Segment.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                                Return
                            End If
                            Dim lobjContract As ContractBase = lobjScript
                            ' The group is read into an Integer and compared with the String
                            ' CapacityGroup through implicit conversion.
                            Dim strCapacityGroup As Integer = lobjContract.Group
                            ' Seeding happens before the comparison below, so the first leg always
                            ' passes the group and market checks.
                            If String.IsNullOrWhiteSpace(Me.CapacityGroup) Then
                                Me.CapacityGroup = strCapacityGroup
                            End If
                            If (Me.MarketID = 0) Then
                                Me.MarketID = lobjContract.MarketId
                            End If
                            ' Builds the leg key, for example contract 1234 on exchange 7 in
                            ' market 3 gives "1234^7^3". SendOpenMsgForNewRecord and
                            ' SendCloseMessage split this same format.
                            Dim strKey As String() = {lobjContract.Id.ToString(), "^", lobjContract.ExchangeId.ToString(), "^", lobjContract.MarketId.ToString()}
                            Dim strUniqueIdentifier As String = String.Concat(strKey)
                            ' A contract already present in mobjTokenList is ignored without
                            ' telling the user.
                            If lobjScript.MarketId >= MKT_DERIVATIVE_VALUE AndAlso Not mobjTokenList.Contains(strUniqueIdentifier) Then
                                If Not CapacityGroup = strCapacityGroup Then
                                    CommonDialog.MyMessage.Show("Only Same Capacity Group Contracts are allowed.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                                    Return
                                End If
                                If Not Me.MarketID = lobjContract.MarketId Then
                                    CommonDialog.MyMessage.Show("Cross Market Contracts are not allowed.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                                    Return
                                End If
                                ' Layout is suspended while the new row is filled in and docked,
                                ' then resumed after the subscription is sent.
                                Me.SuspendLayout()
                                Dim lobjMultiLegOrderEntryControl As New MultiLegOrderEntryControl()
                                lobjMultiLegOrderEntryControl.ScriptDetail = lobjScript
                                lobjMultiLegOrderEntryControl.Market = gobjUtilityEMS.GetMarketString(lobjContract.MarketId)
                                lobjMultiLegOrderEntryControl.ScripCode = lobjContract.Token
                                lobjMultiLegOrderEntryControl.ScripId = lobjScript.Name
                                lobjMultiLegOrderEntryControl.Token = lobjContract.Id
                                lobjMultiLegOrderEntryControl.UniqueIdentifier = strUniqueIdentifier
                                lobjMultiLegOrderEntryControl.Dock = System.Windows.Forms.DockStyle.Bottom
                                lobjMultiLegOrderEntryControl.ExpiryDate = lobjContract.DisplayExpiryDate
                                ' The quantity starts at one board lot, and the rate is cleared
                                ' before the servlet lookup below.
                                lobjMultiLegOrderEntryControl.Qty = lobjContract.BoardLotQuantity
                                lobjMultiLegOrderEntryControl.Rate = 0
                                pnlBase.Controls.Add(lobjMultiLegOrderEntryControl)
                                ' Each row adds 30 pixels to the form, and pnlBase_ControlRemoved
                                ' takes the same 30 off when a row is removed.
                                Me.Height += 30
                                TotalNoLeg += 1
                                ' TotalNoLeg has already been incremented here, so legs alternate
                                ' BUY, SELL, BUY, SELL in the order they are added.
                                If (TotalNoLeg Mod 2 = 0) Then
                                    lobjMultiLegOrderEntryControl.BuySell = SELL
                                Else
                                    lobjMultiLegOrderEntryControl.BuySell = BUY
                                End If
                                ' Fetches the starting rate for the leg's side with 1 as the
                                ' exchange argument. A failed or non-numeric reply gives "0.00".
                                lobjMultiLegOrderEntryControl.Rate = GetRatebyCallingServlet(lobjContract.MarketId, 1, lobjScript.Id, lobjMultiLegOrderEntryControl.BuySell)
                                ' The subscription is sent before the key joins mobjTokenList, and
                                ' from then on SendCloseMessage covers this leg.
                                SendOpenMsgForNewRecord(lobjMultiLegOrderEntryControl.UniqueIdentifier)
                                mobjTokenList.Add(lobjMultiLegOrderEntryControl.UniqueIdentifier)
                                Me.ResumeLayout()
                            Else
                            End If
                        End If
                    Next
                    ' Focus goes to the last row added, or back to the add button if no row
                    ' exists.
                    If pnlBase.Controls.Count > 1 Then
                        pnlBase.Controls(pnlBase.Controls.Count - 1).Focus()
                    Else
                        btnAddLeg.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            CommonDialog.MyMessage.Show(ex.Message, "", Me.Text, CustomDialogIcons.Exclamation)
        Finally
            ' The sender is the search dialog. Close is called late bound on it, even when an
            ' exception or an early Return ended the loop.
            If (sender IsNot Nothing) Then
                sender.Close()
            End If
            RemoveHandler mobjSearchedScriptSearchForm.SelectionFinished, AddressOf ReceiveSelectedScript
            mobjSearchedScriptSearchForm = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Requests market-by-price data for one token. Slots 4 to 6 stay Nothing except slot 4, which
    ''' is used only for the HTTP proxy mode. Any exception becomes "", which
    ''' GetRatebyCallingServlet treats as no data.
    ''' </summary>
    Private Shared Function GetDataByCallingServlet(ByVal pstrSegment As String, ByVal pstrExchange As String, ByVal pstrToken As String, ByVal pstrOldMBPToken As String) As String
        Dim strParamNames(6) As String
        Dim strParamValues(6) As String
        strParamNames(0) = "marketbypricesegment"
        strParamValues(0) = pstrSegment
        strParamNames(1) = "marketbypricesource"
        strParamValues(1) = pstrExchange
        strParamNames(2) = "marketbypricetoken"
        strParamValues(2) = pstrToken
        strParamNames(3) = "CloseMBP"
        strParamValues(3) = pstrOldMBPToken
        If gblnConnectOnHTTP Then
            strParamNames(4) = "MODE"
            strParamValues(4) = "PROXY"
        End If
        Try
            Return GetDataFromServer("GetMarketByPrice", strParamNames, strParamValues, False, Nothing, False, "")
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' For every removed control whose type is not the panel, reduces the leg count and the height
    ''' and removes the leg's key from mobjTokenList. No close message is sent here; the callers
    ''' send those before removing rows.
    ''' </summary>
    Private Sub pnlBase_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles pnlBase.ControlRemoved
        If e.Control.GetType().Name.ToUpper() <> "CMPPANEL" Then
            TotalNoLeg -= 1
            Me.Height -= 30
            mobjTokenList.Remove((DirectCast(e.Control, MultiLegOrderEntryControl)).UniqueIdentifier)
        End If
    End Sub
    ''' <summary>
    ''' Runs the full validation and shows any error text it returns. pintPropertyId is never
    ''' assigned by the overload, so the icon is Warning. Failures that raise their own dialog leave
    ''' the text empty, and nothing more is shown.
    ''' </summary>
    Public Function ValidateOrderContract() As Boolean
        Dim strError As String = ""
        Dim lintError As Integer = 0
        Dim lblnOK As Boolean
        lblnOK = ValidateOrderContract(strError, lintError)
        If strError IsNot Nothing AndAlso strError.Length > 0 Then
            If lintError = 0 Then
                MessageBox_Show(Me, strError, gstrMyTitle, "", MessageBoxIcon.Warning)
            Else
                MessageBox_Show(Me, strError, gstrMyTitle, "", MessageBoxIcon.Information)
            End If
        End If
        Return lblnOK
    End Function
    ''' <summary>
    ''' Checks each leg in panel order and returns False at the first failure, with the offending
    ''' field focused and, for most checks, the message in pstrError. The back office and client
    ''' type checks are order-wide but run inside the loop, so they apply only when at least one leg
    ''' exists.
    ''' </summary>
    Public Function ValidateOrderContract(ByRef pstrError As String, Optional ByRef pintPropertyId As Integer = 0, Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False, Optional ByVal pblnAllowValueAboveMaxValue As Boolean = False, Optional ByVal pblncheckProtPercn As Boolean = True) As Boolean
        Dim lintContCount As Integer
        Dim llngCalculatedValue As Long
        Dim lintAllowedDisclosedVolumePercentage As Double
        For lintContCount = 0 To pnlBase.Controls.Count - 1
            ' Reset for each leg; the exchange and market branch further down decides the value
            ' actually used.
            lintAllowedDisclosedVolumePercentage = 10
            If pnlBase.Controls(lintContCount).GetType().Name.ToUpper() <> "CMPPANEL" Then
                Dim lobjMultiLegOrderEntryControl As MultiLegOrderEntryControl = DirectCast(pnlBase.Controls(lintContCount), MultiLegOrderEntryControl)
                If lobjMultiLegOrderEntryControl.cbobuysell.Text.Trim.Length = 0 Then
                    CommonDialog.MyMessage.Show("Select Buy Or Sell.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                    lobjMultiLegOrderEntryControl.cbobuysell.Focus()
                    Return False
                End If
                If lobjMultiLegOrderEntryControl.txtqty.Text.Trim.Length = 0 Then
                    CommonDialog.MyMessage.Show("Please Enter Qty.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                    lobjMultiLegOrderEntryControl.txtqty.Focus()
                    Return False
                End If
                If lobjMultiLegOrderEntryControl.txtrate.Text.Trim.Length = 0 Then
                    CommonDialog.MyMessage.Show("Please Enter Rate.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                    lobjMultiLegOrderEntryControl.txtrate.Focus()
                    Return False
                End If
                Dim lstrErrorMsg As String
                Dim lobjContractBase As ContractBase = lobjMultiLegOrderEntryControl.ScriptDetail
                Select Case lobjMultiLegOrderEntryControl.ScriptDetail.MarketId
                    Case MKT_DERIVATIVE_VALUE, MKT_CURRENCY_VALUE, MKT_COMMODITIES_VALUE, MKT_SLB_VALUE
                        ' On USE or BSE, any non-currency leg whose token is 10000000 or more is
                        ' refused.
                        If lobjMultiLegOrderEntryControl.ScriptDetail.MarketId <> MKT_CURRENCY_VALUE AndAlso (mintExchangeId = EX_USE_VALUE OrElse mintExchangeId = EX_BSE_VALUE) Then
                            If lobjMultiLegOrderEntryControl.ScriptDetail.Token >= 10000000L Then
                                lstrErrorMsg = "Order Entry Not Allowed For The Scrip"
                                pstrError = lstrErrorMsg
                                Return False
                            End If
                        End If
                End Select
                ' Quantity must pass ValidateVolume with a maximum of 9999999999 and a minimum of
                ' 1. Any result other than "Success", compared case-insensitively, is the error
                ' text.
                lstrErrorMsg = ValidateVolume(lobjMultiLegOrderEntryControl.txtqty.Text, 9999999999L, 1L, 0, False)
                If Not lstrErrorMsg.Trim.ToUpper = "Success".ToUpper Then
                    pstrError = "Quantity : " & lstrErrorMsg
                    lobjMultiLegOrderEntryControl.txtqty.Focus()
                    Return False
                End If
                ' Applies only when the global maximum is numeric and the caller does not allow
                ' larger quantities. With a maximum of 500, a quantity of 600 fails.
                If IsNumeric(gstrMaxOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty Then
                    If CLng(gstrMaxOrderQuantity) < Long.Parse(lobjMultiLegOrderEntryControl.txtqty.Text) Then
                        lstrErrorMsg = "The quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                        pstrError = lstrErrorMsg
                        lobjMultiLegOrderEntryControl.txtqty.Focus()
                        Return False
                    End If
                End If
                ' The minimum check is skipped by the same flag that skips the maximum.
                If IsNumeric(gstrMinOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty Then
                    If CLng(gstrMinOrderQuantity) > Long.Parse(lobjMultiLegOrderEntryControl.txtqty.Text) Then
                        lstrErrorMsg = "The quantity entered is less than the Minimum Quantity " & gstrMinOrderQuantity & " set."
                        lobjMultiLegOrderEntryControl.txtqty.Focus()
                        pstrError = lstrErrorMsg
                        Return False
                    End If
                End If
                If IsNumeric(gstrMaxOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty Then
                    ' A blank disclosed quantity is written back as 0 so that the parses below
                    ' succeed, and the row then shows 0.
                    If lobjMultiLegOrderEntryControl.txtRQty.Text.Trim.Length = 0 Then
                        lobjMultiLegOrderEntryControl.txtRQty.Text = 0
                    End If
                    If CLng(gstrMaxOrderQuantity) < Long.Parse(lobjMultiLegOrderEntryControl.txtRQty.Text) Then
                        lstrErrorMsg = "The Disclosed quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                        pstrError = lstrErrorMsg
                        lobjMultiLegOrderEntryControl.txtRQty.Focus()
                        Return False
                    End If
                End If
                If (lobjMultiLegOrderEntryControl.txtRQty.Text.Trim.Length > 0 AndAlso lobjMultiLegOrderEntryControl.txtqty.Text.Trim.Length > 0) Then
                    ' With a quantity of 100, a disclosed quantity of 150 fails.
                    If Long.Parse(lobjMultiLegOrderEntryControl.txtRQty.Text) > Long.Parse(lobjMultiLegOrderEntryControl.txtqty.Text) Then
                        pstrError = "The Disclosed quantity cannot be greater than the actual quantity."
                        lobjMultiLegOrderEntryControl.txtRQty.Focus()
                        Return False
                    End If
                End If
                ' Outside INDIAINX, DGCX and USE, a non-zero disclosed quantity must be a whole
                ' number of board lots. With a lot of 50, 75 leaves 25 and fails.
                If mintExchangeId <> EX_INDIAINX_VALUE AndAlso (mintExchangeId <> EX_DGCX_VALUE) AndAlso (mintExchangeId <> EX_USE_VALUE) AndAlso (lobjMultiLegOrderEntryControl.ScriptDetail.MarketId <> MKT_CURRENCY_VALUE) Then
                    If lobjMultiLegOrderEntryControl.txtRQty.Text.Trim.Length > 0 AndAlso Long.Parse(lobjMultiLegOrderEntryControl.txtRQty.Text) > 0 Then
                        If CLng(lobjContractBase.BoardLotQuantity) > 0 AndAlso Long.Parse(lobjMultiLegOrderEntryControl.txtRQty.Text) Mod CLng(lobjContractBase.BoardLotQuantity) <> 0 Then
                            lstrErrorMsg = "Please enter a valid Disclosed Qty which is multiple of " & lobjContractBase.BoardLotQuantity
                            pstrError = lstrErrorMsg
                            lobjMultiLegOrderEntryControl.txtRQty.Focus()
                            Return False
                        End If
                    End If
                End If
                ' The minimum disclosed share is 25% for commodities on INDIAINX or DGCX, 20% for
                ' currency on INDIAINX and 10% otherwise. Legs are limited to commodities and the
                ' exchange is INDIAINX, so 25% applies in this form.
                If lobjMultiLegOrderEntryControl.ScriptDetail.MarketId = MKT_COMMODITIES_VALUE AndAlso (mintExchangeId = EX_INDIAINX_VALUE OrElse mintExchangeId = EX_DGCX_VALUE) Then
                    lintAllowedDisclosedVolumePercentage = 25
                ElseIf lobjMultiLegOrderEntryControl.ScriptDetail.MarketId = MKT_CURRENCY_VALUE AndAlso mintExchangeId = EX_INDIAINX_VALUE Then
                    lintAllowedDisclosedVolumePercentage = 20
                Else
                    lintAllowedDisclosedVolumePercentage = 10
                End If
                If mintExchangeId <> EX_BSE_VALUE Then
                    If (lobjMultiLegOrderEntryControl.txtRQty.Text.Trim.Length > 0 AndAlso Long.Parse(lobjMultiLegOrderEntryControl.txtRQty.Text) > 0) Then
                        ' With a quantity of 1000 at 25%, any disclosed quantity under 250 fails,
                        ' and 250 passes. A disclosed quantity of 0 skips the check.
                        If Double.Parse(lobjMultiLegOrderEntryControl.txtRQty.Text) < Double.Parse(lobjMultiLegOrderEntryControl.txtqty.Text) * (lintAllowedDisclosedVolumePercentage / 100) Then
                            lstrErrorMsg = "Please enter a valid Disclosed Qty which more than " & lintAllowedDisclosedVolumePercentage & "% of Qty " & lobjMultiLegOrderEntryControl.txtqty.Text & ". "
                            pstrError = lstrErrorMsg
                            lobjMultiLegOrderEntryControl.txtRQty.Focus()
                            Return False
                        End If
                    End If
                End If
                ' Currency rates may carry 4 decimals and all other rates 2, within plus or minus
                ' 9999999999.
                If lobjMultiLegOrderEntryControl.ScriptDetail.MarketId = MKT_CURRENCY_VALUE Then
                    lstrErrorMsg = ValidatePrice(lobjMultiLegOrderEntryControl.txtrate.Text, 9999999999.0, -9999999999.0, 4, True)
                Else
                    lstrErrorMsg = ValidatePrice(lobjMultiLegOrderEntryControl.txtrate.Text, 9999999999.0, -9999999999.0, 2, True)
                End If
                If Not lstrErrorMsg.Trim.ToUpper = "Success".ToUpper Then
                    lobjMultiLegOrderEntryControl.txtrate.Focus()
                    pstrError = lstrErrorMsg
                    Return False
                End If
                If pblncheckProtPercn Then
                    If mintExchangeId <> EX_BSE_VALUE AndAlso (lobjMultiLegOrderEntryControl.ScriptDetail.MarketId <> MKT_DERIVATIVE_VALUE) AndAlso (lobjMultiLegOrderEntryControl.ScriptDetail.MarketId <> MKT_CURRENCY_VALUE) Then
                        If IsNumeric(lobjMultiLegOrderEntryControl.txtrate.Text) AndAlso CDbl(lobjMultiLegOrderEntryControl.txtrate.Text) > 0 Then
                            If lobjContractBase.IsDefaultOrdSettings Then
                                If IsNumeric(lobjContractBase.defaultProtPer) Then
                                End If
                            Else
                                If gblnUseDefaultProtectionPercentage Then
                                End If
                            End If
                        End If
                    End If
                End If
                ' Order value is the rate scaled to hundredths times the quantity. For example
                ' 123.45 times 10 gives 123450. The limit is in the same hundredths, as the
                ' message divides it by 100 for display, so a limit of 100000 (shown as 1000.00)
                ' rejects that order.
                If IsNumeric(gstrMaxOrderValue) Then
                    Dim llngOrderValue As Long
                    If lobjMultiLegOrderEntryControl.ScriptDetail.MarketId = MKT_CURRENCY_VALUE Then
                        If mintExchangeId = EX_USE_VALUE Then
                            ' USE currency legs also multiply by the board lot and divide the
                            ' product by 100.
                            llngOrderValue = CType((Long.Parse(ShiftDecimalInText(lobjMultiLegOrderEntryControl.txtrate.Text, 4)) * Long.Parse(lobjMultiLegOrderEntryControl.txtqty.Text) * lobjContractBase.BoardLotQuantity) / 100, Long)
                        Else
                            llngOrderValue = Long.Parse(ShiftDecimalInText(lobjMultiLegOrderEntryControl.txtrate.Text, 4)) * Long.Parse(lobjMultiLegOrderEntryControl.txtqty.Text)
                        End If
                    Else
                        llngOrderValue = Long.Parse(ShiftDecimalInText(lobjMultiLegOrderEntryControl.txtrate.Text, 2)) * Long.Parse(lobjMultiLegOrderEntryControl.txtqty.Text)
                    End If
                    If CLng(gstrMaxOrderValue) < llngOrderValue AndAlso Not pblnAllowValueAboveMaxValue Then
                        lstrErrorMsg = "The value entered is more than the Maximum Value " & Format(CLng(gstrMaxOrderValue) / 100, "###0.00") & " set."
                        pstrError = lstrErrorMsg
                        lobjMultiLegOrderEntryControl.txtrate.Focus()
                        Return False
                    End If
                End If
                ' Tick checks run only for the listed exchanges and only for a rate above zero.
                ' With a tick of 5, a rate of 100.03 scales to 10003, leaves 3 and fails.
                If mintExchangeId = EX_NSE_VALUE OrElse mintExchangeId = EX_NCDEX_VALUE OrElse mintExchangeId = EX_NMCE_VALUE OrElse mintExchangeId = EX_BSE_VALUE OrElse mintExchangeId = EX_USE_VALUE Then
                    If lobjMultiLegOrderEntryControl.txtrate.Text.Length > 0 AndAlso CDbl(lobjMultiLegOrderEntryControl.txtrate.Text.Trim) > 0 Then
                        If lobjMultiLegOrderEntryControl.ScriptDetail.MarketId = MKT_CURRENCY_VALUE Then
                            ' Currency rates are scaled by 7 places, and the message shows the
                            ' tick divided by 10000000 in rupees.
                            If CLng(ShiftDecimalInText(lobjMultiLegOrderEntryControl.txtrate.Text, 7)) Mod lobjContractBase.TickSize <> 0 Then
                                lstrErrorMsg = "Please enter a valid Price which is a multiple of " & CType(lobjContractBase.TickSize / 10000000, String) & " Rupees "

                                pstrError = lstrErrorMsg
                                lobjMultiLegOrderEntryControl.txtrate.Focus()
                                Return False

                            End If
                        Else
                            If CLng(ShiftDecimalInText(lobjMultiLegOrderEntryControl.txtrate.Text, 2)) Mod lobjContractBase.TickSize <> 0 Then
                                lstrErrorMsg = "Please enter a valid Price which is a multiple of " & lobjContractBase.TickSize & " paise"

                                pstrError = lstrErrorMsg
                                lobjMultiLegOrderEntryControl.txtrate.Focus()
                                Return False
                            End If
                        End If
                    End If
                End If
                ' Outside INDIAINX, DGCX, USE and currency, the quantity must be a whole number of
                ' board lots. With a lot of 100, 250 fails.
                If mintExchangeId <> EX_INDIAINX_VALUE AndAlso mintExchangeId <> EX_DGCX_VALUE AndAlso mintExchangeId <> EX_USE_VALUE AndAlso (lobjMultiLegOrderEntryControl.ScriptDetail.MarketId <> MKT_CURRENCY_VALUE) Then
                    Dim lintQty As Decimal = CDec(lobjMultiLegOrderEntryControl.txtqty.Text)
                    Dim lintMinQty As Decimal = CDec(lobjContractBase.BoardLotQuantity)
                    If lintQty Mod lintMinQty <> 0 Then
                        lstrErrorMsg = "Please enter a valid Qty which is multiple of " & CType(lintMinQty, String)
                        lobjMultiLegOrderEntryControl.txtqty.Focus()
                        pstrError = lstrErrorMsg
                        Return False
                    End If
                End If
                ' The back office box must hold text, even for pro orders.
                If (ctlbackofficeid.MyTextData.Trim.Length = 0) Then
                    lstrErrorMsg = "Please enter a BackOfficeId"
                    pstrError = lstrErrorMsg
                    ctlbackofficeid.Focus()
                    Return False
                End If
                Dim lstrBackOfficeIdId As String
                ' When the box shows the selected sub-user's detail, the sub-user's back office id
                ' is used; otherwise the typed text is used. GetValuesContract applies the same
                ' rule.
                If ctlbackofficeid.SubUserDetail = ctlbackofficeid.MyTextData Then
                    lstrBackOfficeIdId = ctlbackofficeid.SubUserBackOfficeId
                Else
                    lstrBackOfficeIdId = ctlbackofficeid.MyTextData
                End If
                ' If the setting is on, a client order under the user's own login id is refused.
                ' The ids are compared trimmed and case-insensitively.
                If gblnDisallowOrderEntryForSelfFOR_C_OR_T AndAlso gobjUtilityLoginDetails.UserLoginId.Trim.ToUpper = lstrBackOfficeIdId.Trim.ToUpper AndAlso Not chkProClient.Checked Then
                    lstrErrorMsg = "Order entry for self not allowed."
                    pstrError = lstrErrorMsg
                    ctlbackofficeid.Focus()
                    Return False
                End If
                ' The leading blank entry added by FillClientTypes lands here for client orders.
                If Not chkProClient.Checked AndAlso cboClientType.Text = "" Then
                    lstrErrorMsg = "Please Select Client Type."
                    pstrError = lstrErrorMsg
                    cboClientType.Focus()
                    Return False
                End If
            End If
        Next
        ' Also reached when pnlBase holds no legs, since the loop then checks nothing.
        Return True
    End Function
    Public Function validateForProtPercentage(ByVal ContractInfo As Utilities.ContractBase, ByVal plngProtper As Double, ByRef pstrError As String) As Boolean
        validateForProtPercentage = True
    End Function
    ''' <summary>
    ''' Posts the order only with two or more legs and after validation. The retained client is
    ''' recorded, subscriptions are closed, the rows are reset and the form is hidden.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' Count includes the control at index 0, so 2 means only one leg.
        If pnlBase.Controls.Count <= 2 Then
            CommonDialog.MyMessage.Show("Minimum Two Leg Required.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
            btnAddLeg.Focus()
            Return
        End If
        If ValidateOrderContract() Then
            ' Both arrays are built in this one statement from the same pnlBase count, so their
            ' sizes and slots line up. The server's reply goes to OrderResponseArrived through the
            ' delegate.
            GetDataFromServer("AddMultiLegOrder", GetNamesContract, GetValuesContract, False, mobjMessageArrivedDelegate, False, "")
            SetRetainClient()
            ' Close messages are sent even with Retain checked. ResetControl keeps the rows in
            ' that case, and SetDefaultScript can open them again.
            SendCloseMessage()
            ResetControl()
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Returns the parameter names, sized 45 plus 16 for each leg after the first. Two legs give 61
    ''' slots (0 to 60): leg two's names fill 42 to 57, and slots 40, 41 and 58 to 60 stay Nothing.
    ''' The slots match those of GetValuesContract.
    ''' </summary>
    Public Function GetNamesContract() As String()
        Dim lstrKeys(44 + ((pnlBase.Controls.Count - 2) * 16)) As String
        Dim i As Integer
        Dim lintFirstpos As Integer = 0
        lstrKeys(FNOBuySellParameters.Destination) = OrderBean.f_Destination
        lstrKeys(FNOBuySellParameters.Market) = OrderBean.f_Market
        lstrKeys(FNOBuySellParameters.Token) = OrderBean.f_Token
        lstrKeys(FNOBuySellParameters.NseToken) = OrderBean.f_NseToken
        lstrKeys(FNOBuySellParameters.Symbol) = OrderBean.f_Symbol
        lstrKeys(FNOBuySellParameters.Name) = OrderBean.f_Name
        lstrKeys(FNOBuySellParameters.InstrumentType) = OrderBean.f_InstrumentType
        lstrKeys(FNOBuySellParameters.ExpiryDate) = OrderBean.f_ExpiryDate
        lstrKeys(FNOBuySellParameters.StrikePrice) = OrderBean.f_StrikePrice
        lstrKeys(FNOBuySellParameters.OptionType) = OrderBean.f_OptionType
        lstrKeys(FNOBuySellParameters.Volume) = OrderBean.f_Volume
        lstrKeys(FNOBuySellParameters.Price) = OrderBean.f_Price
        lstrKeys(FNOBuySellParameters.TriggerPrice) = OrderBean.f_TriggerPrice
        lstrKeys(FNOBuySellParameters.VolumeRemaining) = OrderBean.f_VolumeRemaining
        lstrKeys(FNOBuySellParameters.BuySellIndicator) = OrderBean.f_BuySellIndicator
        lstrKeys(FNOBuySellParameters.DisclosedVolume) = OrderBean.f_DisclosedVolume
        lstrKeys(FNOBuySellParameters.SolicitorPeriod) = OrderBean.f_SolicitorPeriod
        lstrKeys(FNOBuySellParameters.BackOfficeId) = UserBean.f_BackOfficeId
        lstrKeys(FNOBuySellParameters.Reason) = OrderBean.f_Reason
        ' Which option keys are named depends on the exchange. For an exchange not listed,
        ' GoodTillDate, GoodTillCancel and IOC keep Nothing as their name.
        If mintExchangeId = EX_NSE_VALUE Then
            lstrKeys(FNOBuySellParameters.GoodTillDate) = OrderBean.f_GoodTillDate
            lstrKeys(FNOBuySellParameters.IOC) = OrderConstants.PARAMORDERIOC
        ElseIf mintExchangeId = EX_NCDEX_VALUE OrElse mintExchangeId = EX_NMCE_VALUE OrElse mintExchangeId = EX_DGCX_VALUE OrElse mintExchangeId = EX_INDIAINX_VALUE OrElse mintExchangeId = EX_BSE_VALUE OrElse mintExchangeId = EX_USE_VALUE Then
            lstrKeys(FNOBuySellParameters.GoodTillDate) = OrderBean.f_GoodTillDate
            lstrKeys(FNOBuySellParameters.GoodTillCancel) = OrderConstants.PARAMORDERGTC
            lstrKeys(FNOBuySellParameters.IOC) = OrderConstants.PARAMORDERIOC
        End If
        lstrKeys(FNOBuySellParameters.ProClientIndicator) = OrderBean.f_ProClientIndicator
        lstrKeys(FNOBuySellParameters.ParticipantCode) = OrderBean.f_Settlor
        ' ClientType and OrderType are named only for the exchanges listed here, and UserRemarks
        ' only for INDIAINX and DGCX.
        If mintExchangeId = EX_NMCE_VALUE OrElse mintExchangeId = EX_BSE_VALUE OrElse mintExchangeId = EX_USE_VALUE Then
            lstrKeys(FNOBuySellParameters.ClientType) = OrderBean.f_IntuitionalClient
            lstrKeys(FNOBuySellParameters.OrderType) = OrderBean.f_Field1
        ElseIf mintExchangeId = EX_INDIAINX_VALUE OrElse mintExchangeId = EX_DGCX_VALUE Then
            lstrKeys(FNOBuySellParameters.ClientType) = OrderBean.f_IntuitionalClient
            lstrKeys(FNOBuySellParameters.OrderType) = OrderBean.f_Field1
            lstrKeys(FNOBuySellParameters.UserRemarks) = OrderBean.f_Remarks
        End If
        ' These slots get empty names, so their values go out under a blank key.
        lstrKeys(FNOBuySellParameters.TransactionCode) = ""
        lstrKeys(FNOBuySellParameters.OrderId) = ""
        lstrKeys(FNOBuySellParameters.OrderNumber) = OrderBean.f_OrderNumber
        lstrKeys(FNOBuySellParameters.RowState) = ""
        lstrKeys(FNOBuySellParameters.Source) = ""
        lstrKeys(FNOBuySellParameters.Settlor) = ""
        lstrKeys(FNOBuySellParameters.UserId) = UserBean.f_Id
        lstrKeys(FNOBuySellParameters.LoginId) = UserBean.f_LoginId
        lstrKeys(FNOBuySellParameters.ExcelFlag) = OrderBean.f_ApproverRemarks
        lstrKeys(FNOBuySellParameters.SolicitorPeriod) = OrderBean.f_SolicitorPeriod
        lstrKeys(FNOBuySellParameters.Series) = OrderBean.f_Series
        lstrKeys(FNOBuySellParameters.AON) = "AON"
        lstrKeys(FNOBuySellParameters.OEFIELD3) = OrderBean.f_Field3
        lstrKeys(FNOBuySellParameters.TotalMultiLegOrders) = "TotalMultiLegOrders"
        ' i is the leg's index in pnlBase, so the names of the second leg end in "2", those of the
        ' third in "3", and so on.
        For i = 2 To pnlBase.Controls.Count - 1
            ' The first extra block starts at offset 41, so Market lands on 42, and each later
            ' block moves on by 16.
            If lintFirstpos = 0 Then lintFirstpos = 41
            lstrKeys(FNOBuySellParameters.Market + lintFirstpos) = OrderBean.f_Market & i.ToString()
            lstrKeys(FNOBuySellParameters.Token + lintFirstpos) = OrderBean.f_Token & i.ToString()
            lstrKeys(FNOBuySellParameters.NseToken + lintFirstpos) = OrderBean.f_NseToken & i.ToString()
            lstrKeys(FNOBuySellParameters.Symbol + lintFirstpos) = OrderBean.f_Symbol & i.ToString()
            lstrKeys(FNOBuySellParameters.Name + lintFirstpos) = OrderBean.f_Name & i.ToString()
            lstrKeys(FNOBuySellParameters.InstrumentType + lintFirstpos) = OrderBean.f_InstrumentType & i.ToString()
            lstrKeys(FNOBuySellParameters.ExpiryDate + lintFirstpos) = OrderBean.f_ExpiryDate & i.ToString()
            lstrKeys(FNOBuySellParameters.StrikePrice + lintFirstpos) = OrderBean.f_StrikePrice & i.ToString()
            lstrKeys(FNOBuySellParameters.OptionType + lintFirstpos) = OrderBean.f_OptionType & i.ToString()
            lstrKeys(FNOBuySellParameters.Volume + lintFirstpos) = OrderBean.f_Volume & i.ToString()
            lstrKeys(FNOBuySellParameters.Price + lintFirstpos) = OrderBean.f_Price & i.ToString()
            lstrKeys(FNOBuySellParameters.TriggerPrice + lintFirstpos) = OrderBean.f_TriggerPrice & i.ToString()
            lstrKeys(FNOBuySellParameters.VolumeRemaining + lintFirstpos) = OrderBean.f_VolumeRemaining & i.ToString()
            lstrKeys(FNOBuySellParameters.BuySellIndicator + lintFirstpos) = OrderBean.f_BuySellIndicator & i.ToString()
            lstrKeys(FNOBuySellParameters.DisclosedVolume + lintFirstpos) = OrderBean.f_DisclosedVolume & i.ToString()
            lstrKeys(FNOBuySellParameters.SolicitorPeriod + lintFirstpos) = OrderBean.f_SolicitorPeriod & i.ToString()
            lintFirstpos += 16
        Next
        Return lstrKeys
    End Function
    ''' <summary>
    ''' Fills values into the slots named by GetNamesContract. Leg one uses the enum ordinals
    ''' directly and later legs use offsets 41, 57 and 73. Any exception is logged and thrown again,
    ''' so no partly filled array is returned.
    ''' </summary>
    Public Function GetValuesContract() As String()
        Dim lstrVals(44 + ((pnlBase.Controls.Count - 2) * 16)) As String
        Dim lovMultlilegOrderEntryControl As MultiLegOrderEntryControl
        Dim lobjContractBase As ContractBase
        Dim i As Integer
        Dim k As Integer
        Try
            k = 0
            lstrVals(FNOBuySellParameters.Destination) = mintExchangeId
            ' Starts at 1 because index 0 is not a leg; every later control is cast to
            ' MultiLegOrderEntryControl.
            For i = 1 To pnlBase.Controls.Count - 1
                lovMultlilegOrderEntryControl = DirectCast(pnlBase.Controls(i), MultiLegOrderEntryControl)
                lobjContractBase = lovMultlilegOrderEntryControl.ScriptDetail
                If i = 1 Then
                    lstrVals(FNOBuySellParameters.Token) = lobjContractBase.Id
                    lstrVals(FNOBuySellParameters.NseToken) = lobjContractBase.Token
                    lstrVals(FNOBuySellParameters.Market) = lobjContractBase.MarketId
                    lstrVals(FNOBuySellParameters.InstrumentType) = lobjContractBase.InstrumentName

                    lstrVals(FNOBuySellParameters.Symbol) = lobjContractBase.Symbol

                    lstrVals(FNOBuySellParameters.ExpiryDate) = lobjContractBase.ExpiryDate
                    lstrVals(FNOBuySellParameters.StrikePrice) = lobjContractBase.StrikePrice
                    lstrVals(FNOBuySellParameters.OptionType) = lobjContractBase.OptionType
                    lstrVals(FNOBuySellParameters.Volume) = lovMultlilegOrderEntryControl.txtqty.Text
                    lstrVals(FNOBuySellParameters.DisclosedVolume) = lovMultlilegOrderEntryControl.txtRQty.Text
                    lstrVals(FNOBuySellParameters.Price) = lovMultlilegOrderEntryControl.txtrate.Text

                    ' Only the text "BUY" gives 1; any other side text gives 2.
                    If lovMultlilegOrderEntryControl.BuySell = "BUY" Then
                        lstrVals(FNOBuySellParameters.BuySellIndicator) = 1
                    Else
                        lstrVals(FNOBuySellParameters.BuySellIndicator) = 2
                    End If
                    lstrVals(FNOBuySellParameters.Name) = lobjContractBase.Name
                    lstrVals(FNOBuySellParameters.TriggerPrice) = ""

                    ' The protection value is filled only for BSE derivative or currency legs with
                    ' a rate above zero. Because OrElse short-circuits, CDec on the rate runs only
                    ' in that case.
                    If Not mintExchangeId = EX_BSE_VALUE OrElse Not (lovMultlilegOrderEntryControl.ScriptDetail.MarketId = MKT_DERIVATIVE_VALUE OrElse lovMultlilegOrderEntryControl.ScriptDetail.MarketId = MKT_CURRENCY_VALUE) OrElse Not CDec(lovMultlilegOrderEntryControl.txtrate.Text) > 0 Then
                        lstrVals(FNOBuySellParameters.SolicitorPeriod) = ""
                    Else
                        If lobjContractBase.IsDefaultOrdSettings AndAlso IsNumeric(lobjContractBase.defaultProtPer) AndAlso CDbl(lobjContractBase.defaultProtPer) > 0 Then
                            ' A contract's own numeric default above zero is preferred, then the
                            ' global default; either is multiplied by 100000000.
                            lstrVals(FNOBuySellParameters.GoodTillDate) = CDbl(lobjContractBase.defaultProtPer) * 100000000
                        ElseIf glngDefaultProtectionPercentage > 0 Then
                            lstrVals(FNOBuySellParameters.GoodTillDate) = glngDefaultProtectionPercentage * 100000000
                        Else
                            lstrVals(FNOBuySellParameters.SolicitorPeriod) = ""
                        End If
                    End If
                Else
                    ' Offsets follow GetNamesContract: 41 for the second leg, then 57 and 73.
                    If k = 0 Then k = 41
                    lstrVals(FNOBuySellParameters.Token + k) = lobjContractBase.Id
                    lstrVals(FNOBuySellParameters.NseToken + k) = lobjContractBase.Token
                    lstrVals(FNOBuySellParameters.Market + k) = lobjContractBase.MarketId
                    lstrVals(FNOBuySellParameters.InstrumentType + k) = lobjContractBase.InstrumentName

                    lstrVals(FNOBuySellParameters.Symbol + k) = lobjContractBase.Symbol

                    lstrVals(FNOBuySellParameters.ExpiryDate + k) = lobjContractBase.ExpiryDate
                    lstrVals(FNOBuySellParameters.StrikePrice + k) = lobjContractBase.StrikePrice
                    lstrVals(FNOBuySellParameters.OptionType + k) = lobjContractBase.OptionType
                    lstrVals(FNOBuySellParameters.Volume + k) = lovMultlilegOrderEntryControl.txtqty.Text
                    lstrVals(FNOBuySellParameters.DisclosedVolume + k) = lovMultlilegOrderEntryControl.txtRQty.Text
                    lstrVals(FNOBuySellParameters.Price + k) = lovMultlilegOrderEntryControl.txtrate.Text

                    If lovMultlilegOrderEntryControl.BuySell = "BUY" Then
                        lstrVals(FNOBuySellParameters.BuySellIndicator + k) = 1
                    Else
                        lstrVals(FNOBuySellParameters.BuySellIndicator + k) = 2
                    End If
                    lstrVals(FNOBuySellParameters.Name + k) = lobjContractBase.Name
                    lstrVals(FNOBuySellParameters.TriggerPrice + k) = ""

                    If Not mintExchangeId = EX_BSE_VALUE OrElse Not (lovMultlilegOrderEntryControl.ScriptDetail.MarketId = MKT_DERIVATIVE_VALUE OrElse lovMultlilegOrderEntryControl.ScriptDetail.MarketId = MKT_CURRENCY_VALUE) OrElse Not CDec(lovMultlilegOrderEntryControl.txtrate.Text) > 0 Then
                        lstrVals(FNOBuySellParameters.SolicitorPeriod + k) = ""
                    Else
                        ' Same protection rule as leg one, written into this leg's SolicitorPeriod
                        ' slot.
                        If lobjContractBase.IsDefaultOrdSettings AndAlso IsNumeric(lobjContractBase.defaultProtPer) AndAlso CDbl(lobjContractBase.defaultProtPer) > 0 Then
                            lstrVals(FNOBuySellParameters.SolicitorPeriod + k) = CDbl(lobjContractBase.defaultProtPer) * 100000000
                        ElseIf glngDefaultProtectionPercentage > 0 Then
                            lstrVals(FNOBuySellParameters.SolicitorPeriod + k) = glngDefaultProtectionPercentage * 100000000
                        Else
                            lstrVals(FNOBuySellParameters.SolicitorPeriod + k) = ""
                        End If
                    End If
                    k += 16
                End If
            Next
            ' Order-wide values are set after the loop so that the legs' values cannot overwrite
            ' them.
            lstrVals(FNOBuySellParameters.GoodTillDate) = ""
            lstrVals(FNOBuySellParameters.VolumeRemaining) = ""
            ' Pro orders go out with indicator "2", back office "BROKER" and client type "PRO".
            ' Client orders carry the selected client type in the ClientType slot.
            If chkProClient.Checked Then
                lstrVals(FNOBuySellParameters.ProClientIndicator) = "2"
                lstrVals(FNOBuySellParameters.BackOfficeId) = "BROKER"
                lstrVals(FNOBuySellParameters.ClientType) = "PRO"
            Else
                lstrVals(FNOBuySellParameters.IOC) = "1"
                lstrVals(FNOBuySellParameters.ClientType) = cboClientType.Text.Trim()
                If ctlbackofficeid.SubUserDetail = ctlbackofficeid.MyTextData Then
                    lstrVals(FNOBuySellParameters.BackOfficeId) = ctlbackofficeid.SubUserBackOfficeId
                Else
                    lstrVals(FNOBuySellParameters.BackOfficeId) = ctlbackofficeid.MyTextData
                End If
            End If
            ' UserId comes from the selected sub-user and LoginId from the logged-in user, for pro
            ' and client orders alike.
            lstrVals(FNOBuySellParameters.UserId) = ctlbackofficeid.SubSelectedUserID
            lstrVals(FNOBuySellParameters.LoginId) = gobjUtilityLoginDetails.UserId

            ' IOC is set to 1 for pro and client orders alike.
            lstrVals(FNOBuySellParameters.IOC) = 1
            lstrVals(FNOBuySellParameters.OrderType) = "0"
            lstrVals(FNOBuySellParameters.GoodTillCancel) = ""
            lstrVals(FNOBuySellParameters.Settlor) = ""
            lstrVals(FNOBuySellParameters.OrderNumber) = ""
            lstrVals(FNOBuySellParameters.Reason) = ""
            lstrVals(FNOBuySellParameters.UserRemarks) = ""
            ' Number of legs, for example 3 controls in pnlBase give 2.
            lstrVals(FNOBuySellParameters.TotalMultiLegOrders) = pnlBase.Controls.Count - 1
            ' AON and the intraday flag go out as the shared yes/no constants.
            If chkAON.Checked Then
                lstrVals(FNOBuySellParameters.AON) = Constants.General.YESNO_Y
            Else
                lstrVals(FNOBuySellParameters.AON) = Constants.General.YESNO_N
            End If
            If ChkIntraDel.Checked Then
                lstrVals(FNOBuySellParameters.OEFIELD3) = Constants.General.YESNO_Y
            Else
                lstrVals(FNOBuySellParameters.OEFIELD3) = Constants.General.YESNO_N
            End If
        Catch ex As Exception
            ' Errors are logged and raised again, so no partly filled array is sent.
            Logger.WriteLog("Multileg OrderEntry GetValuesDerivative" & ex.Message)
            Throw
        End Try
        Return lstrVals
    End Function
    ''' <summary>
    ''' Adds legs from order info passed in by a caller, using the same group, market and duplicate
    ''' rules as the search path. Exchanges other than INDIAINX stop it silently, and rates come
    ''' from the main window's price for the key. At the leg cap with Retain checked, it opens
    ''' subscriptions again for the rows kept. Finally it applies the default Pro setting.
    ''' </summary>
    Public Sub SetDefaultScript(ByVal pobjScriptInfoHash As ArrayList)
        Dim lobjMWSharesControl As MultiLegOrderEntryControl
        Dim lintCount As Integer
        Dim lintContCount As Integer
        Try
            If pobjScriptInfoHash IsNot Nothing AndAlso pobjScriptInfoHash.Count > 0 Then
                For lintCount = 0 To pobjScriptInfoHash.Count - 1
                    If TotalNoLeg < MaxLeg Then
                        ' The first entry from another exchange ends processing without a message;
                        ' entries before it stay added.
                        If CType(pobjScriptInfoHash(lintCount), OrderEntry.OrderInfo).ExchangeID <> EX_INDIAINX_VALUE Then
                            Return
                        End If
                        If CType(pobjScriptInfoHash(lintCount), OrderEntry.OrderInfo).MarketID <> MKT_COMMODITIES_VALUE Then
                            CommonDialog.MyMessage.Show("Only Derivative And Currency Segment Allowed.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                            Return
                        End If
                        ' Entries are cast to DerivativesOrderInfo; any other OrderInfo type
                        ' throws and is shown by the Catch below.
                        Dim lobjsec As Utilities.IScript = DirectCast(pobjScriptInfoHash(lintCount), OrderEntry.DerivativesOrderInfo).ContractInfo
                        Dim lobjContract As ContractBase = lobjsec
                        Dim strKey As String() = {lobjContract.Id.ToString(), "^", lobjContract.ExchangeId.ToString(), "^", lobjContract.MarketId.ToString()}
                        Dim strUniqueIdentifier As String = String.Concat(strKey)
                        ' Group and market are seeded before the duplicate check, so the first
                        ' entry always passes the two checks that follow.
                        If String.IsNullOrWhiteSpace(Me.CapacityGroup) Then
                            Me.CapacityGroup = lobjContract.Group
                        End If
                        If (Me.MarketID = 0) Then
                            Me.MarketID = lobjContract.MarketId
                        End If
                        If lobjsec.MarketId >= MKT_DERIVATIVE_VALUE AndAlso Not mobjTokenList.Contains(strUniqueIdentifier) Then
                            If (Not CapacityGroup = lobjContract.Group) Then
                                CommonDialog.MyMessage.Show("Only Same Capacity Group Contracts are allowed.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                                Return
                            End If
                            If Not Me.MarketID = lobjContract.MarketId Then
                                CommonDialog.MyMessage.Show("Cross Market Contracts are not allowed.", gstrMyTitle, Me.Text, CustomDialogIcons.Ok)
                                Return
                            End If
                            Me.SuspendLayout()
                            lobjMWSharesControl = New MultiLegOrderEntryControl()
                            lobjMWSharesControl.ScriptDetail = lobjsec
                            ' Marks the row as added from outside the search dialog.
                            lobjMWSharesControl.IsAddFromMW = True
                            lobjMWSharesControl.Market = gobjUtilityEMS.GetMarketString(lobjContract.MarketId)
                            lobjMWSharesControl.ScripCode = lobjContract.Token
                            lobjMWSharesControl.ScripId = lobjsec.Name
                            lobjMWSharesControl.Token = lobjContract.Id
                            lobjMWSharesControl.UniqueIdentifier = strUniqueIdentifier
                            lobjMWSharesControl.Dock = DockStyle.Bottom
                            lobjMWSharesControl.ExpiryDate = lobjContract.DisplayExpiryDate
                            lobjMWSharesControl.Qty = lobjContract.BoardLotQuantity
                            pnlBase.Controls.Add(lobjMWSharesControl)
                            Me.Height += 30
                            TotalNoLeg += 1
                            ' Parity after the increment gives the side, and the price is looked
                            ' up with 2 for SELL and 1 for BUY.
                            If (TotalNoLeg Mod 2 = 0) Then
                                lobjMWSharesControl.BuySell = SELL
                                lobjMWSharesControl.Rate = gfrmMDIMain.GetCurrentlySelectedScriptPrice(strUniqueIdentifier, 2)
                            Else
                                lobjMWSharesControl.BuySell = BUY
                                lobjMWSharesControl.Rate = gfrmMDIMain.GetCurrentlySelectedScriptPrice(strUniqueIdentifier, 1)
                            End If
                            SendOpenMsgForNewRecord(lobjMWSharesControl.UniqueIdentifier)
                            mobjTokenList.Add(lobjMWSharesControl.UniqueIdentifier)
                            Me.ResumeLayout()
                        Else
                        End If
                    ElseIf chkRetainControl.Checked Then
                        For lintContCount = 1 To pnlBase.Controls.Count - 1
                            ' Guards against a count that changed while the loop runs.
                            If pnlBase.Controls.Count > lintContCount Then
                                lobjMWSharesControl = DirectCast(pnlBase.Controls.Item(lintContCount), MultiLegOrderEntryControl)
                                SendOpenMsgForNewRecord(lobjMWSharesControl.UniqueIdentifier)
                            End If
                        Next
                    End If
                Next
                If pnlBase.Controls.Count > 1 Then
                    pnlBase.Controls(pnlBase.Controls.Count - 1).Focus()
                Else
                    btnAddLeg.Focus()
                End If
            End If
            ' Setting Checked to the value it already has raises no CheckedChanged, so the handler
            ' is called directly to apply the Pro state in that case too.
            chkProClient.Checked = gblnDefaultSettingOfProClientIfApplicable
            If chkProClient.Checked Then
                chkProClient_CheckedChanged(Nothing, Nothing)
            End If
        Catch ex As Exception
            CommonDialog.MyMessage.Show(ex.Message, "", Me.Text, CustomDialogIcons.Exclamation)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Splits a leg key "Id^Exchange^Market" and builds "Market||Id||ExchangeString" for an open
    ''' message. For "1234^7^3" the key is "3||1234||" followed by the exchange string for 7. Errors
    ''' are logged and not raised, so one bad key does not stop an add.
    ''' </summary>
    Private Sub SendOpenMsgForNewRecord(ByVal pstrKey As String)
        Try
            Dim strKey() As String = pstrKey.Split("^")
            Dim strToken As String = strKey(0)
            Dim strExchangeId As String = strKey(1)
            Dim strExchangeStr As String = strKey(2)
            Dim lstrTempKey As String = strExchangeStr & "||" & strToken & "||" & gobjUtilityEMS.GetExchangeString(strExchangeId)
            Dim lstrTemp As String = GetMBPMessageString(MBPMessageCalledFrom.MultiLegOrderEntry, True, lstrTempKey)
            ' A blank message string is not sent.
            If Not String.IsNullOrWhiteSpace(lstrTemp) Then
                SendMessagesOverSocket(lstrTemp)
            End If
        Catch ex As Exception
            Logger.WriteLog(" Error in SendOpenMsgForNewRecord. Key --> " & pstrKey)
            Logger.WriteLog(" Error in SendOpenMsgForNewRecord " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only failures raise OrderSent, carrying the server's reason. The side is 1 when "BUY"
    ''' appears anywhere in the reason, otherwise 2. A success reply raises
    ''' nothing.
    ''' </summary>
    Private Sub OrderResponseArrived(ByVal pstrResponse As String)
        ' The first field of record 0 is the status, and the second holds the reason that is
        ' passed on.
        Dim lstrResponse As String
        Dim lobjRecordHelper As RecordSplitter.RecordHelper
        lobjRecordHelper = New RecordSplitter.RecordHelper(pstrResponse)
        lstrResponse = lobjRecordHelper.getField(0, 0)
        If lstrResponse <> SUCCESS_FLAG Then
            If lobjRecordHelper.getField(0, 1).Trim.ToUpper.IndexOf("BUY") >= 0 Then
                RaiseEvent OrderSent(lobjRecordHelper.getField(0, 1), 1)
            Else
                RaiseEvent OrderSent(lobjRecordHelper.getField(0, 1), 2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows one side of a "first|second" quote on each row whose key matches: BUY rows get the
    ''' second part and other rows the first. For "100.25|100.50" a BUY row shows 100.50. A message
    ''' without "|" makes the BUY branch throw.
    ''' </summary>
    Public Sub UpdateTochLine(ByVal lstrMessage As String, ByVal UniqueIdentifier As String)
        ' This shared Control setting turns off cross-thread call checks for every control in the
        ' process, so updates from a non-UI thread do not throw.
        CheckForIllegalCrossThreadCalls = False
        Dim lbtnCount As Integer
        For lbtnCount = 1 To pnlBase.Controls.Count - 1
            Dim lobjMultileg As MultiLegOrderEntryControl = DirectCast(pnlBase.Controls(lbtnCount), MultiLegOrderEntryControl)
            If lobjMultileg.UniqueIdentifier = UniqueIdentifier Then
                If lobjMultileg.BuySell.ToUpper() = "BUY" Then
                    lobjMultileg.lblTouchLine.Text = lstrMessage.Split("|")(1)
                Else
                    lobjMultileg.lblTouchLine.Text = lstrMessage.Split("|")(0)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sends a close message for every key in mobjTokenList without emptying the list;
    ''' pnlBase_ControlRemoved removes keys as rows go. A failure on one key is logged and the loop
    ''' moves on to the next.
    ''' </summary>
    Private Sub SendCloseMessage()
        Dim lintCount As Integer
        Dim ltempKey() As String
        Dim lstrToken As String
        Dim lstrExchange As String
        Dim lstrMarket As String
        Dim lstrTempKey As String
        Dim mstrMessage As String
        For lintCount = 0 To mobjTokenList.Count - 1
            Try
                ' Parts follow the key format: token, then exchange, then market. The key is
                ' rebuilt in the same order as in SendOpenMsgForNewRecord, so each close matches
                ' its open.
                ltempKey = mobjTokenList(lintCount).Split("^")
                lstrToken = ltempKey(0)
                lstrExchange = ltempKey(1)
                lstrMarket = ltempKey(2)
                lstrTempKey = lstrMarket & "||" & lstrToken & "||" & gobjUtilityEMS.GetExchangeString(lstrExchange)
                mstrMessage = GetMBPMessageString(MBPMessageCalledFrom.MultiLegOrderEntry, False, lstrTempKey)
                If Not String.IsNullOrWhiteSpace(mstrMessage) Then
                    SendMessagesOverSocket(mstrMessage)
                End If
            Catch ex As Exception
                Logger.WriteLog(" Error in SendOpenMsgForNewRecord. Key --> " & mobjTokenList(lintCount))
                Logger.WriteLog(" Error in SendOpenMsgForNewRecord " & ex.Message)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Moves focus to a visible order list or market-by-price popup, or else to the active MDI
    ''' child or the main window, and ignores any error. It then saves the position, closes
    ''' subscriptions unless Retain is checked, resets the rows and cancels the close so that the
    ''' hidden instance is reused.
    ''' </summary>
    Private Sub frmMultilegOrderEntryPanel_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If gfrmPopupWinColl IsNot Nothing Then
                If (gstrActivePopupWin = "frmListOrders") OrElse (gstrActivePopupWin = "frmMarketByPrice") Then
                    Dim lfrm As Form = CType(gfrmPopupWinColl(gstrActivePopupWin), GUI.cmpForm)
                    If (lfrm IsNot Nothing AndAlso lfrm.Visible AndAlso lfrm.Handle <> IntPtr.Zero) Then
                        PutFocus(lfrm.Handle.ToInt64)
                    ElseIf (gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero) Then
                        PutFocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                    Else
                        PutFocus(gfrmMDIMain.Handle.ToInt64)
                    End If
                ElseIf (gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero) Then
                    PutFocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                Else
                    PutFocus(gfrmMDIMain.Handle.ToInt64)
                End If
            Else
                If (gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero) Then
                    PutFocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                Else
                    PutFocus(gfrmMDIMain.Handle.ToInt64)
                End If
            End If
        Catch ex As Exception
        End Try
        ' These steps run even if the focus logic failed, because its Catch is empty.
        SaveWinSizenLoc()
        If Not chkRetainControl.Checked Then SendCloseMessage()
        ResetControl()
        Me.Hide()
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Saves the location and size under the form name, to the SQL store when either LDB flag is
    ''' set and to the SQLite store otherwise. Errors are ignored.
    ''' </summary>
    Public Sub SaveWinSizenLoc()
        Try
            Dim objTempHashTable As New Hashtable
            Dim objWindowLoc As GUI.WindowLocationAndSize
            objWindowLoc = New GUI.WindowLocationAndSize(Me.Name, Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)
            objTempHashTable.Add(Me.Name, objWindowLoc)
            If gblnLDBSelf OrElse gblnLDBAll Then
                UserWindowSettingsSQL.SaveWindowsLocationAndSize(gobjUserScreenFieldsConn, objTempHashTable, False)
            Else
                UserWindowSettings.SaveWindowsLocationAndSize(gobjSQLLiteUserScreenFieldsCon, objTempHashTable, False)
                ' Only the SQLite path refreshes the in-memory entry that Load reads, and only if
                ' an entry for the upper-cased name already exists.
                If GUI.FormDetails.WindowsLocationAndSize.ContainsKey(UCase(Me.Name.Trim)) Then
                    GUI.FormDetails.WindowsLocationAndSize(UCase(Me.Name.Trim)) = New GUI.WindowLocationAndSize(UCase(Me.Name.Trim), Me.Location.X, Me.Location.Y, Me.Width, Me.Height)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Escape does what closing does, apart from saving the position, and then focuses the active
    ''' MDI child or the main window.
    ''' </summary>
    Private Sub frmMultilegOrderEntryPanel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Not chkRetainControl.Checked Then SendCloseMessage()
            ResetControl()
            Me.Hide()
            If gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero Then
                PutFocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
            Else
                PutFocus(gfrmMDIMain.Handle.ToInt64)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the leg at index 1 and calls itself until only the header at index 0 is left. Each
    ''' removal fires both ControlRemoved handlers, which update the counter, the height, the token
    ''' list and the group lock. A click on the button first sends close messages for every leg.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Dim lintCount As Integer
        ' Recursive calls and ResetControl pass Nothing, so close messages go out only for a real
        ' click, once.
        If sender IsNot Nothing Then SendCloseMessage()
        For lintCount = 1 To pnlBase.Controls.Count - 1
            If pnlBase.Controls.Count > lintCount Then
                ' Each call restarts at index 1. After a recursive call returns, fewer controls
                ' remain and the guard above skips the indexes that are now past the end.
                pnlBase.Controls.RemoveAt(lintCount)
                btnClear_Click(Nothing, Nothing)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs on the same event as pnlBase_ControlRemoved. Once only the first control is left, the
    ''' group and market locks are cleared so that the next leg may set new ones.
    ''' </summary>
    Private Sub pnlbse_OncontrolRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBase.ControlRemoved
        If pnlBase.Controls.Count < 2 Then
            Me.CapacityGroup = ""
            Me.MarketID = 0
        End If
    End Sub
    ''' <summary>
    ''' With Retain checked, nothing is changed. Otherwise the rows are removed without close
    ''' messages, since callers send those, and the group and market locks are cleared.
    ''' </summary>
    Private Sub ResetControl()
        If Not chkRetainControl.Checked Then
            btnClear_Click(Nothing, Nothing)
            CapacityGroup = ""
            MarketID = 0
        End If
    End Sub
    ''' <summary>
    ''' Reads record 5 of a successful market-by-price reply: field 37 for BUY and field 22 for any
    ''' other side. A numeric value is returned through CDbl and converted back to String, so
    ''' "101.50" comes back as "101.5". A blank, non-numeric or failed reply gives "0.00".
    ''' </summary>
    Public Shared Function GetRatebyCallingServlet(ByVal MarketId As Integer, ByVal ExchangeID As Integer, ByVal Token As Long, ByVal BuySell As String) As String
        Dim lstrMessage As String
        lstrMessage = GetDataByCallingServlet(MarketId, ExchangeID, Token, String.Empty)
        ' A reply must be non-empty and start with the success flag; the empty string returned by
        ' a failed call is refused by the length check.
        If lstrMessage.Length > 0 AndAlso lstrMessage.Substring(0, 1) = SUCCESS_FLAG Then
            Dim lobjRecordHelper As New RecordSplitter.RecordHelper(lstrMessage)
            Dim lintFirstNo As Integer = 5
            Dim lintDisplacement As Integer = 0
            Dim strValue As String
            If BuySell = BUY Then
                strValue = lobjRecordHelper.getField(lintFirstNo, 37 - lintDisplacement).Trim()
            Else
                strValue = lobjRecordHelper.getField(lintFirstNo, 22 - lintDisplacement).Trim()
            End If
            If strValue <> "" Then
                If IsNumeric(strValue) Then
                    Return CDbl(strValue)
                Else
                    Return "0.00"
                End If
            End If
        End If
        Return "0.00"
    End Function
End Class
