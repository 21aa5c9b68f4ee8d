' Checks a cash-segment order held in mobjCashOrderInfo, sends a valid order to the server, and
' fills the entry controls with edit values or defaults. ValidateOrderCash runs its checks in a
' fixed order and stops at the first failure: it puts the message in pstrError, moves focus to the
' control at fault and returns False. SaveOrderCash calls ValidateOrderCash and sends nothing
' unless it succeeds. It tries the TCP socket route first and uses a URL request when that route
' is skipped or reports failure. SetValuesToControlContract fills the controls from
' mobjDerOrderInfo in Edit mode, and from shared settings and the previous order's values
' otherwise.
Imports FASTRADE_Constants = Constants
Imports Utilities
Imports Infrastructure

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

#Region "Input Validation"

    ''' <summary>
    ''' Returns True only when every check passes, and leaves pstrError untouched in that case.
    ''' pblnAllowQtyAboveMaxQty skips the maximum quantity, minimum quantity and maximum disclosed
    ''' quantity limits. pblnAllowValueAboveMaxValue lets an order above the maximum value through.
    ''' pblncheckProtPercn turns the protection-percentage check on or off.
    ''' </summary>
    Public Function ValidateOrderCash(ByRef pstrError As String, Optional ByRef pintPropertyId As Int32 = 0, Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False, Optional ByVal pblnAllowValueAboveMaxValue As Boolean = False, Optional pblncheckProtPercn As Boolean = True) As Boolean

        Dim lstrValidationText As String
        Dim llngTradeValue As Int64
        ' Declared as a Double. It is always reassigned further down before it is read.
        Dim lintDQPercent As Double = 10
        Dim dQty As Decimal
        Dim dBLQty As Decimal


        'Derivatives and Currency can be traded in Board Lots (User discreation)
        If mintMarketId = FASTRADE_Constants.General.MKT_DERIVATIVE_VALUE OrElse mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE OrElse mintMarketId = FASTRADE_Constants.General.MKT_COMMODITIES_VALUE OrElse mintMarketId = FASTRADE_Constants.General.MKT_SLB_VALUE Then
            ' Of the four markets above, currency is excluded, so only derivative, commodities and
            ' SLB orders on USE or BSE are refused when the token is 10000000 or higher.
            If mintMarketId <> FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
                If mintExchangeId = FASTRADE_Constants.General.EX_USE_VALUE OrElse mintExchangeId = FASTRADE_Constants.General.EX_BSE_VALUE Then
                    If mobjCashOrderInfo.Token >= 10000000 Then
                        lstrValidationText = "Order Entry Not Allowed For The Scrip"
                        pstrError = lstrValidationText
                        Return False
                    End If
                End If
            End If
        End If


        ' Success is signalled by the returned text "Success", compared after trimming and
        ' ignoring case. Any other returned text is shown as the error, after the "Quantity : "
        ' prefix.
        lstrValidationText = UtilityValidateChar.ValidateVolume(mobjCashOrderInfo.Volume, 9999999999, 1, 0, False)

        If lstrValidationText.Trim.ToUpper <> "Success".ToUpper Then
            pstrError = "Quantity : " & lstrValidationText
            txtVolume.Focus()
            Return False
        End If
        ' The limit is a string setting, so a blank or non-numeric value turns the check off.
        ' Example: with a maximum of 5000, a volume of "6000" is rejected.
        If IsNumeric(gstrMaxOrderQuantity) AndAlso pblnAllowQtyAboveMaxQty = False Then

            If CLng(gstrMaxOrderQuantity) < Int64.Parse(mobjCashOrderInfo.Volume) Then
                lstrValidationText = "The quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                pstrError = lstrValidationText
                txtVolume.Focus()
                Return False
            End If
        End If
        ' The same flag that allows quantities above the maximum also switches off this minimum
        ' check.
        If IsNumeric(gstrMinOrderQuantity) AndAlso pblnAllowQtyAboveMaxQty = False Then

            If CLng(gstrMinOrderQuantity) > Int64.Parse(mobjCashOrderInfo.Volume) Then
                lstrValidationText = "The quantity entered is less than the Minimum Quantity " & gstrMinOrderQuantity & " set."
                txtVolume.Focus()
                pstrError = lstrValidationText
                Return False
            End If
        End If

        If IsNumeric(gstrMaxOrderQuantity) AndAlso pblnAllowQtyAboveMaxQty = False Then
            ' A blank disclosed volume is rewritten as 0 so that the Int64.Parse just below cannot
            ' fail on empty text. This only happens when the maximum-quantity check is active,
            ' which is why later checks test the length first.
            If mobjCashOrderInfo.DisclosedVolume.Trim.Length = 0 Then
                mobjCashOrderInfo.DisclosedVolume = 0
            End If
            If CLng(gstrMaxOrderQuantity) < Int64.Parse(mobjCashOrderInfo.DisclosedVolume) Then
                lstrValidationText = "The Disclosed quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                pstrError = lstrValidationText
                txtDisclosedVolume.Focus()
                Return False
            End If
        End If

        ' Example: a disclosed quantity of 600 against a quantity of 500 is rejected. Equal values
        ' pass.
        If mobjCashOrderInfo.DisclosedVolume.Trim.Length > 0 AndAlso mobjCashOrderInfo.Volume.Trim.Length > 0 Then
            If Int64.Parse(mobjCashOrderInfo.DisclosedVolume) > Int64.Parse(mobjCashOrderInfo.Volume) Then
                pstrError = "The Disclosed quantity cannot be greater than the actual quantity."
                txtDisclosedVolume.Focus()
                Return False
            End If
        End If

        If mintExchangeId <> FASTRADE_Constants.General.EX_INDIAINX_VALUE AndAlso mintExchangeId <> FASTRADE_Constants.General.EX_DGCX_VALUE AndAlso mintExchangeId <> FASTRADE_Constants.General.EX_USE_VALUE AndAlso mintMarketId <> FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
            ' The lot test only runs for a positive disclosed quantity. Example: with a board lot
            ' of 50, a disclosed quantity of 120 leaves 120 Mod 50 = 20 and is rejected, while 150
            ' passes.
            If mobjCashOrderInfo.DisclosedVolume.Trim.Length > 0 AndAlso Int64.Parse(mobjCashOrderInfo.DisclosedVolume) > 0 Then
                ' A board lot of 0 turns the check off. The same exchange and market set gates the
                ' quantity lot check further down.
                If mobjCashOrderInfo.SecurityInfo.BoardLotQuantity <> 0 AndAlso Int64.Parse(mobjCashOrderInfo.DisclosedVolume) Mod Int64.Parse(mobjCashOrderInfo.SecurityInfo.BoardLotQuantity) <> 0 Then
                    lstrValidationText = "Please enter a valid Disclosed Qty which is multiple of " & CType(mobjCashOrderInfo.SecurityInfo.BoardLotQuantity, String)
                    pstrError = lstrValidationText
                    txtDisclosedVolume.Focus()
                    Return False
                End If
            End If
        End If

        ' Sets the minimum disclosed share of the quantity. It is 25 percent for commodities on
        ' INDIAINX or DGCX, 20 percent for currency on INDIAINX, and 10 percent for everything
        ' else.
        If mintMarketId = FASTRADE_Constants.General.MKT_COMMODITIES_VALUE AndAlso (mintExchangeId = FASTRADE_Constants.General.EX_INDIAINX_VALUE OrElse mintExchangeId = FASTRADE_Constants.General.EX_DGCX_VALUE) Then
            lintDQPercent = 25
        ElseIf mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE AndAlso mintExchangeId = FASTRADE_Constants.General.EX_INDIAINX_VALUE Then
            lintDQPercent = 20
        Else
            lintDQPercent = 10
        End If

        If mintExchangeId <> FASTRADE_Constants.General.EX_BSE_VALUE Then
            If mobjCashOrderInfo.DisclosedVolume.Trim.Length > 0 AndAlso Int64.Parse(mobjCashOrderInfo.DisclosedVolume) > 0 Then
                ' Example with the default 10 percent: for a quantity of 1000 the floor is 100, so
                ' a disclosed quantity of 99 is rejected and 100 passes. BSE orders skip this
                ' check.
                If Double.Parse(mobjCashOrderInfo.DisclosedVolume) < Double.Parse(mobjCashOrderInfo.Volume) * (lintDQPercent / 100) Then
                    lstrValidationText = "Please enter a valid Disclosed Qty which more than " & CType(lintDQPercent, String) & "% of Qty " & (mobjCashOrderInfo.Volume) & ". "
                    pstrError = lstrValidationText
                    txtDisclosedVolume.Focus()
                    Return False
                End If
            End If
        End If

        ' Currency prices are validated with 4 as the decimal argument. All other markets use 2,
        ' matching the shifts used for the value and tick checks below.
        If mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
            lstrValidationText = UtilityValidateChar.ValidatePrice(mobjCashOrderInfo.Price, 9999999999.0R, -9999999999.0R, 4, True)
        Else
            lstrValidationText = UtilityValidateChar.ValidatePrice(mobjCashOrderInfo.Price, 9999999999.0R, -9999999999.0R, 2, True)
        End If

        If lstrValidationText.Trim.ToUpper <> "Success".ToUpper Then
            txtPrice.Focus()
            pstrError = lstrValidationText
            Return False
        End If
        ' Runs only for a positive numeric price outside BSE. When the security has its own
        ' default order settings, its protection percent is used, and a non-numeric value skips
        ' the check. Otherwise the global default is used, but only when that setting is switched
        ' on. validateForProtPercentage receives pstrError, and this method returns False without
        ' writing a message of its own.
        If pblncheckProtPercn Then
            If mintExchangeId <> FASTRADE_Constants.General.EX_BSE_VALUE Then
                If IsNumeric(mobjCashOrderInfo.Price) AndAlso CType(mobjCashOrderInfo.Price, Double) > 0 Then
                    If mobjCashOrderInfo.SecurityInfo.IsDefaultOrdSettings Then
                        If IsNumeric(mobjCashOrderInfo.SecurityInfo.defaultProtPer) Then
                            If validateForProtPercentage(mobjCashOrderInfo.SecurityInfo.defaultProtPer, pstrError) = False Then
                                Return False
                            End If
                        End If
                    Else
                        If gblnUseDefaultProtectionPercentage Then
                            If validateForProtPercentage(glngDefaultProtectionPercentage, pstrError) = False Then
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The trade value is built as an integer from the price text shifted by 2 places, or 4
        ' places for currency, times the volume. Example: price 123.45 and quantity 100 give 12345
        ' * 100 = 1234500, which is compared with the maximum-value setting. Currency orders on
        ' USE are also multiplied by the board lot and divided by 100.
        If IsNumeric(gstrMaxOrderValue) Then
            If mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
                If mintExchangeId = FASTRADE_Constants.General.EX_USE_VALUE Then
                    llngTradeValue = Int64.Parse(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.Price, 4)) * Int64.Parse(mobjCashOrderInfo.Volume) * mobjCashOrderInfo.SecurityInfo.BoardLotQuantity / 100
                Else
                    llngTradeValue = Int64.Parse(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.Price, 4)) * Int64.Parse(mobjCashOrderInfo.Volume)
                End If
            Else
                llngTradeValue = Int64.Parse(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.Price, 2)) * Int64.Parse(mobjCashOrderInfo.Volume)
            End If

            ' Going over the maximum fails only when pblnAllowValueAboveMaxValue is False. The
            ' message shows the setting divided by 100 with two decimals.
            If CLng(gstrMaxOrderValue) < llngTradeValue Then
                If pblnAllowValueAboveMaxValue = False Then
                    lstrValidationText = "The value entered is more than the Maximum Value " & Format(CLng(gstrMaxOrderValue) / 100, "###0.00") & " set."
                    pstrError = lstrValidationText
                    txtPrice.Focus()
                    Return False
                End If
            End If
        End If

        'If we are shifting two decimal digits for price, Price field should be a multiple of the ticksize(which comes from the exchanges as paise)
        If mintExchangeId = FASTRADE_Constants.General.EX_NSE_VALUE OrElse mintExchangeId = FASTRADE_Constants.General.EX_NCDEX_VALUE OrElse _
                mintExchangeId = FASTRADE_Constants.General.EX_NMCE_VALUE OrElse mintExchangeId = FASTRADE_Constants.General.EX_BSE_VALUE OrElse _
                mintExchangeId = FASTRADE_Constants.General.EX_USE_VALUE Then
            ' Only a positive price is tested, so a price of 0 skips the tick check. Example: with
            ' a tick of 5 paise, 100.03 becomes 10003, and 10003 Mod 5 = 3, so it is rejected.
            ' 100.05 becomes 10005 and passes. Currency prices are shifted 7 places instead, and
            ' the tick is divided by 10^7 to show it in rupees.
            If mobjCashOrderInfo.Price.Length > 0 AndAlso CType(mobjCashOrderInfo.Price.Trim, Double) > 0 Then
                If mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.Price, 7)) Mod mobjCashOrderInfo.SecurityInfo.TickSize <> 0 Then
                        lstrValidationText = "Please enter a valid Price which is a multiple of " & CType((mobjCashOrderInfo.SecurityInfo.TickSize) / 10 ^ 7, String) & " Rupees "
                        pstrError = lstrValidationText
                        txtPrice.Focus()
                        Return False
                    End If
                Else
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.Price, 2)) Mod mobjCashOrderInfo.SecurityInfo.TickSize <> 0 Then
                        lstrValidationText = "Please enter a valid Price which is a multiple of " & CType(mobjCashOrderInfo.SecurityInfo.TickSize, String) & " paise"
                        pstrError = lstrValidationText
                        txtPrice.Focus()
                        Return False
                    End If
                End If
            End If
        End If


        ' NMCE trigger prices are validated against 99.9 and 0 with 4 as the decimal argument.
        ' Currency uses the wide range with 4, and every other case uses the wide range with 2.
        If mintExchangeId = FASTRADE_Constants.General.EX_NMCE_VALUE Then
            lstrValidationText = UtilityValidateChar.ValidatePrice(mobjCashOrderInfo.TriggerPrice, 99.9, 0, 4, True)
        ElseIf mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
            lstrValidationText = UtilityValidateChar.ValidatePrice(mobjCashOrderInfo.TriggerPrice, 9999999999.0R, -9999999999.0R, 4, True)
        Else
            lstrValidationText = UtilityValidateChar.ValidatePrice(mobjCashOrderInfo.TriggerPrice, 9999999999.0R, -9999999999.0R, 2, True)
        End If

        If lstrValidationText.Trim.ToUpper <> "Success".ToUpper Then
            pstrError = lstrValidationText
            txtTriggerPrice.Focus()
            Return False
        End If

        ' A stop-loss order of either type must carry a trigger price that is present and not
        ' zero.
        If mobjCashOrderInfo.OrderType = FASTRADE_Constants.General.ORDER_TYPE_STOPLOSS_NONCONV_VALUE OrElse mobjCashOrderInfo.OrderType = FASTRADE_Constants.General.ORDER_TYPE_SL_VALUE Then
            If mobjCashOrderInfo.TriggerPrice.Length = 0 OrElse CType(mobjCashOrderInfo.TriggerPrice.Trim, Double) = 0 Then
                lstrValidationText = "Please enter TriggerPrice for StopLoss order."
                pstrError = lstrValidationText
                txtTriggerPrice.Focus()
                Return False
            End If
        End If
        ' NMCE, BSE and USE skip this check. Both prices are turned into hundredths and rounded by
        ' CLng before they are compared. A price of 0 skips the comparison. A positive trigger
        ' with a blank price is rejected.
        If mintExchangeId <> FASTRADE_Constants.General.EX_NMCE_VALUE AndAlso mintExchangeId <> FASTRADE_Constants.General.EX_BSE_VALUE AndAlso mintExchangeId <> FASTRADE_Constants.General.EX_USE_VALUE Then
            If mobjCashOrderInfo.TriggerPrice.Length > 0 Then
                Dim llngTriggerPrice As Int64
                llngTriggerPrice = CLng(CDbl(mobjCashOrderInfo.TriggerPrice) * 100)
                If llngTriggerPrice > 0 Then
                    If mobjCashOrderInfo.Price.Length > 0 Then
                        Dim llngPrice As Int64
                        llngPrice = CLng(CDbl(mobjCashOrderInfo.Price) * 100)
                        If llngPrice <> 0 Then
                            ' The comparison ignores case. Any indicator other than BUY takes the
                            ' sell rule. Example: a buy at price 100.00 with trigger 100.50 gives
                            ' 10050 > 10000 and is rejected. A sell with the same numbers passes.
                            If mobjCashOrderInfo.BuySellIndicator.ToUpper = FASTRADE_Constants.General.BUY.ToUpper Then
                                If (llngTriggerPrice > llngPrice) Then
                                    lstrValidationText = "The Trigger Price should be less than the Price."
                                    pstrError = lstrValidationText
                                    txtTriggerPrice.Focus()
                                    Return False
                                End If
                            ElseIf (llngTriggerPrice < llngPrice) Then
                                lstrValidationText = "The Trigger Price should be greater than the Price."
                                pstrError = lstrValidationText
                                txtTriggerPrice.Focus()
                                Return False
                            End If
                        End If
                    Else
                        lstrValidationText = "Please enter a valid Price and Trigger Price"
                        pstrError = lstrValidationText
                        txtTriggerPrice.Focus()
                        Return False
                    End If
                End If
            End If
        End If


        'If we are shifting two decimal digits for trigger price, Trigger Price field should be a multiple of the ticksize(which comes from the exchanges as paise)
        If mintExchangeId = FASTRADE_Constants.General.EX_NSE_VALUE OrElse mintExchangeId = FASTRADE_Constants.General.EX_NCDEX_VALUE OrElse _
                mintExchangeId = FASTRADE_Constants.General.EX_NMCE_VALUE OrElse mintExchangeId = FASTRADE_Constants.General.EX_BSE_VALUE OrElse _
                mintExchangeId = FASTRADE_Constants.General.EX_USE_VALUE Then
            ' Works like the price tick check above, but without the positive-value guard. A
            ' trigger of 0 shifts to 0, and 0 Mod tick is 0, so it passes.
            If mobjCashOrderInfo.TriggerPrice.Length > 0 Then
                If mintMarketId = FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.TriggerPrice, 7)) Mod mobjCashOrderInfo.SecurityInfo.TickSize <> 0 Then
                        lstrValidationText = "Please enter a valid Trigger Price which is a multiple of " & CType((mobjCashOrderInfo.SecurityInfo.TickSize) / 10 ^ 7, String) & " Rupees "
                        pstrError = lstrValidationText
                        txtTriggerPrice.Focus()
                        Return False
                    End If
                Else
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjCashOrderInfo.TriggerPrice, 2)) Mod mobjCashOrderInfo.SecurityInfo.TickSize <> 0 Then
                        lstrValidationText = "Please enter a valid Trigger Price which is a multiple of " & CType(mobjCashOrderInfo.SecurityInfo.TickSize, String) & " paise"
                        pstrError = lstrValidationText
                        txtTriggerPrice.Focus()
                        Return False
                    End If
                End If

            End If
        End If

        If mintExchangeId <> FASTRADE_Constants.General.EX_INDIAINX_VALUE AndAlso mintExchangeId <> FASTRADE_Constants.General.EX_DGCX_VALUE AndAlso mintExchangeId <> FASTRADE_Constants.General.EX_USE_VALUE AndAlso mintMarketId <> FASTRADE_Constants.General.MKT_CURRENCY_VALUE Then
            ' Decimal.Remainder avoids floating-point error in the lot-multiple test. A board lot
            ' of 0 turns the check off.
            dQty = CDec(mobjCashOrderInfo.Volume)
            dBLQty = New Decimal(mobjCashOrderInfo.SecurityInfo.BoardLotQuantity)
            ' Example: with a board lot of 75, a quantity of 150 leaves remainder 0 and passes,
            ' while 160 leaves 10 and is rejected.
            If dBLQty <> 0 AndAlso Decimal.Remainder(dQty, dBLQty) <> 0 Then
                lstrValidationText = "Please enter a valid Qty which is multiple of " & CType(dBLQty, String)
                txtVolume.Focus()
                pstrError = lstrValidationText
                Return False
            End If
        End If



        ' The back-office id is required for every order, whatever the market or exchange.
        If mobjCashOrderInfo.BackOfficeId.Trim.Length = 0 Then
            lstrValidationText = "Please enter a BackOfficeId"
            pstrError = lstrValidationText
            ctlBackOfficeId.Focus()
            Return False
        End If
        ' When the setting is on, an order whose back-office id matches the logged-in user's id is
        ' refused, after trimming and ignoring case. Pro-client orders are exempt.
        If gblnDisallowOrderEntryForSelfFOR_C_OR_T AndAlso gobjUtilityLoginDetails.UserLoginId.Trim.ToUpper = mobjCashOrderInfo.BackOfficeId.Trim.ToUpper AndAlso Not mobjCashOrderInfo.ProClientIndicator Then
            lstrValidationText = "Order entry for self not allowed."
            pstrError = lstrValidationText
            ctlBackOfficeId.Focus()
            Return False
        End If

        Return True
    End Function

#End Region

#Region "Save Button"

    ''calling for save order in cash
    Private Sub SaveOrderCash()
        Dim lblnIsvalid As Boolean
        Dim lblnResult As Boolean
        ' Nothing is sent and the form stays open when validation fails.
        lblnIsvalid = ValidateOrderCash()

        If lblnIsvalid Then
            ' The socket route is used only when the socket object exists, TCP ordering is
            ' switched on and the socket is connected. The form closes only if
            ' SetValuesForOrderDtlsCash reports success.
            If Not gobjInteractiveSocket Is Nothing AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then
                lblnResult = SetValuesForOrderDtlsCash()

                If lblnResult Then
                    Me.Close()
                End If
            End If

            ' lblnResult is still False both when the socket route was skipped and when it failed,
            ' so either case falls through to the URL request.
            If lblnResult = False Then
                If gblnSendOrderOverInteractiveIP Then
                    ' This branch posts to the edit URL in Edit mode and to the add URL otherwise.
                    GetDataFromInteractiveServer(If(Mode = BuySellCashControl.MODES.Edit, Constants.OrderConstants.URL_EDIT_ORDER, Constants.OrderConstants.URL_ADD_ORDER), GetNamesCash(), GetValuesCash(), False, mobjMessageArrivedDelegate, False, "")
                    ' The form closes right after the request is handed off, without waiting for
                    ' the reply on mobjMessageArrivedDelegate.
                    Me.Close()
                Else

                    ' Only Add and Edit modes send a request here. In any other mode nothing is
                    ' sent and the form stays open.
                    If Mode = BuySellCashControl.MODES.Add Then
                        GetDataFromServer(Constants.OrderConstants.URL_ADD_ORDER, GetNamesCash(), GetValuesCash(), False, mobjMessageArrivedDelegate, False, "")
                        Me.Close()
                    ElseIf Mode = BuySellCashControl.MODES.Edit Then
                        GetDataFromServer(Constants.OrderConstants.URL_EDIT_ORDER, GetNamesCash(), GetValuesCash(), False, mobjMessageArrivedDelegate, False, "")
                        Me.Close()
                    End If
                End If
            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Any exception is caught and logged. The remaining steps after the failing one are skipped,
    ''' and the controls keep whatever was already set.
    ''' </summary>
    Public Sub SetValuesToControlContract()
        Try
            If Mode = BuySellCashControl.MODES.Edit Then

                ' Edit mode takes the back-office id, client type and pro flag from
                ' mobjDerOrderInfo.
                ctlBackOfficeId.SetTxtBackOfficeId = mobjDerOrderInfo.BackOfficeId
                cboClientType.Text = mobjDerOrderInfo.ClientType

                SetOrderTypeContract()
                chkProClient.Checked = mobjDerOrderInfo.ProClientIndicator
                ' The handler is called directly because setting Checked to its current value
                ' raises no CheckedChanged event. Without the call, controls that depend on the
                ' pro flag could stay out of step with it.
                chkProClient_CheckedChanged(Nothing, Nothing)

            Else
                ' The retain-client choice comes from the shared BuySellControl setting. It both
                ' enables and ticks the checkbox.
                RETAIN_CLIENT = BuySellControl.RETAIN_CLIENT
                chkRetainClient.Enabled = RETAIN_CLIENT
                chkRetainClient.Checked = RETAIN_CLIENT

                If RETAIN_CLIENT Then
                    If Mode = BuySellCashControl.MODES.Add OrElse Mode = BuySellCashControl.MODES.Arbitrage Then
                        ' The previous order's back-office id is restored in Add and Arbitrage
                        ' modes. This is skipped when that id is "BROKER", ignoring case, or when
                        ' the client type is INSTITUTION or OTHERS.
                        If BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim.ToUpper <> "BROKER" AndAlso cboClientType.Text.Trim <> Constants.General.INSTITUTION AndAlso cboClientType.Text.Trim <> Constants.General.OTHERS Then
                            ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
                            chkRetainClient.Checked = True
                        End If

                    End If
                Else
                    ' When the client is not retained, Add mode pre-fills the configured account
                    ' prefix if one is set. Otherwise the id is cleared. Neither happens when
                    ' LoginDetails is Nothing.
                    If Not ctlBackOfficeId.LoginDetails Is Nothing Then
                        If Mode = BuySellCashControl.MODES.Add AndAlso gstrAccountPrefix.Trim.Length > 0 Then
                            ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
                        Else
                            ctlBackOfficeId.SetTxtBackOfficeId = ""
                        End If

                    End If
                End If

                ' The client type is replaced by the previous order's type unless it is currently
                ' CLIENT.
                If cboClientType.Text <> Constants.General.CLIENT Then
                    cboClientType.Text = CLIENT_TYPE_OF_PREVIOUS_ORDER
                End If

                ' The handler is called only when the default ticks the box, so dependent controls
                ' follow the pro state.
                chkProClient.Checked = gblnDefaultSettingOfProClientIfApplicable
                If chkProClient.Checked Then
                    chkProClient_CheckedChanged(Nothing, Nothing)
                End If

                ' The quantity starts at the configured default when that setting is on, and
                ' otherwise at one board lot.
                If gblnUseDefaultQuantity Then
                    txtVolume.Text = glngDefaultQuantity
                Else
                    txtVolume.Text = mlngBoardLotQuantity
                End If
                If gblnUseDefaultPrice Then
                    txtPrice.Text = glngDefaultPrice
                End If
                ' The default disclosed quantity is only filled into an enabled field. In every
                ' other case the field is cleared.
                If gblnUseDefaultDQ AndAlso txtDisclosedVolume.Enabled Then
                    txtDisclosedVolume.Text = glngDefaultDisclosedQuantity
                Else
                    txtDisclosedVolume.Text = ""
                End If

            End If
        Catch ex As Exception
            ' Only the exception message is logged, with a fixed prefix. The exception is
            ' swallowed, so the caller cannot tell that setup failed.
            Logger.WriteLog("Fast OrderEntry Panel Setvalues To Control" & ex.Message)
        End Try
    End Sub

End Class
