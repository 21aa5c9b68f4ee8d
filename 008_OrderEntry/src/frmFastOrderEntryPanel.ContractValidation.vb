' Validates a contract order entered on the fast order entry panel and then submits it.
' ValidateOrderContract runs its checks in a fixed order over the shared mobjDerOrderInfo,
' mintMarketId and mintExchangeId. It stops at the first failure, writes the message into
' pstrError and moves focus to the control that needs correcting. SaveOrderContract sends nothing
' unless that validation passes; it may ask the user to confirm a banned-period scrip, then sends
' over the TCP socket or to an add or edit order URL and closes the form. SetRetainClient records
' the back office id and client type for the next order.
Imports Utilities

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls"
#End Region

#Region "Validations"
    ''' <summary>
    ''' Returns True only when every check passes. pblnAllowQtyAboveMaxQty skips both the maximum
    ''' and the minimum quantity checks, and the maximum disclosed quantity check.
    ''' pblnAllowValueAboveMaxValue only suppresses the rejection once the order value is found
    ''' above the maximum. pblncheckProtPercn gates the protection percentage check. Checks that
    ''' parse Volume as a number rely on the volume check near the top having already passed.
    ''' </summary>
    Public Function ValidateOrderContract(ByRef pstrError As String, Optional ByRef pintPropertyId As Integer = 0, Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False, Optional ByVal pblnAllowValueAboveMaxValue As Boolean = False, Optional ByVal pblncheckProtPercn As Boolean = True) As Boolean


        ' Minimum disclosed quantity as a percentage of the order quantity; the exchange and
        ' market branch further down always overwrites it before use.
        Dim lngStart As Double = 10
        Dim lngMaxValue As Long
        Dim lngPrice As Long
        Dim lngTriggerPrice As Long

        Dim decOrderQtyInLot As Decimal
        Dim decBoardLot As Decimal

        Dim strMessage As String

        Dim blnAllowOrderEntryForDerScrip As Boolean

        ' These markets are the only ones where the token limit below applies; cash-style markets
        ' skip it.
        Select Case mintMarketId
            Case Constants.General.MKT_DERIVATIVE_VALUE, Constants.General.MKT_CURRENCY_VALUE, Constants.General.MKT_COMMODITIES_VALUE, Constants.General.MKT_SLB_VALUE
                blnAllowOrderEntryForDerScrip = True
            Case Else
                blnAllowOrderEntryForDerScrip = False
        End Select

        If blnAllowOrderEntryForDerScrip Then
            If mintMarketId <> Constants.General.MKT_CURRENCY_VALUE AndAlso (mintExchangeId = Constants.General.EX_USE_VALUE OrElse mintExchangeId = Constants.General.EX_BSE_VALUE) Then
                ' Non-currency orders on USE or BSE are refused for any token at or above this
                ' limit.
                If mobjDerOrderInfo.Token >= 10000000 Then
                    strMessage = "Order Entry Not Allowed For The Scrip"
                    pstrError = strMessage
                    Return False
                End If
            End If
        End If

        ' The helper returns the literal "Success" when the value passes, compared here after
        ' trimming and ignoring case. Any other text is taken as the error and prefixed with
        ' "Quantity : ".
        strMessage = UtilityValidateChar.ValidateVolume(mobjDerOrderInfo.Volume, 9999999999, 1, 0, False)
        If strMessage.Trim.ToUpper <> "Success".ToUpper Then
            pstrError = "Quantity : " & strMessage
            txtVolume.Focus()

            Return False
        End If

        ' Each global limit is applied only when its setting is numeric, so an empty or
        ' non-numeric setting switches that limit off.
        If IsNumeric(gstrMaxOrderQuantity) Then
            If Not pblnAllowQtyAboveMaxQty Then
                If CLng(gstrMaxOrderQuantity) < Long.Parse(mobjDerOrderInfo.Volume) Then
                    strMessage = "The quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                    pstrError = strMessage
                    txtVolume.Focus()
                    Return False
                End If
            End If

        End If
        ' The minimum check is also bypassed by pblnAllowQtyAboveMaxQty, so one flag turns off
        ' both bounds.
        If IsNumeric(gstrMinOrderQuantity) Then
            If Not pblnAllowQtyAboveMaxQty Then
                If CLng(gstrMinOrderQuantity) > Long.Parse(mobjDerOrderInfo.Volume) Then
                    strMessage = "The quantity entered is less than the Minimum Quantity " & gstrMinOrderQuantity & " set."
                    txtVolume.Focus()
                    pstrError = strMessage
                    Return False
                End If
            End If

        End If


        If IsNumeric(gstrMaxOrderQuantity) Then
            If Not pblnAllowQtyAboveMaxQty Then
                ' A blank disclosed volume is written back to the order as zero so that Long.Parse
                ' below does not throw. This happens only inside this block, so when no maximum is
                ' configured the blank value stays blank and the later checks guard on its length
                ' instead.
                If mobjDerOrderInfo.DisclosedVolume.Trim.Length = 0 Then mobjDerOrderInfo.DisclosedVolume = 0
                If CLng(gstrMaxOrderQuantity) < Long.Parse(mobjDerOrderInfo.DisclosedVolume) Then
                    strMessage = "The Disclosed quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                    pstrError = strMessage
                    txtDisclosedVolume.Focus()
                    Return False
                End If
            End If

        End If
        ' For example, a disclosed quantity of 500 on an order of 200 is rejected; equal values
        ' pass.
        If mobjDerOrderInfo.DisclosedVolume.Trim.Length > 0 AndAlso mobjDerOrderInfo.Volume.Trim.Length > 0 Then
            If Long.Parse(mobjDerOrderInfo.DisclosedVolume) > Long.Parse(mobjDerOrderInfo.Volume) Then
                pstrError = "The Disclosed quantity cannot be greater than the actual quantity."
                txtDisclosedVolume.Focus()
                Return False
            End If
        End If


        ' On the exchanges not excluded here, and outside the currency market, a non-zero
        ' disclosed quantity must be a whole number of board lots. For example, with a lot of 50,
        ' a disclosed quantity of 120 gives 120 Mod 50 = 20 and is rejected.
        If mintExchangeId <> Constants.General.EX_INDIAINX_VALUE AndAlso mintExchangeId <> Constants.General.EX_DGCX_VALUE AndAlso mintExchangeId <> Constants.General.EX_USE_VALUE AndAlso mintMarketId <> Constants.General.MKT_CURRENCY_VALUE Then
            If mobjDerOrderInfo.DisclosedVolume.Trim.Length > 0 AndAlso Long.Parse(mobjDerOrderInfo.DisclosedVolume) > 0 Then
                If (Long.Parse(mobjDerOrderInfo.DisclosedVolume) Mod Long.Parse(CStr(mobjDerOrderInfo.ContractInfo.BoardLotQuantity))) <> 0 Then
                    strMessage = "Please enter a valid Disclosed Qty which is multiple of " & mobjDerOrderInfo.ContractInfo.BoardLotQuantity
                    pstrError = strMessage
                    txtDisclosedVolume.Focus()
                    Return False
                End If
            End If
        End If

        ' The threshold is 25% for commodities on INDIAINX or DGCX, 20% for currency on INDIAINX,
        ' and 10% everywhere else.
        If mintMarketId = Constants.General.MKT_COMMODITIES_VALUE AndAlso (mintExchangeId = Constants.General.EX_INDIAINX_VALUE OrElse mintExchangeId = Constants.General.EX_DGCX_VALUE) Then
            lngStart = 25
        ElseIf mintMarketId = Constants.General.MKT_CURRENCY_VALUE AndAlso mintExchangeId = Constants.General.EX_INDIAINX_VALUE Then
            lngStart = 20
        Else : lngStart = 10

        End If

        If mintExchangeId <> Constants.General.EX_BSE_VALUE Then

            If mobjDerOrderInfo.DisclosedVolume.Trim.Length > 0 AndAlso Long.Parse(mobjDerOrderInfo.DisclosedVolume) > 0 Then


                ' For example, with a volume of 1000 and a threshold of 10, the floor is 100. A
                ' disclosed quantity of 80 fails, while exactly 100 passes because the comparison
                ' is strict. A disclosed quantity of zero or blank, and all BSE orders, skip this
                ' check.
                If Double.Parse(mobjDerOrderInfo.DisclosedVolume) < (Double.Parse(mobjDerOrderInfo.Volume) * (lngStart / 100)) Then

                    strMessage = "Please enter a valid Disclosed Qty which more than " & lngStart & "% of Qty " & mobjDerOrderInfo.Volume & ". "
                    pstrError = strMessage
                    txtDisclosedVolume.Focus()
                    Return False
                End If

            End If
        End If

        ' Currency prices are validated to 4 decimal places and all other markets to 2, within the
        ' same wide symmetric range.
        If mintMarketId = Constants.General.MKT_CURRENCY_VALUE Then
            strMessage = UtilityValidateChar.ValidatePrice(mobjDerOrderInfo.Price, 9999999999.0#, -9999999999.0#, 4, True)
        Else
            strMessage = UtilityValidateChar.ValidatePrice(mobjDerOrderInfo.Price, 9999999999.0#, -9999999999.0#, 2, True)
        End If
        If strMessage.Trim.ToUpper <> "Success".ToUpper Then
            txtPrice.Focus()
            pstrError = strMessage

            Return False
        End If

        ' The protection percentage check runs only for a positive numeric price outside BSE and
        ' outside the derivative and currency markets. A contract with its own default order
        ' settings uses its defaultProtPer when that value is numeric. Otherwise the global
        ' default is used, and only when it is enabled.
        If pblncheckProtPercn Then

            If mintExchangeId <> Constants.General.EX_BSE_VALUE AndAlso mintMarketId <> Constants.General.MKT_DERIVATIVE_VALUE AndAlso mintMarketId <> Constants.General.MKT_CURRENCY_VALUE Then
                If IsNumeric(mobjDerOrderInfo.Price) AndAlso CDbl(mobjDerOrderInfo.Price) > 0 Then

                    If mobjDerOrderInfo.ContractInfo.IsDefaultOrdSettings = True Then
                        If IsNumeric(mobjDerOrderInfo.ContractInfo.defaultProtPer) = True Then
                            If ValidateForProtPercentage(CDbl(mobjDerOrderInfo.ContractInfo.defaultProtPer), pstrError) = False Then Return False
                        End If

                    Else
                        If gblnUseDefaultProtectionPercentage Then
                            If ValidateForProtPercentage(glngDefaultProtectionPercentage, pstrError) = False Then Return False
                        End If
                    End If
                End If

            End If
        End If

        ' Order value is the price, scaled by ShiftDecimalInText to 2 places (4 for currency),
        ' multiplied by the volume. For currency on USE it is further multiplied by the board lot
        ' and divided by 100, and CLng rounds the resulting Double. The maximum is kept in the
        ' same scaled units, which is why the message divides it by 100 for display.
        If IsNumeric(gstrMaxOrderValue) Then
            If mintMarketId = Constants.General.MKT_CURRENCY_VALUE Then
                If mintExchangeId = Constants.General.EX_USE_VALUE Then
                    lngMaxValue = CLng(Long.Parse(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.Price, 4)) * Long.Parse(mobjDerOrderInfo.Volume) * mobjDerOrderInfo.ContractInfo.BoardLotQuantity / 100)
                Else
                    lngMaxValue = CLng(Long.Parse(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.Price, 4)) * Long.Parse(mobjDerOrderInfo.Volume))
                End If
            Else
                lngMaxValue = CLng(Long.Parse(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.Price, 2)) * Long.Parse(mobjDerOrderInfo.Volume))
            End If
            ' The override flag is consulted only after the value is found too high, so an order
            ' within the limit is never affected by it.
            If CLng(gstrMaxOrderValue) < lngMaxValue Then
                If Not pblnAllowValueAboveMaxValue Then
                    strMessage = "The value entered is more than the Maximum Value " & Format(CLng(gstrMaxOrderValue) / 100, "###0.00") & " set."
                    pstrError = strMessage
                    txtPrice.Focus()
                    Return False
                End If
            End If
        End If
        ' On these exchanges a positive price must be an exact multiple of the tick size. Currency
        ' prices are shifted 7 places and the tick is shown in rupees by dividing by 10000000;
        ' other prices are shifted 2 places and the tick is shown in paise. For example, a tick of
        ' 5 with a shifted price of 1234 leaves 4 and is rejected. An empty or zero price skips
        ' the check.
        If mintExchangeId = Constants.General.EX_NSE_VALUE OrElse mintExchangeId = Constants.General.EX_NCDEX_VALUE OrElse mintExchangeId = Constants.General.EX_NMCE_VALUE OrElse mintExchangeId = Constants.General.EX_BSE_VALUE OrElse mintExchangeId = Constants.General.EX_USE_VALUE Then
            If mobjDerOrderInfo.Price.Length > 0 AndAlso CDbl(mobjDerOrderInfo.Price.Trim) > 0 Then
                If mintMarketId = Constants.General.MKT_CURRENCY_VALUE Then
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.Price, 7)) Mod mobjDerOrderInfo.ContractInfo.TickSize <> 0 Then
                        strMessage = "Please enter a valid Price which is a multiple of " & (mobjDerOrderInfo.ContractInfo.TickSize / 10000000) & " Rupees "
                        pstrError = strMessage
                        txtPrice.Focus()
                        Return False
                    End If
                Else
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.Price, 2)) Mod mobjDerOrderInfo.ContractInfo.TickSize <> 0 Then
                        strMessage = "Please enter a valid Price which is a multiple of " & mobjDerOrderInfo.ContractInfo.TickSize & " paise"
                        pstrError = strMessage
                        txtPrice.Focus()
                        Return False
                    End If
                End If
            End If
        End If

        ' On NMCE the trigger price must lie between 0 and 99.9; elsewhere it gets the same wide
        ' range and decimal places as the price.
        If mintExchangeId = Constants.General.EX_NMCE_VALUE Then
            strMessage = UtilityValidateChar.ValidatePrice(mobjDerOrderInfo.TriggerPrice, 99.9, 0, 4, True)
        ElseIf mintMarketId = Constants.General.MKT_CURRENCY_VALUE Then
            strMessage = UtilityValidateChar.ValidatePrice(mobjDerOrderInfo.TriggerPrice, 9999999999.0#, -9999999999.0#, 4, True)
        Else
            strMessage = UtilityValidateChar.ValidatePrice(mobjDerOrderInfo.TriggerPrice, 9999999999.0#, -9999999999.0#, 2, True)
        End If
        If strMessage.Trim.ToUpper <> "Success".ToUpper Then
            pstrError = strMessage
            txtTriggerPrice.Focus()

            Return False
        End If

        ' Both stop-loss order types need a non-zero trigger price. An empty trigger is caught by
        ' the length test before CDbl can fail on it.
        If mobjDerOrderInfo.OrderType = Constants.General.ORDER_TYPE_STOPLOSS_NONCONV_VALUE OrElse mobjDerOrderInfo.OrderType = Constants.General.ORDER_TYPE_SL_VALUE Then
            If mobjDerOrderInfo.TriggerPrice.Length = 0 OrElse CDbl(mobjDerOrderInfo.TriggerPrice.Trim) = 0 Then
                strMessage = "Please enter TriggerPrice for StopLoss order."
                pstrError = strMessage
                txtTriggerPrice.Focus()

                Return False
            End If
        End If

        ' Both prices are scaled by 100 into Long values and compared in hundredths. A buy trigger
        ' may not exceed the price and a sell trigger may not be below it, while equal values
        ' pass. For example, a buy at 100.00 with a trigger of 101.00 gives 10100 > 10000 and is
        ' rejected. A zero price skips the comparison, but a trigger entered with no price at all
        ' is rejected.
        If mintExchangeId <> Constants.General.EX_NMCE_VALUE AndAlso mintExchangeId <> Constants.General.EX_BSE_VALUE AndAlso mintExchangeId <> Constants.General.EX_USE_VALUE Then
            If mobjDerOrderInfo.TriggerPrice.Length > 0 Then
                lngTriggerPrice = CLng(CDbl(mobjDerOrderInfo.TriggerPrice) * 100)
                If lngTriggerPrice > 0 Then
                    If mobjDerOrderInfo.Price.Length > 0 Then
                        lngPrice = CLng(CDbl(mobjDerOrderInfo.Price) * 100)
                        If lngPrice <> 0 Then
                            If mobjDerOrderInfo.BuySellIndicator.ToUpper = Constants.General.BUY.ToUpper Then
                                If lngTriggerPrice > lngPrice Then
                                    strMessage = "The Trigger Price should be less than the Price."
                                    pstrError = strMessage
                                    txtTriggerPrice.Focus()
                                    Return False
                                End If
                            Else
                                If lngTriggerPrice < lngPrice Then
                                    strMessage = "The Trigger Price should be greater than the Price."
                                    pstrError = strMessage
                                    txtTriggerPrice.Focus()
                                    Return False
                                End If
                            End If
                        End If
                    Else
                        strMessage = "Please enter a valid Price and Trigger Price"
                        pstrError = strMessage
                        txtTriggerPrice.Focus()

                        Return False
                    End If
                End If
            End If
        End If

        ' This is the same tick-multiple rule as for the price. There is no positive-value guard
        ' here, but a zero trigger still passes because 0 Mod tick is 0.
        If mintExchangeId = Constants.General.EX_NSE_VALUE OrElse mintExchangeId = Constants.General.EX_NCDEX_VALUE OrElse mintExchangeId = Constants.General.EX_NMCE_VALUE OrElse mintExchangeId = Constants.General.EX_BSE_VALUE OrElse mintExchangeId = Constants.General.EX_USE_VALUE Then
            If mobjDerOrderInfo.TriggerPrice.Length > 0 Then
                If mintMarketId = Constants.General.MKT_CURRENCY_VALUE Then
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.TriggerPrice, 7)) Mod mobjDerOrderInfo.ContractInfo.TickSize <> 0 Then
                        strMessage = "Please enter a valid Trigger Price which is a multiple of " & (mobjDerOrderInfo.ContractInfo.TickSize / 10000000) & " Rupees "
                        pstrError = strMessage
                        txtTriggerPrice.Focus()
                        Return False
                    End If
                Else
                    If CLng(UtilityValidateChar.ShiftDecimalInText(mobjDerOrderInfo.TriggerPrice, 2)) Mod mobjDerOrderInfo.ContractInfo.TickSize <> 0 Then
                        strMessage = "Please enter a valid Trigger Price which is a multiple of " & mobjDerOrderInfo.ContractInfo.TickSize & " paise"
                        pstrError = strMessage
                        txtTriggerPrice.Focus()
                        Return False
                    End If
                End If
            End If
        End If

        ' Decimal Mod keeps fractional lots exact. For example, with a board lot of 75, a volume
        ' of 150 passes, while 100 leaves 25 and is rejected.
        If (mintExchangeId <> Constants.General.EX_INDIAINX_VALUE) AndAlso (mintExchangeId <> Constants.General.EX_DGCX_VALUE) AndAlso (mintExchangeId <> Constants.General.EX_USE_VALUE) AndAlso (mintMarketId <> Constants.General.MKT_CURRENCY_VALUE) Then

            decOrderQtyInLot = CDec(mobjDerOrderInfo.Volume)
            decBoardLot = CDec(mobjDerOrderInfo.ContractInfo.BoardLotQuantity)
            If decOrderQtyInLot Mod decBoardLot <> 0 Then
                strMessage = "Please enter a valid Qty which is multiple of " & decBoardLot
                txtVolume.Focus()
                pstrError = strMessage
                Return False
            End If
        End If

        ' A back office id is mandatory. When the self-order setting is on, an order is also
        ' refused if its id matches the logged-in user id (compared trimmed and
        ' case-insensitively) and ProClientIndicator is False.
        If mobjDerOrderInfo.BackOfficeId.Trim.Length = 0 Then

            strMessage = "Please enter a BackOfficeId"
            pstrError = strMessage
            ctlBackOfficeId.Focus()
            Return False
        ElseIf modMDI.gblnDisallowOrderEntryForSelfFOR_C_OR_T AndAlso gobjUtilityLoginDetails.UserLoginId.Trim.ToUpper = mobjDerOrderInfo.BackOfficeId.Trim.ToUpper AndAlso mobjDerOrderInfo.ProClientIndicator = False Then

            strMessage = "Order entry for self not allowed."
            pstrError = strMessage
            ctlBackOfficeId.Focus()
            Return False

        End If

        ' Every applicable check has passed, so pstrError is left untouched.
        Return True


    End Function

#End Region
    ''' <summary>
    ''' Validates and then submits the order. The TCP path is tried first, and a server URL is used
    ''' only if that path did not report success.
    ''' </summary>
    Private Sub SaveOrderContract()

        Dim blnUseBuySellCash As Boolean

        ' If validation fails, the form stays open and nothing is sent.
        If ValidateOrderContract() Then

            If ((mintExchangeId = Constants.General.EX_BSE_VALUE OrElse mintExchangeId = Constants.General.EX_NSE_VALUE) AndAlso mintMarketId = Constants.General.MKT_DERIVATIVE_VALUE) Then
                Dim blnIsScripInBandPAForOrder As Boolean
                Dim dlgResult As DialogResult
                ' Only derivative orders on BSE or NSE are checked. ContractInfo is cast to the
                ' exchange's own contract type to read its banned-period flag, and answering No
                ' abandons the save without sending.
                If mintExchangeId = Constants.General.EX_BSE_VALUE AndAlso (CType(mobjDerOrderInfo.ContractInfo, BSEContract).IsInBannedPeroid) Then
                    blnIsScripInBandPAForOrder = True
                ElseIf mintExchangeId = Constants.General.EX_NSE_VALUE AndAlso CType(mobjDerOrderInfo.ContractInfo, NSEContract).IsInBannedPeroid Then
                    blnIsScripInBandPAForOrder = True
                End If
                If blnIsScripInBandPAForOrder Then
                    dlgResult = MessageBox_Show(Me, "The Underlying Scrip is in Banned Period. Do you still want to continue?", gstrMyTitle, gstrMyTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If dlgResult = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
            End If

            ' The TCP path is taken only when the socket exists, orders over TCP are enabled and
            ' the socket reports a connection. A True result from SetValuesForOrderDtlsContract
            ' closes the form and skips the server paths below.
            If Not gobjInteractiveSocket Is Nothing AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then

                blnUseBuySellCash = SetValuesForOrderDtlsContract()

                If blnUseBuySellCash = True Then
                    Me.Close()
                End If

            End If

            ' This path is reached when the socket path was not taken or returned False.
            If blnUseBuySellCash = False Then

                If gblnSendOrderOverInteractiveIP = True Then

                    ' Mode selects the edit URL or the add URL for the interactive server; any
                    ' mode other than Edit is sent as an add.
                    GetDataFromInteractiveServer(If(Mode = BuySellCashControl.MODES.Edit, Constants.OrderConstants.URL_EDIT_ORDER, Constants.OrderConstants.URL_ADD_ORDER), GetNamesContract, GetValuesContract, False, mobjMessageArrivedDelegate, False, "")
                    Me.Close()

                Else

                    ' On the plain server path only Add and Edit modes send; any other mode sends
                    ' nothing and leaves the form open.
                    If Mode = BuySellCashControl.MODES.Add Then

                        GetDataFromServer(Constants.OrderConstants.URL_ADD_ORDER, GetNamesContract, GetValuesContract, False, mobjMessageArrivedDelegate, False, "")
                        Me.Close()

                    ElseIf Mode = BuySellCashControl.MODES.Edit Then

                        GetDataFromServer(Constants.OrderConstants.URL_EDIT_ORDER, GetNamesContract, GetValuesContract, False, mobjMessageArrivedDelegate, False, "")
                        Me.Close()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The back office id is carried to the next order only when client retention is enabled, the
    ''' login has sub-users and the mode is Add or Arbitrage. Unchecking the retain box clears the
    ''' stored id. The client type is recorded unconditionally.
    ''' </summary>
    Public Sub SetRetainClient()
        If RETAIN_CLIENT AndAlso gobjUtilityLoginDetails.HasSubUsers Then
            If Mode = BuySellCashControl.MODES.Add OrElse Mode = BuySellCashControl.MODES.Arbitrage Then
                If chkRetainClient.Checked = True Then
                    BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlBackOfficeId.SubUserDetail
                Else
                    BACKOFFICE_ID_OF_PREVIOUS_ORDER = ""
                End If
            End If
        End If
        CLIENT_TYPE_OF_PREVIOUS_ORDER = cboClientType.Text
    End Sub

End Class
