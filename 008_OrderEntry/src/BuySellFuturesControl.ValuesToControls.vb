' Fills the futures order-entry controls of BuySellFuturesControl from the DerivativesOrderEntry
' held in mobjOrderEntry, and builds a confirmation view of that order. AddOrder and
' AddArbitrageOrder wrap an incoming DerivativesOrderInfo in a new entry. InitializeControl clears
' the controls and then calls SetValuesToControl, whose choices depend on the entry's Mode (Add,
' Copy, Modify) and on the global default-value, IVRS and DMA settings. ShowOrderDetails fills the
' parallel mobjParameterNames and mobjParameterValues arrays, marks the slots that differ from
' mobjOldOrderEntry when the order is not new, and opens an frmOrderDetails window. The Load
' handler wires key and change handlers and sets panel visibility by exchange and mode.
Imports UserConfig = UserConfiguration.Configuration
Imports System.Threading.Thread
Imports MyColorConfiguration
Imports LoginBackOfficeIdControl.LoginBackOfficeIdControl
Imports Utilities.UtilityKeyEvents
Imports Constants.General

Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region " Control Loading "

    ''' <summary>
    ''' Sets values saved in DerivativesOrderInfo object values to the added controls.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValuesToControl(ByVal pblnAddOrderEntry As Boolean)

        ' The exchange, good-till and Field4 values are copied first so that the default-exchange
        ' override below can replace the exchange text afterwards.
        cboExchange.Text = mobjOrderEntry.Exchange

        cboGoodTillCancel.Text = mobjOrderEntry.GoodTillCancel
        txtGTD.Text = mobjOrderEntry.GoodTillDate

        txtField4.Text = mobjOrderEntry.Field4

        ' The override applies only when the caller passes True (InitializeControl does so for Add
        ' and Copy), ALWAYS_USE_DEFAULT_EXCHANGE is set and DEFAULT_EXCHANGE is not empty.
        If pblnAddOrderEntry = True Then
            If ALWAYS_USE_DEFAULT_EXCHANGE = True AndAlso DEFAULT_EXCHANGE.Length > 0 Then
                cboExchange.Text = DEFAULT_EXCHANGE
            End If
        End If

        ' For bulk orders the contract selector keeps firing its events while the instrument,
        ' symbol, expiry and name are assigned; for every other order those assignments are made
        ' with events suppressed. Both paths re-enable events before PopulateCurrentToken runs.
        If mobjOrderEntry.UsedForBulkOrders = True Then
            ' Processing of bulk orders
            ctlContractSelector.DoNotFireAnyEvents = False
        Else
            ' Processing of all other orders
            ctlContractSelector.DoNotFireAnyEvents = True
        End If
        ctlContractSelector.InstrumentName = mobjOrderEntry.InstrumentName
        ctlContractSelector.Symbol = mobjOrderEntry.Symbol
        ctlContractSelector.ExpiryDate = mobjOrderEntry.ExpiryDate
        ctlContractSelector.Name = mobjOrderEntry.Name
        txtVolume.Focus()

        ' The strike combo is hidden, and the saved strike is pushed through DisplayStrikePrice.
        ctlContractSelector.ShowCboSP = False
        ctlContractSelector.DisplayStrikePrice = mobjOrderEntry.StrikePrice

        ctlContractSelector.OptionType = mobjOrderEntry.OptionType

        ctlContractSelector.DoNotFireAnyEvents = False
        ctlContractSelector.PopulateCurrentToken()

        ' In Modify mode the saved volume, price and disclosed volume are always restored. In
        ' other modes each is restored only when its default-value flag is off, because the
        ' non-Modify branch further down fills in the defaults.
        If gblnUseDefaultQuantity = False OrElse mobjOrderEntry.Mode = CopyMode.Modify Then
            txtVolume.Text = mobjOrderEntry.Volume
        End If

        If gblnUseDefaultPrice = False OrElse mobjOrderEntry.Mode = CopyMode.Modify Then
            ' An empty saved price becomes "0.0000". Otherwise "#.0000" has no forced leading
            ' digit, so a price of 0.5 shows as ".5000" and 125 shows as "125.0000".
            txtPrice.Text = If(String.IsNullOrEmpty(mobjOrderEntry.Price), "0.0000", _
            CDbl(mobjOrderEntry.Price).ToString("#.0000"))
        End If
        If gblnUseDefaultDQ = False OrElse mobjOrderEntry.Mode = CopyMode.Modify Then
            txtDisclosedVolume.Text = mobjOrderEntry.DisclosedVolume
        End If

        cboClientType.Text = mobjOrderEntry.ClientType

        txtTriggerPrice.Text = mobjOrderEntry.TriggerPrice
        ' Only the exact text "0.0000" is treated as "no trigger" and blanked. A value such as "0"
        ' is left as it is.
        If txtTriggerPrice.Text = "0.0000" Then
            txtTriggerPrice.Text = ""
        End If

        SetOrderType()

        txtUserRemarks.Text = mobjOrderEntry.UserRemarks

        txtParticipantCode.Text = mobjOrderEntry.ParticipantCode

        ' Without IVRS, the pro-client flag decides the back-office id. With IVRS, the id is fixed
        ' to the IVRS login and the control is locked.
        If Not gblnIVRS_Configured Then
            If mobjOrderEntry.ProClientIndicator = False Then
                chkProClient.Checked = False


                ' When the client is retained in Add or Copy mode, the previous order's
                ' back-office id is reused and Retain Client is ticked. This is skipped when that
                ' id is "BROKER" (trimmed, any case) or the client type is INSTITUTION or OTHERS.
                If RETAIN_CLIENT Then
                    If mobjOrderEntry.Mode = CopyMode.Add OrElse mobjOrderEntry.Mode = CopyMode.Copy Then
                        If BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim().ToUpper() = "BROKER" OrElse _
                        cboClientType.Text.Trim() = INSTITUTION OrElse cboClientType.Text.Trim() = OTHERS Then ' or not equal to "Others"
                            ' Don't change the back office id if the login is broker.
                        Else
                            ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
                            chkRetainClient.Checked = True
                        End If

                    End If
                Else
                    If Not (ctlBackOfficeId.LoginDetails Is Nothing) Then
                        ' In Add mode a non-blank account prefix seeds the back-office box. In
                        ' Modify mode, or when there is no prefix, the order's own back-office id
                        ' is shown. Nothing is set when the control has no login details.
                        If mobjOrderEntry.Mode = CopyMode.Add AndAlso gstrAccountPrefix.Trim().Length > 0 Then

                            ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
                        Else
                            ctlBackOfficeId.SetTxtBackOfficeId = mobjOrderEntry.BackOfficeId
                        End If

                    End If
                End If

            Else
                chkProClient.Checked = True
                ' For a pro-client order entered under login "OWN", the order entry itself (not
                ' the control) gets back-office id "BROKER".
                If mobjOrderEntry.LoginId.Trim().ToUpper() = "OWN" Then
                    mobjOrderEntry.BackOfficeId = "BROKER"
                End If
            End If
        Else
            ctlBackOfficeId.SetTxtBackOfficeId = IVRS_UserLoginId
            ctlBackOfficeId.Enabled = False
        End If


        ' The id is looked up from the combo text, so it reflects any default exchange applied
        ' above.
        Dim strExchangeId As String = gobjUtilityEMS.GetExchangeId(cboExchange.Text)



        ' For these four exchanges, a newly added order gets client type CLIENT.
        If strExchangeId = EX_NMCE_VALUE _
          OrElse strExchangeId = EX_INDIAINX_VALUE _
          OrElse strExchangeId = EX_DGCX_VALUE _
          OrElse strExchangeId = EX_BSE_VALUE Then
            If mobjOrderEntry.Mode = CopyMode.Add Then
                cboClientType.Text = CLIENT
            End If
        End If
        ' In DMA mode the pro-client panel is hidden. The DMA broker panel is shown except when
        ' modifying an existing order.
        If LoginBackOfficeIdControl.BackOffice.IS_DMA Then
            pnlProClient.Visible = False
            If Me.mobjOrderEntry.Mode = CopyMode.Modify Then
                Me.pnlDMA_Brokers.Visible = False
            Else
                Me.pnlDMA_Brokers.Visible = True
            End If


        Else
            pnlProClient.Visible = True
            pnlDMA_Brokers.Visible = False
        End If
        chkBlockDeal.Checked = mobjOrderEntry.BlockDeal
        ' For block deals the broker code box is filled from NLTBrokerID and brought in front of
        ' overlapping controls.
        If mobjOrderEntry.BlockDeal Then
            txtBrokerCode.Text = mobjOrderEntry.NLTBrokerID
            txtBrokerCode.BringToFront()
        End If

        If mobjOrderEntry.Mode = CopyMode.Modify Then

            If Not gblnIVRS_Configured Then
                ' When modifying, an order booked under BROKER_ID is shown with client type OWN. A
                ' pro-client order shows "BROKER" in the back-office box.
                If mobjOrderEntry.BackOfficeId = BROKER_ID Then
                    cboClientType.Text = OWN
                End If
                If mobjOrderEntry.ProClientIndicator = True Then
                    ctlBackOfficeId.SetTxtBackOfficeId = "BROKER"
                    If mobjOrderEntry.LoginId.Trim().ToUpper() = "OWN" Then
                        mobjOrderEntry.BackOfficeId = "BROKER"
                    End If
                Else
                    ctlBackOfficeId.SetTxtBackOfficeId = mobjOrderEntry.BackOfficeId
                End If
            Else
                ctlBackOfficeId.SetTxtBackOfficeId = IVRS_UserLoginId
            End If

        Else
            ' In Add, Copy and other non-Modify modes, the previous order's client type is carried
            ' over first. For non-bulk orders, the institutional setting can then replace it with
            ' INSTITUTION.
            cboClientType.Text = CLIENT_TYPE_OF_PREVIOUS_ORDER
            If Not mobjOrderEntry.UsedForBulkOrders Then
                If gblnInstitutionalOrders Then
                    cboClientType.Text = INSTITUTION
                End If

                If Not mobjOrderEntry.ContractInfo Is Nothing Then

                    ' Unless the contract has its own order defaults, the global defaults apply.
                    ' Each one is used only when its own flag is on.
                    If Not mobjOrderEntry.ContractInfo.IsDefaultOrdSettings Then
                        If gblnUseDefaultDQ = True Then
                            txtDisclosedVolume.Text = glngDefaultDisclosedQuantity
                        End If
                        If gblnUseDefaultPrice = True Then
                            txtPrice.Text = CDbl(glngDefaultPrice).ToString("0.0000")
                        End If
                        If gblnUseDefaultQuantity = True Then
                            txtVolume.Text = glngDefaultQuantity
                        End If
                        If gblnUseDefaultDQPercent = True Then

                            Dim lngTempQuantity As Long

                            ' Example: a volume of 255 with glngDQPercentage 10 gives 255 * 0.1 =
                            ' 25.5, which rounds up to a disclosed volume of 26. A blank,
                            ' non-numeric or zero volume leaves the disclosed volume unchanged.
                            If IsNumeric(txtVolume.Text.Trim()) AndAlso CLng(txtVolume.Text.Trim()) > 0 Then
                                lngTempQuantity = CLng(txtVolume.Text.Trim())
                                txtDisclosedVolume.Text = Math.Ceiling(lngTempQuantity * (glngDQPercentage / 100))
                            End If
                        End If
                    Else
                        ' With contract-specific defaults, each numeric default replaces the
                        ' field. A non-numeric default keeps the value restored above.
                        If IsNumeric(mobjOrderEntry.ContractInfo.defaultDQ) Then

                            txtDisclosedVolume.Text = mobjOrderEntry.ContractInfo.defaultDQ
                        End If
                        If IsNumeric(mobjOrderEntry.ContractInfo.defaultQTY) Then

                            txtVolume.Text = mobjOrderEntry.ContractInfo.defaultQTY
                        End If
                        If IsNumeric(mobjOrderEntry.ContractInfo.defaultPrice) Then

                            txtPrice.Text = IIf(String.IsNullOrEmpty(mobjOrderEntry.ContractInfo.defaultPrice), _
                                "0.0000", CDbl(mobjOrderEntry.ContractInfo.defaultPrice).ToString("0.0000"))
                        End If

                    End If

                End If
                If Not gblnIVRS_Configured Then
                    ' pnlProClient.Enabled is set from PRO_CLIENT_INDICATOR in the Load handler
                    ' for non-Modify modes. Pro-client is ticked by default only when that panel
                    ' is enabled and the default setting asks for it.
                    If pnlProClient.Enabled AndAlso gblnDefaultSettingOfProClientIfApplicable Then
                        chkProClient.Checked = True
                    End If
                End If

            End If
        End If

        SetBuySellIndicatorColor()
        ' Comparing by Name resets the fore colour to white whenever anything else was applied.
        If Me.ForeColor.Name <> Color.White.Name Then
            Me.ForeColor = Color.White
        End If
        txtVolume.Focus()

    End Sub

    ''' <summary>
    ''' Fills the 15 label slots (0–14) that pair by index with mobjParameterValues. Slots 0–4, 7,
    ''' 8, 10, 12 and 13 always get a name; 5, 6, 9, 11 and 14 are left blank when their field does
    ''' not apply.
    ''' </summary>
    Private Sub SetOrderDetailNamesForDisplay()
        mobjParameterNames(0) = "BuySellIndicator"
        mobjParameterNames(1) = "Exchange"
        mobjParameterNames(2) = "Symbol"
        mobjParameterNames(3) = "InstrumentType"
        mobjParameterNames(4) = "ExpiryDate"
        mobjParameterNames(7) = "Volume"
        mobjParameterNames(8) = "GoodTillDate"
        mobjParameterNames(10) = "Price"
        mobjParameterNames(12) = "BackOfficeId"
        mobjParameterNames(13) = "OrderType"
        ' The strike label is kept only when the selector shows strikes and the strike is neither
        ' -1 nor 0. A strike of "0" or "-1" leaves slot 5 blank.
        If ctlContractSelector.ShowStrikePrice AndAlso CDbl(mobjOrderEntry.StrikePrice) <> -1 AndAlso CDbl(mobjOrderEntry.StrikePrice) <> 0 Then
            mobjParameterNames(5) = "StrikePrice"
        Else
            mobjParameterNames(5) = ""
        End If
        If ctlContractSelector.ShowOptionType Then
            mobjParameterNames(6) = "OptionType"
        Else
            mobjParameterNames(6) = ""
        End If
        If txtDisclosedVolume.Enabled Then
            mobjParameterNames(9) = "DisclosedVolume"
        Else
            mobjParameterNames(9) = ""
        End If

        If txtTriggerPrice.Enabled Then
            mobjParameterNames(11) = "TriggerPrice"
        Else
            mobjParameterNames(11) = ""
        End If
        If cboClientType.Enabled Then
            mobjParameterNames(14) = "ClientType"
        Else
            mobjParameterNames(14) = ""
        End If

    End Sub

    Private Sub SetOrderDetailValuesForDisplay( _
    ByVal pobjOrderEntry As DerivativesOrderEntry)
        ' The parameter array is cleared before refilling, so slots not assigned below keep no
        ' value from an earlier display.
        Array.Clear(Me.mobjParameterValues, 0, Me.mobjParameterValues.Length - 1)

        If Not pobjOrderEntry Is Nothing Then
            mobjParameterValues(0) = pobjOrderEntry.BuySellIndicator
            mobjParameterValues(1) = pobjOrderEntry.Exchange
            mobjParameterValues(2) = pobjOrderEntry.Symbol
            mobjParameterValues(3) = pobjOrderEntry.InstrumentName
            mobjParameterValues(4) = pobjOrderEntry.ExpiryDate
            mobjParameterValues(5) = pobjOrderEntry.StrikePrice
            mobjParameterValues(6) = pobjOrderEntry.OptionType
            mobjParameterValues(7) = pobjOrderEntry.Volume
            ' Slot 8 of the names array now holds the GoodTillCancel value in place of the
            ' "GoodTillDate" label. CompareOrderDetailForChanges compares it against the old
            ' order's GoodTillCancel.
            mobjParameterNames(8) = pobjOrderEntry.GoodTillCancel
            ' The good-till date shown comes from the date picker's date part, not from the order
            ' entry.
            mobjParameterValues(8) = dtpGoodTillDate.Value.Date
            mobjParameterValues(9) = pobjOrderEntry.DisclosedVolume
            ' A price that converts to zero is shown as "Market Order" instead of a number.
            If CDbl(pobjOrderEntry.Price) = 0.0F Then
                mobjParameterValues(10) = "Market Order"
            Else
                mobjParameterValues(10) = pobjOrderEntry.Price
            End If
            mobjParameterValues(11) = pobjOrderEntry.TriggerPrice
            ' The back-office slot shows the control's SubUserDetail rather than the order's
            ' BackOfficeId.
            mobjParameterValues(12) = ctlBackOfficeId.SubUserDetail
            ' Only Regular and SL order types get a display text. Any other type leaves slot 13 as
            ' cleared above.
            If CDbl(pobjOrderEntry.OrderType) = OrderTypes.Regular Then
                mobjParameterValues(13) = "Regular Lot"
            ElseIf CDbl(pobjOrderEntry.OrderType) = OrderTypes.SL Then
                mobjParameterValues(13) = "StopLoss"
            End If
            mobjParameterValues(14) = pobjOrderEntry.ClientType
        End If

    End Sub

    ''' <summary>
    ''' Names must be set before values, because the value step overwrites names slot 8. Passing 1
    ''' opens the window with no changed slots; any other value compares against mobjOldOrderEntry.
    ''' </summary>
    Private Sub ShowOrderDetails(ByVal pintAddOrder As Integer)

        ' Set parameter names
        SetOrderDetailNamesForDisplay()

        ' Set parameter values
        SetOrderDetailValuesForDisplay(mobjOrderEntry)

        If pintAddOrder = 1 Then
            ' this is a new order
            mobjOrderDetails = New frmOrderDetails(mobjParameterNames, mobjParameterValues, Nothing)
        Else
            'Find out parameters which have changed in modification/copy mode
            Dim arrChangedOrderDetails As Integer() = Me.CompareOrderDetailForChanges(mobjOldOrderEntry)
            Me.mobjOrderDetails = New frmOrderDetails(mobjParameterNames, mobjParameterValues, arrChangedOrderDetails)
        End If

        ' The window is placed inside the main MDI form at (300, 300), and SetSize is called only
        ' after Show.
        Me.mobjOrderDetails.MdiParent = gfrmMDIMain
        mobjOrderDetails.Location = New System.Drawing.Point(300, 300)
        mobjOrderDetails.Show()
        mobjOrderDetails.SetSize()

    End Sub

    ''' <summary>
    ''' Returns the slot indexes whose current display value differs from the saved old order, for
    ''' example {7, 10} when only volume and price changed. Strings are trimmed first, so "100 " and
    ''' "100" count as equal.
    ''' </summary>
    Private Function CompareOrderDetailForChanges(ByVal pobjOldOrderEntryObject As ChangedOrderDetails) As Integer()

        Dim arlChanged As New ArrayList()

        If Not mobjParameterValues(7).Trim() = pobjOldOrderEntryObject.Volume.Trim() Then
            arlChanged.Add(7)
        End If

        If Not mobjParameterValues(10).Trim() = pobjOldOrderEntryObject.Price.Trim() Then
            arlChanged.Add(10)
        End If

        If Not mobjParameterValues(9).Trim() = pobjOldOrderEntryObject.DisclosedVolume.Trim() Then
            arlChanged.Add(9)
        End If

        ' The order type is compared without regard to case, against the display text ("Regular
        ' Lot" or "StopLoss") placed in slot 13.
        If Not mobjParameterValues(13).Trim().ToUpper() = pobjOldOrderEntryObject.OrderType.Trim().ToUpper() OrElse _
        Not mobjParameterValues(13).Trim().ToUpper() = pobjOldOrderEntryObject.OrderType.Trim().ToUpper() Then
            arlChanged.Add(13)
        End If

        ' The trigger price counts as changed only while its box is enabled.
        If txtTriggerPrice.Enabled Then
            If Not mobjParameterValues(11).Trim() = pobjOldOrderEntryObject.TriggerPrice.Trim() Then
                arlChanged.Add(11)
            End If
        End If

        ' Slot 8 counts as changed if either the good-till date or the good-till-cancel value
        ' differs.
        If Not mobjParameterValues(8) = pobjOldOrderEntryObject.GoodTillDate OrElse
            Not mobjParameterNames(8) = pobjOldOrderEntryObject.GoodTillCancel Then
            arlChanged.Add(8)
        End If

        ' ToArray with GetType(Integer) builds a typed Integer array; an empty list gives an empty
        ' array.
        CompareOrderDetailForChanges = arlChanged.ToArray(GetType(Integer))

    End Function

#End Region

#Region " Clear Controls and Enable and Disable controls "


    Private Sub ClearControls()
        ' mblnClearingControls is True only while the exchange, contract, volume, price and
        ' trigger fields are being emptied.
        mblnClearingControls = True
        cboExchange.Text = ""
        ClearContract(ctlContractSelector)

        txtVolume.Text = ""
        txtPrice.Text = ""


        txtTriggerPrice.Text = ""

        mblnClearingControls = False

        ' The back-office control resets its own display through this property.
        ctlBackOfficeId.ResetControlDisplay = True

        cboGoodTillCancel.Text = ""
        chkRetainClient.Checked = False
        btnSaveOrder.Text = ""
        chkProClient.Checked = False
        txtUserRemarks.Text = ""
        chkBlockDeal.Checked = False
    End Sub


#End Region

#Region "Form Events"

    Public Function InitializeControl() As Boolean

        ClearControls()

        ' Add and Copy load the script details first and allow the default-exchange override.
        ' Modify and any other mode, such as the arbitrage mode 3, restore values without it.
        If mobjOrderEntry.Mode = CopyMode.Add OrElse mobjOrderEntry.Mode = CopyMode.Copy Then
            mobjOrderEntry.SetScriptInfoDetails()
            SetValuesToControl(True)
        Else
            SetValuesToControl(False)
        End If

    End Function

#End Region

#Region " Populate Contract and booking of Order "


    ''' <summary>
    ''' Initialize Contract controls with given exchange and market 
    ''' </summary>
    ''' <param name="pstrExchangeString">Exchange as string</param>
    ''' <param name="pstrMarketString">Market as string</param>
    ''' <remarks></remarks>
    Private Sub SetExpiryDates(ByVal pstrExchangeString As String, ByVal pstrMarketString As String)

        ' A missing or blank exchange clears the expiry dates and resets the selector to (0, 0).
        ' Execution still continues to the lookups below.
        If pstrExchangeString Is Nothing OrElse pstrExchangeString.Trim() = "" Then
            ctlContractSelector.ExpiryDates = Nothing
            ctlContractSelector.SetExchangeMarket(0, 0)
        End If

        Dim strExchangeId As String = gobjUtilityEMS.GetExchangeId(pstrExchangeString)
        Dim strMarketId As String = gobjUtilityEMS.GetMarketId(pstrMarketString, "")

        ' And binds tighter than OrElse, so this passes when the business logic and its
        ' ScriptDetails both exist, or when gobjUtilitySQLScript exists.
        If Not mobjBusinessLogic Is Nothing AndAlso Not mobjBusinessLogic.ScriptDetails Is Nothing OrElse Not gobjUtilitySQLScript Is Nothing Then
            ctlContractSelector.SetExchangeMarket(strExchangeId, strMarketId)
            ' With either LDB flag set, expiries come from the SQL script utility; otherwise they
            ' come from the business-logic script details.
            If gblnLDBSelf OrElse gblnLDBAll Then
                ctlContractSelector.ExpiryDates = gobjUtilitySQLScript.FetchScriptExpiryDates(strExchangeId, strMarketId)
            ElseIf Not mobjBusinessLogic Is Nothing AndAlso Not mobjBusinessLogic.ScriptDetails Is Nothing Then
                ctlContractSelector.ExpiryDates = mobjBusinessLogic.ScriptDetails.FetchScriptExpiryDates(strExchangeId, strMarketId)
            End If
        End If

    End Sub


    ''' <summary>
    ''' A Nothing info object returns False without setting pstrErrorMessage. Any exception returns
    ''' False with the exception message.
    ''' </summary>
    Public Function AddOrder(ByVal pobjDerivativesOrderInfo As DerivativesOrderInfo, ByRef pstrErrorMessage As String, Optional ByVal pblnPrcNQty As Boolean = False) As Boolean

        Try

            If Not pobjDerivativesOrderInfo Is Nothing Then

                If gstrAccountPrefix.Trim().Length > 0 Then
                    ctlBackOfficeId.ShowAccountPrefix = True
                End If

                lblConfirm.Visible = False
                ' The incoming info is forced to Add mode before it is wrapped.
                pobjDerivativesOrderInfo.Mode = CopyMode.Add

                ' When pblnPrcNQty is True the current controls are kept and the exchange-change
                ' flag is not raised. The same flag is passed on to PopulateControls.
                If Not pblnPrcNQty Then
                    ClearControls()
                    mblnIsFireExchangeChangeEvent = True
                End If
                mlbnOrderEntered = False

                mobjOrderEntry = New DerivativesOrderEntry(pobjDerivativesOrderInfo)
                ' Removing the handler before adding it means OrderSentToServer is never attached
                ' twice to the entry.
                RemoveHandler mobjOrderEntry.OrderSent, AddressOf OrderSentToServer
                AddHandler mobjOrderEntry.OrderSent, AddressOf OrderSentToServer
                mobjOrderEntry.BusinessLogic = mobjBusinessLogic
                ' Copies this control's CONTROL_ON_ORDER_ENTRY into the shared field on
                ' DerivativesOrderEntry, so it applies to every entry.
                DerivativesOrderEntry.CONTROL_ON_ORDER_ENTRY = CONTROL_ON_ORDER_ENTRY

                ' On the first load, or whenever the price box is disabled, the controls are
                ' re-enabled but the exchange combo stays locked.
                If mblnLoadedFirst OrElse Not txtPrice.Enabled Then
                    EnableDisableControls(True)
                    cboExchange.Enabled = False
                    mblnLoadedFirst = False
                End If

                ' Expiry changes update the strike and option only for bulk orders.
                ctlContractSelector.ChangeStrikeNOptionOnExpiryDate = mobjOrderEntry.UsedForBulkOrders
                PopulateControls(True, pblnPrcNQty)

                ' The maximum-quantity check is marked as not yet done for this new order.
                mblnIsMaxQtyValidationDone = False
                Return True

            End If

        Catch ex As Exception
            pstrErrorMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Arbitrage orders use mode 3. Unlike AddOrder, this method always clears and enables the
    ''' controls, does not lock the exchange and attaches no OrderSent handler.
    ''' </summary>
    Public Function AddArbitrageOrder(ByVal pobjDerivativesOrderInfo As DerivativesOrderInfo, ByRef pstrErrorMessage As String) As Boolean

        Try

            If Not pobjDerivativesOrderInfo Is Nothing Then

                lblConfirm.Visible = False
                ' The third mode for arbitrage orders
                pobjDerivativesOrderInfo.Mode = 3

                mlbnOrderEntered = False

                ClearControls()

                mobjOrderEntry = New DerivativesOrderEntry(pobjDerivativesOrderInfo)

                mobjOrderEntry.BusinessLogic = mobjBusinessLogic

                EnableDisableControls(True)

                PopulateControls(True, False)

                Return True

            End If

        Catch ex As Exception
            pstrErrorMessage = ex.Message
            Return False
        End Try

    End Function


    Private Sub DisabledScripChangingControls()
        cboExchange.Enabled = False
    End Sub


    ''' <summary>
    ''' Loading Event 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BuySellFuturesControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Each handler is removed before it is added, so running Load again does not stack
        ' duplicate key-press, text-change or IVRS handlers.
        RemoveHandler txtVolume.KeyPress, AddressOf TextBox_Numeric_KeyPress
        AddHandler txtVolume.KeyPress, AddressOf TextBox_Numeric_KeyPress
        RemoveHandler txtTriggerPrice.KeyPress, AddressOf TextBox_Numeric_KeyPress_withMinusPlus
        AddHandler txtTriggerPrice.KeyPress, AddressOf TextBox_Numeric_KeyPress_withMinusPlus
        RemoveHandler txtPrice.KeyPress, AddressOf TextBox_Numeric_KeyPress_withMinusPlus
        AddHandler txtPrice.KeyPress, AddressOf TextBox_Numeric_KeyPress_withMinusPlus
        RemoveHandler txtPrice.TextChanged, AddressOf HandlePriceChangeForProtectionPrice
        AddHandler txtPrice.TextChanged, AddressOf HandlePriceChangeForProtectionPrice

        RemoveHandler txtDisclosedVolume.KeyPress, AddressOf TextBox_Numeric_KeyPress
        AddHandler txtDisclosedVolume.KeyPress, AddressOf TextBox_Numeric_KeyPress

        ' Handles the delegate to update the combobox showing this user (if using nltuser as user for ivrs)
        RemoveHandler IVRS_UserChanged, AddressOf IVRSUserChanged
        AddHandler IVRS_UserChanged, AddressOf IVRSUserChanged

        ' Registers the key-down handling for all child controls of this control.
        Me.SetKeyDownControl(Me.Controls)
        ' To invisible the panel on the basis of Exchange
        VisibleInvisiblePanel(mobjOrderEntry.Exchange, mobjOrderEntry.Market)
        ctlContractSelector.SelectFirstExpiryDate = True

        ' For new orders on NMCE, BSE or the exchange named by EX_USE, the good-till panel is
        ' hidden.
        If mobjOrderEntry.Mode = CopyMode.Add Then
            If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_NMCE_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = gobjUtilityEMS.GetExchangeId(EX_USE) Then
                pnlGoogTill.Visible = False
            End If
        End If


        MapControlToProperties()

        ' In every mode except Modify, the pro-client panel's enabled state comes from
        ' PRO_CLIENT_INDICATOR.
        If mobjOrderEntry.Mode <> CopyMode.Modify Then
            pnlProClient.Enabled = PRO_CLIENT_INDICATOR
        End If

        ctlBackOfficeId.IS_INOrderEntryPanel = True
        ctlBackOfficeId.CheckInstrumentFlag = False

        mobjLastOrderTimeStamp.Start()

        ' If user change the expiry date then strike and option types are getting changed corresponding to the 
        ' current expiry date.
        AddHandler ctlContractSelector.ExpiryDateValueChanged, AddressOf ExpDateChanged

        ' The broker code box is always hidden for BSE. On other exchanges it stays visible only
        ' in Modify mode.
        If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE Then
            txtBrokerCode.Visible = False
        Else
            If mobjOrderEntry.Mode <> CopyMode.Modify Then
                txtBrokerCode.Visible = False
            End If
        End If

        ctlContractSelector.ContractSelectorIIBX = False
    End Sub

#End Region

End Class
