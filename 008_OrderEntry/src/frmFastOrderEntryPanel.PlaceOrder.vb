' Provides the fast order entry panel's order-loading paths for cash and derivative orders. Each
' PlaceOrder overload clears the form, stores the order info, and copies market, exchange, board
' lot, symbol and tick size from it, reloading the security in arbitrage mode. It then fills the
' book and client type lists and writes defaults into the controls. Next it enables or locks
' controls by mode and colours the form by side. The constructor wires a key-down handler into
' every nested control. The back office change handler remembers the last id, which
' SetValuesToControlCash puts back on the next add or arbitrage order when client retention is on.
Imports TransactionLog.clsTransactionLog5
Imports Pelralix
Imports System.Net.Sockets
Imports HTTPRequestHelper
Imports System.Web
Imports Infrastructure
Imports Utilities

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

    Public mblnFormActive As Boolean
    ''' <summary>
    ''' Starts at 1 until PlaceOrder copies the security's board lot. SetValuesToControlCash uses it
    ''' as the default volume when no default quantity is configured.
    ''' </summary>
    Private mlngBoardLotQuantity As Long = 1
    Private mstrTempBackOfficeId As String = "" ' Take This Back Office If Multiple Back office Exists Else From Login
    ''' <summary>
    ''' Copied from the shared setting when the form is built, and read again on each
    ''' SetValuesToControlCash call in non-edit modes.
    ''' </summary>
    Private RETAIN_CLIENT As Boolean = OrderEntry.BuySellControl.RETAIN_CLIENT
    ''' <summary>
    ''' Set by ctlBackOfficeId_BackOfficeIdChanged and read by SetValuesToControlCash to prefill the
    ''' next order.
    ''' </summary>
    Private BACKOFFICE_ID_OF_PREVIOUS_ORDER As String = ""
    Private CLIENT_TYPE_OF_PREVIOUS_ORDER As String = ""
    Dim pstrQuantity As String, pstrPrice As String, pstrDiscVolume As String
    Dim pstrTriggerPrice As String, pintBookType As Integer
    Dim pdblLtp As Double, pdblBidPrice As Double, pdblOfferPrice As Double
    ''' <summary>
    ''' Always False for cash orders. For derivatives it is taken from the contract info.
    ''' </summary>
    Private IsSpreadContract As Boolean = False

    'Order Message

    Private mstrMsgCode As String = New String(CChar(" "), 10)
    ''' <summary>
    ''' Each message field is a string padded with trailing spaces to a fixed width, for example 30
    ''' spaces for mstrISINNo and 2 for mstrSeries, so any replacement value needs the same width.
    ''' </summary>
    Private mstrTblName As String = "Orders                        "
    Private mstrAddOrdercd As String = "2000      "
    Private mstrEditOrdercd As String = "2040      "
    Private mstrDirection As String = "1"
    Private mstrIntToken As String = "0         "
    Private mstrISINNo As String = New String(CChar(" "), 30)
    Private mstrSeries As String = New String(CChar(" "), 2)
    Private mstrMsgType As String = New String(CChar(" "), 1)
    Private mstrFiller As String = New String(CChar(" "), 2)
    Private mstrToken2 As String = "0         "
    Private mstrMsgOrgTime As String = "0         "
    Private mstrPurpose As String = "P"

    Public Sub New()
        InitializeComponent()
        PRO_CLIENT_INDICATOR = modMDI.gblnProOrders
        ' Wraps OrderResponseArrived in the HTTP helper's response delegate so it can be passed on
        ' as a callback.
        mobjMessageArrivedDelegate = New HTTPRequestHelper.HTTPHelper.ResponseReturned(AddressOf OrderResponseArrived)
        SetKeyDownControl(Me.Controls)
        ' The remove-then-add pair leaves exactly one subscription, so a price change never runs
        ' the handler twice.
        RemoveHandler txtPrice.TextChanged, AddressOf HandlePriceChangeForProtectionPrice
        AddHandler txtPrice.TextChanged, AddressOf HandlePriceChangeForProtectionPrice
    End Sub

#Region "Back Office Id Control Related"
    Public Sub InitializeBackOfficeIDControl()
        ctlBackOfficeId.LoginDetails = gobjBusinessLogic.LoginDetails
    End Sub
#End Region

    ''' <summary>
    ''' Remembers only non-blank ids, and only when retention is on outside edit mode, so editing an
    ''' existing order never changes the id that the next fresh order will reuse.
    ''' </summary>
    Private Sub ctlBackOfficeId_BackOfficeIdChanged() Handles ctlBackOfficeId.BackOfficeIdChanged
        If RETAIN_CLIENT = True AndAlso Me.Mode <> OrderEntry.BuySellCashControl.MODES.Edit Then
            If Not String.IsNullOrWhiteSpace(ctlBackOfficeId.SubUserDetail) Then
                BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlBackOfficeId.SubUserDetail
            End If
        End If
    End Sub

    Public Sub SetValuesToControlCash()
        Try
            If Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                ctlBackOfficeId.SetTxtBackOfficeId = mobjCashOrderInfo.BackOfficeId
                cboBookType.Text = mobjCashOrderInfo.BookType
                chkProClient.Checked = mobjCashOrderInfo.ProClientIndicator
                ' The handler is called directly because Checked raises CheckedChanged only when
                ' its value actually changes, and the pro-client effects must apply even when it
                ' does not.
                chkProClient_CheckedChanged(Nothing, Nothing)

            Else

                RETAIN_CLIENT = OrderEntry.BuySellControl.RETAIN_CLIENT
                chkRetainClient.Enabled = RETAIN_CLIENT
                chkRetainClient.Checked = RETAIN_CLIENT
                If RETAIN_CLIENT = True Then

                    If Me.Mode = OrderEntry.BuySellCashControl.MODES.Add OrElse Me.Mode = OrderEntry.BuySellCashControl.MODES.Arbitrage Then
                        ' The empty branch is intentional: the field is left unfilled when the
                        ' previous id trims and upper-cases to "BROKER" (so " broker " matches) or
                        ' the client type is institution or others.
                        If BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim().ToUpper() = "BROKER" OrElse (cboClientType.Text.Trim() = Constants.INSTITUTION OrElse cboClientType.Text.Trim() = Constants.OTHERS) Then

                        Else
                            ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
                            chkRetainClient.Checked = True
                        End If
                    Else

                    End If
                ElseIf ctlBackOfficeId.LoginDetails IsNot Nothing Then
                    ' This branch runs when retention is off. In add mode a non-blank account
                    ' prefix is prefilled. Arbitrage mode, or a blank prefix, gets an empty field.
                    If Me.Mode = OrderEntry.BuySellCashControl.MODES.Add AndAlso modMDI.gstrAccountPrefix.Trim.Length > 0 Then

                        ctlBackOfficeId.SetTxtBackOfficeId = modMDI.gstrAccountPrefix
                    Else
                        ctlBackOfficeId.SetTxtBackOfficeId = ""
                    End If
                End If

                ' Any client type other than CLIENT is replaced with the remembered previous
                ' client type.
                If cboClientType.Text <> Constants.CLIENT Then
                    cboClientType.Text = CLIENT_TYPE_OF_PREVIOUS_ORDER
                End If

                ' The pro-client default is applied, and its handler is called only when that
                ' default is checked.
                chkProClient.Checked = modMDI.gblnDefaultSettingOfProClientIfApplicable
                If chkProClient.Checked = True Then
                    chkProClient_CheckedChanged(Nothing, Nothing)
                End If
                ' In non-edit modes this overwrites the volume that PlaceOrder copied from the
                ' order. For example, with default quantity off and a board lot of 50, the box
                ' shows 50 whatever volume the order carried.
                If modMDI.gblnUseDefaultQuantity = True Then
                    txtVolume.Text = modMDI.glngDefaultQuantity
                Else
                    txtVolume.Text = mlngBoardLotQuantity
                End If
                If modMDI.gblnUseDefaultPrice = True Then
                    txtPrice.Text = modMDI.glngDefaultPrice
                End If
                ' The disclosed volume default is used only when the box is enabled. Otherwise the
                ' box is blanked, discarding the order's value.
                If modMDI.gblnUseDefaultDQ AndAlso txtDisclosedVolume.Enabled Then
                    txtDisclosedVolume.Text = modMDI.glngDefaultDisclosedQuantity
                Else
                    txtDisclosedVolume.Text = ""
                End If
            End If
        Catch ex As Exception
            Logger.WriteLog("Fast OrderEntry Panel Setvalues To Control" & ex.Message)
        End Try
    End Sub


#Region "Place Fresh Order"
    ''' <summary>
    ''' ClearControls runs before the new info is stored. Market, board lot and tick size must be
    ''' set before SetValuesToControlCash, because that method reads mlngBoardLotQuantity for the
    ''' default volume.
    ''' </summary>
    Public Sub PlaceOrder(ByVal pobjCashOrderInfo As OrderEntry.CashOrderInfo)
        Try
            chkDelivery.Text = "CNC"
            IsEquityOrder = True
            ClearControls()
            mobjCashOrderInfo = pobjCashOrderInfo

            Mode = DirectCast(mobjCashOrderInfo.Mode, OrderEntry.BuySellCashControl.MODES)
            mstrBuySellIndicator = mobjCashOrderInfo.BuySellIndicator
            IsSpreadContract = False
            If mobjCashOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Arbitrage Then
                ' Arbitrage orders get fresh security details, looked up by parsing the exchange
                ' and market ids as integers along with the token. A non-numeric id throws, which
                ' lands in the catch and closes the form.
                mobjCashOrderInfo.SecurityInfo = gobjUtilityScript.GetScript(Integer.Parse(gobjUtilityEMS.GetExchangeId(mobjCashOrderInfo.Exchange)), mobjCashOrderInfo.Token, Integer.Parse(gobjUtilityEMS.GetMarketId(mobjCashOrderInfo.Market.Trim(), "")))
                mintMarketId = mobjCashOrderInfo.SecurityInfo.MarketId
                mintExchangeId = mobjCashOrderInfo.SecurityInfo.ExchangeId
                mlngBoardLotQuantity = mobjCashOrderInfo.SecurityInfo.BoardLotQuantity
                mstrSymbol = mobjCashOrderInfo.Symbol
                mdblTickSize = mobjCashOrderInfo.SecurityInfo.TickSize
            Else
                mintMarketId = mobjCashOrderInfo.SecurityInfo.MarketId
                mintExchangeId = mobjCashOrderInfo.SecurityInfo.ExchangeId
                mlngBoardLotQuantity = mobjCashOrderInfo.SecurityInfo.BoardLotQuantity
                mstrSymbol = mobjCashOrderInfo.Symbol
                mdblTickSize = mobjCashOrderInfo.SecurityInfo.TickSize
            End If

            btnSend.Text = mobjCashOrderInfo.BuySellIndicator
            ' In edit mode these values stay as shown. In other modes SetValuesToControlCash may
            ' replace the volume, price and disclosed volume.
            txtPrice.Text = mobjCashOrderInfo.Price
            txtVolume.Text = mobjCashOrderInfo.Volume
            txtDisclosedVolume.Text = mobjCashOrderInfo.DisclosedVolume

            FillBookTypeCash()
            FillClientTypes()
            SetValuesToControlCash()


            If Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                EnableDisableControl(True)
                chkDelivery.Checked = modMDI.gblnDefaultSettingOfDelivery
                ' When speculative trading is off, delivery is forced on and the checkbox is
                ' disabled, whatever the default setting says.
                If modMDI.gblnSpeculative = False Then
                    chkDelivery.Checked = True
                End If
                chkDelivery.Enabled = modMDI.gblnSpeculative
                ' In add mode the first book type is selected, so the book type copied in edit
                ' mode is ignored here.
                cboBookType.SelectedIndex = 0
            ElseIf Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                If mobjCashOrderInfo.BookType = Constants.ORDER_TYPE_SL Then
                    txtTriggerPrice.Text = mobjCashOrderInfo.TriggerPrice
                    ' A stored trigger of "0.0000" means no trigger, so the box is shown empty
                    ' rather than as zero.
                    If txtTriggerPrice.Text = "0.0000" Then
                        txtTriggerPrice.Text = ""
                    End If
                End If
                chkDelivery.Checked = mobjCashOrderInfo.Delivery
                EnableDisableControl(False)
            End If
            If PRO_CLIENT_INDICATOR = False Then chkProClient.Enabled = False
            Me.Text = mobjCashOrderInfo.Exchange & "-" & mobjCashOrderInfo.SecurityInfo.Name
            ' Only the exact text "BUY" gives blue, and any other indicator gives red.
            If mobjCashOrderInfo.BuySellIndicator = "BUY" Then
                Me.BackColor = Drawing.Color.Blue
            Else
                Me.BackColor = Drawing.Color.Red
            End If
            setFocusOnControl()
        Catch ex As Exception
            ' Any failure while loading is logged and the panel closes instead of showing a
            ' half-filled order.
            Logger.WriteLog("Fast OrderEntry PlaceOrder Contract" & ex.Message)
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Unlike the cash overload, delivery is cleared first, and SetValuesToControlContract runs
    ''' after the price and volume are written.
    ''' </summary>
    Public Sub PlaceOrder(ByVal pobjDerOrderInfo As OrderEntry.DerivativesOrderInfo)
        Try
            chkDelivery.Text = "CNC"
            IsEquityOrder = False
            ClearControls()
            mobjDerOrderInfo = pobjDerOrderInfo
            Mode = DirectCast(mobjDerOrderInfo.Mode, OrderEntry.BuySellCashControl.MODES)
            mstrBuySellIndicator = mobjDerOrderInfo.BuySellIndicator
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Arbitrage Then
                ' The looked-up script is cast to ContractBase. A lookup result of another type
                ' throws, which the catch logs before closing the form.
                mobjDerOrderInfo.ContractInfo = DirectCast(gobjUtilityScript.GetScript(Integer.Parse(gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange)), mobjDerOrderInfo.Token, Integer.Parse(gobjUtilityEMS.GetMarketId(mobjDerOrderInfo.Market.Trim(), ""))), ContractBase)

                mintMarketId = mobjDerOrderInfo.ContractInfo.MarketId
                mintExchangeId = mobjDerOrderInfo.ContractInfo.ExchangeId
                mlngBoardLotQuantity = mobjDerOrderInfo.ContractInfo.BoardLotQuantity
                mstrSymbol = mobjDerOrderInfo.Symbol
                mdblTickSize = mobjDerOrderInfo.ContractInfo.TickSize
            Else
                mintMarketId = mobjDerOrderInfo.ContractInfo.MarketId
                mintExchangeId = mobjDerOrderInfo.ContractInfo.ExchangeId
                mlngBoardLotQuantity = mobjDerOrderInfo.ContractInfo.BoardLotQuantity
                mstrSymbol = mobjDerOrderInfo.Symbol
                mdblTickSize = mobjDerOrderInfo.ContractInfo.TickSize
            End If

            IsSpreadContract = mobjDerOrderInfo.ContractInfo.IsSpreadContract
            FillBookTypeContract()
            FillClientTypes()
            Me.Text = mobjDerOrderInfo.Exchange & "-" & mobjDerOrderInfo.ContractInfo.Name
            If mobjDerOrderInfo.BuySellIndicator = "BUY" Then
                Me.BackColor = Drawing.Color.Blue
            Else
                Me.BackColor = Drawing.Color.Red
            End If
            ' Delivery is reset here and then set from the default setting in add mode, or from
            ' the order in edit mode.
            chkDelivery.Checked = False
            btnSend.Text = mobjDerOrderInfo.BuySellIndicator
            txtPrice.Text = mobjDerOrderInfo.Price
            txtVolume.Text = mobjDerOrderInfo.Volume
            txtDisclosedVolume.Text = mobjDerOrderInfo.DisclosedVolume

            SetValuesToControlContract()

            If Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                chkDelivery.Checked = modMDI.gblnDefaultSettingOfDelivery
                EnableDisableControl(True)
                cboBookType.SelectedIndex = 0
            ElseIf Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                If mobjDerOrderInfo.BookType = Constants.ORDER_TYPE_SL Then
                    txtTriggerPrice.Text = mobjDerOrderInfo.TriggerPrice
                    If txtTriggerPrice.Text = "0.0000" Then
                        txtTriggerPrice.Text = ""
                    End If
                End If
                EnableDisableControl(False)
            End If
            If PRO_CLIENT_INDICATOR = False Then chkProClient.Enabled = False
            If Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                ' In edit mode the order's own delivery flag is applied last, after
                ' EnableDisableControl and the other defaults, so it overrides them.
                chkDelivery.Checked = mobjDerOrderInfo.Delivery
            End If
            setFocusOnControl()
        Catch ex As Exception
            Logger.WriteLog("Fast OrderEntry PlaceOrder Contract" & ex.Message)
            Me.Close()
        End Try

    End Sub
#End Region


#Region "Control Key Down"
    ''' <summary>
    ''' Recurses through child collections so controls inside panels and groups also get
    ''' ControlKeyDown. Removing before adding keeps a single subscription per control if this runs
    ''' again.
    ''' </summary>
    Private Sub SetKeyDownControl(ByRef pobjControls As Control.ControlCollection)
        For Each selControl As Control In pobjControls
            RemoveHandler selControl.KeyDown, AddressOf ControlKeyDown
            AddHandler selControl.KeyDown, AddressOf ControlKeyDown
            If selControl.Controls.Count > 0 Then
                SetKeyDownControl(selControl.Controls)
            End If
        Next
    End Sub

#End Region


End Class
