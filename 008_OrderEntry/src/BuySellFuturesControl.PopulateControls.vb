' Fills the futures order-entry form from the shared mobjOrderEntry object and copies the form
' back into it. PopulateControls has two passes. The full pass fills the exchange, book type,
' validity and client type lists, applies login and DMA broker data, calls SetValuesToControl, and
' then enables or disables controls by order mode, exchange and market. The lighter pass, chosen
' by pbnUpdateOnlyPrcNQty, only resets panel visibility, the back office id, the protection
' percentage and retention status. SetValuesFromControl reads the controls back into the order,
' with one path for adding an order and another for modifying one. Both methods rely on the
' order's Mode, Exchange and Market already being set.
Imports GUI.Utilities
Imports Utilities
Imports LoginBackOfficeIdControl

Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region "BuySellFutures Populate Controls"
    ''' <summary>
    ''' pblnAddOrderEntery lets a configured default exchange replace the order's own exchange when
    ''' filling the book type and validity lists. Any exception is caught and only logged, so a
    ''' failure part way through leaves the form partly filled and the caller is not told.
    ''' </summary>
    Private Sub PopulateControls(ByVal pblnAddOrderEntery As Boolean, Optional ByVal pbnUpdateOnlyPrcNQty As Boolean = False)
        Try
            If Not pbnUpdateOnlyPrcNQty Then
                ' The exchange list is filled first. The book type and validity lists below are
                ' filled per exchange name.
                PopulateExchange()

                'Setting Default Exchange on 20th Oct, 2010
                If pblnAddOrderEntery = True Then
                    ' The default exchange is used only when the flag is on and the name is
                    ' non-empty. Otherwise the order's exchange is used, trimmed and upper-cased.
                    ' The market always comes from the order.
                    If BuySellControl.ALWAYS_USE_DEFAULT_EXCHANGE AndAlso BuySellControl.DEFAULT_EXCHANGE.Length > 0 Then
                        FillBookType(BuySellControl.DEFAULT_EXCHANGE)
                        FillGoodTillCancel(BuySellControl.DEFAULT_EXCHANGE, mobjOrderEntry.Market.Trim)
                    Else
                        FillBookType(mobjOrderEntry.Exchange.Trim.ToUpper())
                        FillGoodTillCancel(mobjOrderEntry.Exchange.Trim.ToUpper(), mobjOrderEntry.Market.Trim)
                    End If
                Else
                    FillBookType(mobjOrderEntry.Exchange.Trim.ToUpper())
                    FillGoodTillCancel(mobjOrderEntry.Exchange.Trim.ToUpper(), mobjOrderEntry.Market.Trim)
                End If

                FillClientTypes()

                If mobjBusinessLogic IsNot Nothing Then
                    If mobjBusinessLogic.LoginDetails IsNot Nothing Then
                        ' The back office id control gets the login details before the DMA broker
                        ' list is read from them.
                        ctlBackOfficeId.LoginDetails = mobjBusinessLogic.LoginDetails

                        If BackOffice.IS_DMA Then
                            If mobjBusinessLogic.LoginDetails.DMA_Brokers IsNot Nothing AndAlso mobjBusinessLogic.LoginDetails.DMA_Brokers.Length > 0 Then
                                ' Brokers are added only while the combo is empty, so repeated
                                ' calls do not duplicate entries. Later calls just clear the
                                ' current selection.
                                If cboDMABrokers.Items.Count = 0 Then
                                    cboDMABrokers.Items.AddRange(mobjBusinessLogic.LoginDetails.DMA_Brokers)
                                Else
                                    cboDMABrokers.SelectedIndex = -1
                                End If
                            End If
                        End If
                    End If
                End If

                ' When institutional orders are off the client type panel is hidden. Nothing in
                ' this method shows it again.
                If Not gblnInstitutionalOrders Then
                    pnlClientType.Visible = False
                End If

                SetValuesToControl(pblnAddOrderEntery)

                ' For new orders the first book type is preselected. The protection price handler
                ' then runs before the default protection percentage is considered.
                If mobjOrderEntry.Mode = Mode.AddOrder OrElse mobjOrderEntry.Mode = Mode.AddConstantOrder Then
                    If cboBookType.Items.Count > 0 Then
                        cboBookType.SelectedIndex = 0

                        ' The handler is invoked directly with no sender or event args, ahead of
                        ' the test below that reads lblTriggerPrice and txtPrice.
                        HandlePriceChangeForProtectionPrice(Nothing, Nothing)

                        ' A price that is not numeric makes CDbl throw. The catch at the end
                        ' logs it, and every later step in this method is skipped.
                        If lblTriggerPrice.Text = "Prot %" AndAlso ((txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/") OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0)) Then
                            ' Defaults are applied in order: the global percentage first, then the
                            ' contract's defaultProtPer if it is numeric and non-zero. Example:
                            ' global "2" with contract "1.5" gives "1.5". Global "2" with contract
                            ' "0" keeps "2".
                            If gblnUseDefaultProtectionPercentage Then
                                txtTriggerPrice.Text = glngDefaultProtectionPercentage
                                ' A value that comes out as "0.0000" is blanked, so the box shows
                                ' empty rather than zero.
                                If txtTriggerPrice.Text = "0.0000" Then
                                    txtTriggerPrice.Text = ""
                                End If
                            End If
                            If (mobjOrderEntry IsNot Nothing AndAlso mobjOrderEntry.ContractInfo IsNot Nothing) Then
                                If Not String.IsNullOrWhiteSpace(mobjOrderEntry.ContractInfo.defaultProtPer) AndAlso IsNumeric(mobjOrderEntry.ContractInfo.defaultProtPer) AndAlso CDec(mobjOrderEntry.ContractInfo.defaultProtPer) <> 0 Then
                                    txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                                    If txtTriggerPrice.Text = "0.0000" Then
                                        txtTriggerPrice.Text = ""
                                    End If
                                End If
                            End If
                        End If

                    End If

                    ' Only for BSE and DGCX, a non-blank stored retention status is written into
                    ' the validity combo text.
                    If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_BSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_DGCX_VALUE Then
                        If gstrOrdRetentionStatus.Trim.Length > 0 Then
                            cboGoodTillCancel.Text = gstrOrdRetentionStatus
                        End If
                    End If
                End If

                ' In modify mode the book type stays editable for NSE derivatives, or when the
                ' current type is SL or OCO. Otherwise it is locked.
                If mobjOrderEntry.Mode = Mode.ModifyOrder Then
                    If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_NSE_VALUE AndAlso gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = Constants.General.MKT_DERIVATIVE_VALUE Then
                        cboBookType.Enabled = True
                    ElseIf cboBookType.Text.ToUpper = Constants.General.ORDER_TYPE_SL.ToUpper OrElse cboBookType.Text.ToUpper = Constants.General.ORDER_TYPE_OCO.ToUpper Then
                        cboBookType.Enabled = True
                    Else
                        cboBookType.Enabled = False
                    End If
                    ' The currency check runs after the test above and can override it: NSE
                    ' enables, USE, BSE and INDIAINX disable, and any other exchange keeps the
                    ' earlier result.
                    If gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = Constants.General.MKT_CURRENCY_VALUE Then
                        If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_NSE_VALUE Then
                            cboBookType.Enabled = True
                        ElseIf gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_USE_VALUE OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_BSE_VALUE Then
                            cboBookType.Enabled = False
                        ElseIf gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_INDIAINX_VALUE Then
                            cboBookType.Enabled = False
                        End If
                    End If
                    ' Only the combo text is upper-cased before it is compared with
                    ' GOOD_FOR_A_DAY. Any other validity leaves the GTD box editable.
                    If cboGoodTillCancel.Text.ToUpper = Constants.General.GOOD_FOR_A_DAY Then
                        txtGTD.Enabled = False
                    Else
                        txtGTD.Enabled = True
                    End If
                End If

                ' Bulk orders keep the exchange fixed.
                If mobjOrderEntry.UsedForBulkOrders Then
                    cboExchange.Enabled = False
                End If
            Else
                ' Lighter pass. Under DMA the pro-client panel is hidden, and the broker panel is
                ' shown for every mode except modify.
                If BackOffice.IS_DMA Then
                    pnlProClient.Visible = False
                    If mobjOrderEntry.Mode = Mode.ModifyOrder Then
                        pnlDMA_Brokers.Visible = False
                    Else
                        pnlDMA_Brokers.Visible = True
                    End If
                Else
                    pnlProClient.Visible = True
                    pnlDMA_Brokers.Visible = False

                End If

                If gblnIVRS_Configured Then
                    ' With IVRS configured, the back office id is forced to the IVRS login id and
                    ' the control is locked.
                    ctlBackOfficeId.SetTxtBackOfficeId = IVRS_UserLoginId
                    ctlBackOfficeId.Enabled = False
                End If

                If mobjOrderEntry.Mode = Mode.AddOrder OrElse mobjOrderEntry.Mode = Mode.AddConstantOrder Then
                    If lblTriggerPrice.Text = "Prot %" Then
                        ' OrElse short-circuits, so a blank price or "/" never reaches CDbl.
                        If txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse CDbl(txtPrice.Text) = 0 Then
                            If gblnUseDefaultProtectionPercentage Then
                                txtTriggerPrice.Text = glngDefaultProtectionPercentage
                                If txtTriggerPrice.Text = "0.0000" Then
                                    txtTriggerPrice.Text = ""
                                End If
                            End If
                            If (mobjOrderEntry IsNot Nothing AndAlso mobjOrderEntry.ContractInfo IsNot Nothing) Then
                                If Not String.IsNullOrWhiteSpace(mobjOrderEntry.ContractInfo.defaultProtPer) AndAlso IsNumeric(mobjOrderEntry.ContractInfo.defaultProtPer) AndAlso CDec(mobjOrderEntry.ContractInfo.defaultProtPer) <> 0 Then
                                    txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                                    If txtTriggerPrice.Text = "0.0000" Then
                                        txtTriggerPrice.Text = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_BSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_DGCX_VALUE Then

                        If gstrOrdRetentionStatus.Trim.Length > 0 Then
                            cboGoodTillCancel.Text = gstrOrdRetentionStatus
                        End If
                    End If
                End If
            End If

            ' This runs in both passes, so the contract selector is re-enabled on every call
            ' unless the order is a bulk order.
            If mobjOrderEntry.UsedForBulkOrders Then
                ctlContractSelector.Enabled = False
            Else
                ctlContractSelector.Enabled = True
            End If

            ' The broker code panel follows the NLT flag each time this runs.
            If Not gblnAllowNLTOrders Then
                pnlBrokerCode.Visible = False
            Else
                pnlBrokerCode.Visible = True
            End If

            ' When the global default is off, a non-empty contract defaultProtPer is copied with
            ' no numeric, zero or blank-price check. It replaces whatever the trigger box held, in
            ' both passes.
            If Not gblnUseDefaultProtectionPercentage Then
                If mobjOrderEntry.ContractInfo IsNot Nothing Then
                    If lblTriggerPrice.Text = "Prot %" AndAlso mobjOrderEntry.ContractInfo.defaultProtPer IsNot Nothing Then
                        If mobjOrderEntry.ContractInfo.defaultProtPer.Length > 0 Then
                            txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Infrastructure.Logger.WriteLog("buySellFuturesControl-->populatecontrols" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form into mobjOrderEntry. Add modes copy the contract identity and every order
    ''' field. Modify mode copies only the editable fields and flags whether the exchange changed.
    ''' Any other mode leaves the order untouched.
    ''' </summary>
    Private Sub SetValuesFromControl()
        If mobjOrderEntry.Mode = Mode.AddOrder OrElse mobjOrderEntry.Mode = Mode.AddConstantOrder Then
            mobjOrderEntry.Exchange = cboExchange.Text
            mobjOrderEntry.InstrumentName = ctlContractSelector.InstrumentName
            ' A blank or missing symbol clears both Symbol and Name, so no name is left without a
            ' symbol.
            If ctlContractSelector.Symbol IsNot Nothing AndAlso ctlContractSelector.Symbol.Trim <> "" Then
                mobjOrderEntry.Symbol = ctlContractSelector.Symbol
                mobjOrderEntry.Name = ctlContractSelector.Name
            Else
                mobjOrderEntry.Symbol = ""
                mobjOrderEntry.Name = ""
            End If
            mobjOrderEntry.ExpiryDate = ctlContractSelector.ExpiryDate
            mobjOrderEntry.StrikePrice = ctlContractSelector.DisplayStrikePrice
            mobjOrderEntry.OptionType = ctlContractSelector.OptionType
            mobjOrderEntry.Volume = txtVolume.Text.Trim
            mobjOrderEntry.DisclosedVolume = txtDisclosedVolume.Text.Trim

            ' The contract is looked up from the selector only when the order has none. An
            ' existing ContractInfo is kept.
            If mobjOrderEntry.ContractInfo Is Nothing Then
                Dim objContract As ContractBase = GetContractBasedOnExchange(ctlContractSelector, gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange))
                mobjOrderEntry.ContractInfo = objContract
            End If

            mobjOrderEntry.Price = txtPrice.Text.Trim
            mobjOrderEntry.TriggerPrice = txtTriggerPrice.Text.Trim

            ' LTP comes from the market-by-price cache, looked up by the order Key with "^"
            ' replaced by "-". For example, key "A^B" is looked up as "A-B". If the key is absent,
            ' LTP keeps its previous value.
            If Not LDB.CurrentMarketByPrice.mobjLTPDataHash Is Nothing Then
                If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjOrderEntry.Key.Replace("^", "-")) Then
                    mobjOrderEntry.LTP = LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjOrderEntry.Key.Replace("^", "-")).LTP
                End If
            End If

            ' When the sub-user detail equals the typed text, the sub-user's back office id is
            ' sent. Otherwise the typed text itself is used as the id.
            If ctlBackOfficeId.SubUserDetail = ctlBackOfficeId.MyTextData Then
                mobjOrderEntry.BackOfficeId = ctlBackOfficeId.SubUserBackOfficeId
            Else
                mobjOrderEntry.BackOfficeId = ctlBackOfficeId.MyTextData
            End If

            mobjOrderEntry.UserId = ctlBackOfficeId.SubSelectedUserID
            mobjOrderEntry.AdminUsId = gobjUtilityLoginDetails.UserId
            ' Validity depends on the market. Derivatives and currency take GTD straight from the
            ' text box and clear the retention status. Commodities convert a picked date into
            ' seconds.
            If mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_DERIVATIVE.ToUpper OrElse mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_CURRENCY.ToUpper Then
                mobjOrderEntry.GoodTillCancel = cboGoodTillCancel.Text
                mobjOrderEntry.OrderRetentionStatus = ""
                mobjOrderEntry.GoodTillDate = txtGTD.Text.Trim
            ElseIf mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_COMMODITIES.ToUpper Then
                mobjOrderEntry.GoodTillCancel = cboGoodTillCancel.Text
                If cboGoodTillCancel.Text.Trim.ToUpper = Constants.General.GOOD_TILL_DATE.ToUpper Then
                    Dim strStartDate As String = "1980-01-01"
                    If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_INDIAINX_VALUE.ToUpper OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_DGCX_VALUE Then
                        strStartDate = "1970-01-01"

                    End If
                    ' Counts seconds from the start date to midnight of the picked date, dropping
                    ' the time part. Example: a 1980 base with 1980-01-03 picked gives 2 days ×
                    ' 86400 = 172800. INDIAINX and DGCX count from 1970, so the same date gives a
                    ' larger number.
                    mobjOrderEntry.GoodTillDate = DateDiff(DateInterval.Second, CDate(strStartDate), dtpGoodTillDate.Value.Date)
                Else
                    mobjOrderEntry.GoodTillDate = txtGTD.Text.Trim
                End If
            End If
            mobjOrderEntry.ProClientIndicator = chkProClient.Checked
            'Added for client type on 2nd Sep, 2010
            mobjOrderEntry.ClientType = cboClientType.Text.Trim
            ' This assignment runs for every market after the branch above, so the trimmed combo
            ' text is the value kept.
            mobjOrderEntry.GoodTillCancel = cboGoodTillCancel.Text.Trim
            ' BSE PF kill bypasses GetOrderTypeId. It sets ImmediateOrCancel and uses order type
            ' 0.
            If mobjOrderEntry.Exchange = Constants.General.EX_BSE AndAlso cboBookType.Text = Constants.General.ORDER_TYPE_PF_KILL Then
                mobjOrderEntry.ImmediateOrCancel = True
                mobjOrderEntry.OrderType = 0
            Else
                mobjOrderEntry.OrderType = GetOrderTypeId(cboBookType.Text.Trim)
            End If
            mobjOrderEntry.UserRemarks = txtUserRemarks.Text
            mobjOrderEntry.Delivery = chkdelivery.Checked
            'Added for Participant Code on 17th Jan, 2011
            mobjOrderEntry.ParticipantCode = txtParticipantCode.Text
            'Added for Block deal on 15th Sep,2011
            If chkBlockDeal.Checked = True AndAlso chkBlockDeal.Visible = True Then
                ' Reached only when the block deal box is both checked and visible. A checked but
                ' hidden box falls through to False.
                mobjOrderEntry.BlockDeal = True
            Else
                mobjOrderEntry.BlockDeal = False
            End If

            ' The broker code is copied whether or not its panel is visible.
            mobjOrderEntry.NLTBrokerID = txtBrokerCode.Text.Trim

        ElseIf mobjOrderEntry.Mode = Mode.ModifyOrder Then
            ' Only the flag is set here. In modify mode the order's Exchange itself is never
            ' changed from the combo.
            If Not mobjOrderEntry.Exchange = cboExchange.Text Then
                mobjOrderEntry.IsExchangeChange = True
            Else
                mobjOrderEntry.IsExchangeChange = False
            End If
            mobjOrderEntry.Volume = txtVolume.Text.Trim
            mobjOrderEntry.DisclosedVolume = txtDisclosedVolume.Text.Trim
            mobjOrderEntry.Price = txtPrice.Text.Trim
            mobjOrderEntry.TriggerPrice = txtTriggerPrice.Text.Trim
            mobjOrderEntry.Delivery = chkdelivery.Checked
            If Not LDB.CurrentMarketByPrice.mobjLTPDataHash Is Nothing Then
                If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjOrderEntry.Key.Replace("^", "-")) Then
                    mobjOrderEntry.LTP = LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjOrderEntry.Key.Replace("^", "-")).LTP
                End If
            End If
            ' Modify mode also puts the ITP market in this group. The blank GoodTillCancel set
            ' here is replaced by the combo text below.
            If mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_DERIVATIVE.ToUpper OrElse mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_CURRENCY.ToUpper OrElse mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_ITP.ToUpper Then
                mobjOrderEntry.GoodTillCancel = ""
                mobjOrderEntry.OrderRetentionStatus = ""
                mobjOrderEntry.GoodTillDate = txtGTD.Text.Trim
            ElseIf mobjOrderEntry.Market.Trim.ToUpper = Constants.General.MKT_COMMODITIES.ToUpper Then
                mobjOrderEntry.GoodTillCancel = cboGoodTillCancel.Text
                If cboGoodTillCancel.Text.Trim.ToUpper = Constants.General.GOOD_TILL_DATE.ToUpper Then
                    Dim strStartDate As String = "1980-01-01"
                    If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_INDIAINX_VALUE OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = Constants.General.EX_DGCX_VALUE Then
                        strStartDate = "1970-01-01"
                    End If
                    mobjOrderEntry.GoodTillDate = DateDiff(DateInterval.Second, CDate(strStartDate), dtpGoodTillDate.Value.Date)
                Else
                    mobjOrderEntry.GoodTillDate = txtGTD.Text.Trim
                End If
            End If
            ' As in the add path, the contract is looked up only when the order has none.
            If mobjOrderEntry.ContractInfo Is Nothing Then
                Dim objContract As ContractBase = GetContractBasedOnExchange(ctlContractSelector, gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange))
                mobjOrderEntry.ContractInfo = objContract
            End If
            mobjOrderEntry.ProClientIndicator = chkProClient.Checked
            'Added for client type on 2nd Sep, 2010
            mobjOrderEntry.ClientType = cboClientType.Text.Trim

            mobjOrderEntry.GoodTillCancel = cboGoodTillCancel.Text.Trim
            ' In modify mode, BSE PF kill sets ImmediateOrCancel but leaves OrderType at whatever
            ' value the order already held.
            If mobjOrderEntry.Exchange = Constants.General.EX_BSE AndAlso cboBookType.Text = Constants.General.ORDER_TYPE_PF_KILL Then
                mobjOrderEntry.ImmediateOrCancel = True
            Else
                mobjOrderEntry.OrderType = GetOrderTypeId(cboBookType.Text.Trim)
            End If
            mobjOrderEntry.UserRemarks = txtUserRemarks.Text
            'Added for Participant Code on 17th Jan, 2011
            mobjOrderEntry.ParticipantCode = txtParticipantCode.Text
            'Added for Block deal on 15th Sep,2011
            If chkBlockDeal.Checked = True AndAlso chkBlockDeal.Visible = True Then
                mobjOrderEntry.BlockDeal = True
            Else
                mobjOrderEntry.BlockDeal = False
            End If
        End If

    End Sub
#End Region

End Class
