' Keeps the trigger-price and protection-percent controls in step with the chosen book type,
' exchange and market, and builds and sends a delimited derivatives order message.
' cboBookType_SelectedIndexChanged switches lblTriggerPrice between "Prot %" and "Trg Prc", shows
' or hides txtTriggerPrice and pnlTriggerPrice, and refills an empty price from the stored order.
' SetValuesForOrderDtlsContract reads mobjDerOrderInfo, the form's m-prefixed fields and a few
' controls, and appends every field in a fixed order. It then calls SetRetainClient and sends the
' text over gobjInteractiveSocket. Both methods share mintExchangeId, mintMarketId and the order
' info objects, and the builder can overwrite mstrSeries.
Imports Utilities
Imports Constants.General
Imports Constants.OrderConstants
Imports Infrastructure

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form


#Region "Methods"

    ''' <summary>
    ''' Each branch compares the trimmed, upper-cased combo text with an upper-cased constant, so
    ''' matching ignores case. After the branch, two passes run over all book types: a price refill,
    ''' then the BSE protection rule. Either pass can override what the branch set.
    ''' </summary>
    Private Sub cboBookType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBookType.SelectedIndexChanged
        ' Price is enabled first, so only a later branch (PF_CONV in the SLB market) can leave it
        ' disabled.
        txtPrice.Enabled = True

        ' Limit orders always clear and disable the trigger. On BSE or the exchange looked up for
        ' EX_USE, whether a protection percent is offered depends on whether a price has been
        ' entered.
        If cboBookType.Text.Trim.ToUpper = ORDER_TYPE_LIMIT.ToUpper Then
            txtTriggerPrice.Enabled = False
            txtTriggerPrice.Text = ""

            ' The EX_USE id is looked up through gobjUtilityEMS each time the handler runs, not
            ' cached.
            If mintExchangeId = EX_BSE_VALUE OrElse mintExchangeId = gobjUtilityEMS.GetExchangeId(EX_USE) Then

                ' OrElse short-circuits, so CDbl only runs on text that is neither empty nor "/".
                If (txtPrice.Text.Trim.Length = 0) OrElse (txtPrice.Text.Trim = "/") OrElse ((txtPrice.Text.Trim.Length > 0) AndAlso CDbl(txtPrice.Text) = 0) Then
                    ' A blank, "/" or zero price outside SLB turns the trigger box into an enabled
                    ' "Prot %" input. In SLB the label is not touched, so it keeps whatever text
                    ' an earlier selection left.
                    If mintMarketId = MKT_SLB_VALUE Then
                        txtTriggerPrice.Enabled = False
                    Else
                        lblTriggerPrice.Text = "Prot %"
                        txtTriggerPrice.Enabled = True
                    End If
                Else
                    ' A real price means no protection percent is taken. For example, a price of
                    ' 125.50 on BSE outside SLB blanks the box and hides the label, box and panel.
                    If mintMarketId = MKT_SLB_VALUE Then
                        lblTriggerPrice.Text = "Prot %"
                        txtTriggerPrice.Enabled = False
                    Else
                        lblTriggerPrice.Text = "Prot %"
                        txtTriggerPrice.Text = ""
                        lblTriggerPrice.Visible = False
                        txtTriggerPrice.Enabled = False
                        txtTriggerPrice.Visible = False
                        pnlTriggerPrice.Enabled = False
                        pnlTriggerPrice.Visible = False
                    End If
                End If
            Else
                ' On other exchanges only DGCX relabels and disables the box; any other exchange
                ' keeps the previous label and visibility.
                If mintExchangeId = EX_DGCX_VALUE Then
                    lblTriggerPrice.Text = "Prot %"
                    txtTriggerPrice.Enabled = False
                End If
            End If

        ElseIf cboBookType.Text.Trim.ToUpper = ORDER_TYPE_PF_CONV.ToUpper Then
            ' The price is forced to "0.00" before the test below, so the price part of that test
            ' is always true here. The test therefore comes down to: not BSE/EX_USE and market is
            ' currency.
            txtTriggerPrice.Enabled = True
            txtPrice.Text = "0.00"

            If mintExchangeId <> EX_BSE_VALUE AndAlso mintExchangeId <> gobjUtilityEMS.GetExchangeId(EX_USE) AndAlso mintMarketId = MKT_CURRENCY_VALUE AndAlso ((txtPrice.Text.Trim.Length = 0) OrElse (txtPrice.Text.Trim = "/") OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0)) Then
                lblTriggerPrice.Text = "Prot %"
                txtTriggerPrice.Enabled = False
            Else
                txtTriggerPrice.Text = ""
                lblTriggerPrice.Text = "Prot %"
            End If

            ' SLB locks the price at zero. Every other market gets an editable price.
            If mintMarketId = MKT_SLB_VALUE Then
                txtPrice.Text = "0.00"
                txtPrice.Enabled = False
            Else
                txtPrice.Enabled = True
            End If

            ' Currency uses four decimals, replacing the "0.00" written above. The refill pass at
            ' the end skips PF_CONV, so this zero price survives.
            If mintMarketId = MKT_CURRENCY_VALUE Then
                txtPrice.Text = "0.0000"
            End If

        ElseIf cboBookType.Text.Trim.ToUpper = ORDER_TYPE_PF_KILL.ToUpper Then
            ' PF_KILL hides the whole trigger group. Because the label reads "Prot %", the BSE
            ' pass at the end keeps it hidden.
            lblTriggerPrice.Text = "Prot %"
            txtTriggerPrice.Text = ""
            lblTriggerPrice.Visible = False
            txtTriggerPrice.Visible = False
            pnlTriggerPrice.Enabled = False
            pnlTriggerPrice.Visible = False

        ElseIf cboBookType.Text.Trim.ToUpper = ORDER_TYPE_STOPLOSS_CONV.ToUpper Then
            ' Only disables and clears the box; label text and visibility stay as earlier
            ' selections left them.
            txtTriggerPrice.Enabled = False
            txtTriggerPrice.Text = ""

        ElseIf cboBookType.Text.Trim.ToUpper = ORDER_TYPE_STOPLOSS_NONCONV.ToUpper Then
            txtTriggerPrice.Enabled = True
            lblTriggerPrice.Text = "Trg Prc"

        ElseIf cboBookType.Text.Trim.ToUpper = ORDER_TYPE_RL.ToUpper Then
            ' Visibility follows the price: blank, "/" or zero shows an editable protection field,
            ' and any other price hides it.
            lblTriggerPrice.Text = "Prot %"

            If (txtPrice.Text.Trim.Length = 0) OrElse (txtPrice.Text.Trim = "/") OrElse ((txtPrice.Text.Trim.Length > 0) AndAlso CDbl(txtPrice.Text) = 0) Then
                lblTriggerPrice.Visible = True
                txtTriggerPrice.Visible = True
                txtTriggerPrice.Enabled = True
                pnlTriggerPrice.Enabled = True
                pnlTriggerPrice.Visible = True
            Else
                lblTriggerPrice.Visible = False
                txtTriggerPrice.Visible = False
                txtTriggerPrice.Enabled = False
                pnlTriggerPrice.Enabled = False
                pnlTriggerPrice.Visible = False
            End If

            ' With the global default flag off, the field is cleared. With it on,
            ' CheckDefaultProtectionPercent supplies the value.
            If Not gblnUseDefaultProtectionPercentage Then
                txtTriggerPrice.Text = ""
            Else
                CheckDefaultProtectionPercent()
            End If

            ' A positive price disables the field again after the default has been applied. The
            ' short-circuit guards keep Decimal.Parse away from empty or "/" text.
            If lblTriggerPrice.Text.ToString.Contains("Prot %") AndAlso Not String.IsNullOrEmpty(txtPrice.Text.Trim) AndAlso txtPrice.Text.Trim <> "/" AndAlso Decimal.Parse(txtPrice.Text.Trim) > 0 Then
                txtTriggerPrice.Enabled = False

            End If

        ElseIf cboBookType.Text.Trim.ToUpper = ORDER_TYPE_SL.ToUpper Then
            ' Stop-loss always shows an editable trigger. It is prefilled from the derivative
            ' order when the market id is above MKT_EQUITY_VALUE, otherwise from the cash order.
            lblTriggerPrice.Visible = True
            txtTriggerPrice.Enabled = True
            txtTriggerPrice.Visible = True
            pnlTriggerPrice.Enabled = True
            pnlTriggerPrice.Visible = True
            lblTriggerPrice.Text = "Trg Prc"
            If mintMarketId > MKT_EQUITY_VALUE Then
                txtTriggerPrice.Text = mobjDerOrderInfo.Price
            Else
                txtTriggerPrice.Text = mobjCashOrderInfo.Price
            End If
            ' Outside Edit mode the prefill is wiped, so only an order being edited keeps its
            ' stored price as the trigger.
            If Mode <> OrderEntry.BuySellCashControl.MODES.Edit Then
                txtTriggerPrice.Text = ""
            End If
        Else
            ' Any unmatched book type shows and enables the trigger group but leaves the label
            ' text unchanged.
            lblTriggerPrice.Visible = True
            txtTriggerPrice.Visible = True
            txtTriggerPrice.Enabled = True
            pnlTriggerPrice.Enabled = True
            pnlTriggerPrice.Visible = True
        End If

        ' Apart from PF_CONV, a blank, "/" or zero price is refilled from the stored order price.
        ' Visibility was decided above from the empty price, and this pass does not revisit it.
        If cboBookType.Text.Trim.ToUpper <> ORDER_TYPE_PF_CONV.ToUpper Then
            If (txtPrice.Text.Trim.Length = 0) OrElse (txtPrice.Text.Trim = "/") OrElse ((txtPrice.Text.Trim.Length > 0) AndAlso CDbl(txtPrice.Text) = 0) Then
                If mintMarketId > MKT_EQUITY_VALUE Then
                    txtPrice.Text = mobjDerOrderInfo.Price
                Else
                    txtPrice.Text = mobjCashOrderInfo.Price
                End If
            End If
        End If

        'Protection percent is not allowed for BSE currency and derivatives
        If (mintMarketId = MKT_CURRENCY_VALUE OrElse mintMarketId = MKT_DERIVATIVE_VALUE) AndAlso mintExchangeId = EX_BSE_VALUE Then
            ' For BSE currency and derivatives, the label text alone decides: "Prot %" hides the
            ' group, anything else shows it. txtTriggerPrice.Enabled is left as the branch set it.
            If lblTriggerPrice.Text.ToString.Contains("Prot %") Then
                lblTriggerPrice.Visible = False
                txtTriggerPrice.Visible = False
                pnlTriggerPrice.Enabled = False
                pnlTriggerPrice.Visible = False
            Else
                lblTriggerPrice.Visible = True
                txtTriggerPrice.Visible = True
                pnlTriggerPrice.Enabled = True
                pnlTriggerPrice.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The message starts with fields appended back to back without separators, then switches to
    ''' pipe-terminated fields from the order id onward. Returns True only after the text is handed
    ''' to the socket. Returns False when the socket is unavailable, TCP ordering is off, or any
    ''' step throws.
    ''' </summary>
    Private Function SetValuesForOrderDtlsContract() As Boolean
        Dim strActualPrice, strDestinationIntExchCode As String
        Dim strExchangeIntCode As String
        Dim objSBXOrderDetails As System.Text.StringBuilder
        Dim strMarketIntId As String
        Dim strSegmentIntId As String
        Dim strExpiryDate As String
        Dim strRetainClient As String
        Try
            objSBXOrderDetails = New System.Text.StringBuilder
            ' Ids are trimmed strings compared with constants below. CInt on a non-numeric
            ' exchange or market id throws and ends in the Catch.
            strDestinationIntExchCode = gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Destination).Trim
            strExchangeIntCode = gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange).Trim
            strMarketIntId = gobjUtilityEMS.GetMarketId(mobjDerOrderInfo.Market, "").Trim
            strSegmentIntId = gobjUtilityEMS.GetSegmentId(mobjDerOrderInfo.Segment).Trim

            ' mstrSeries is a form field, so "*D" stays set for later orders built on this form,
            ' not just this one.
            If strExchangeIntCode = EX_DGCX_VALUE AndAlso strMarketIntId = MKT_COMMODITIES_VALUE Then
                mstrSeries = "*D"
            End If

            'TBLNAME - 1
            objSBXOrderDetails.Append(mstrMsgCode)

            'ORDERCODE - 2
            objSBXOrderDetails.Append(mstrTblName)

            'TABLENAME - 3
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                objSBXOrderDetails.Append(mstrEditOrdercd)
            Else
                objSBXOrderDetails.Append(mstrAddOrdercd)
            End If

            'BUY_SELL_FLAG- 4
            objSBXOrderDetails.Append(mstrDirection)

            'hTOOLTOKEN- 5 
            'AT_PRODUCT TOKEN(Contract Token) 
            objSBXOrderDetails.Append(appendBlankSpaces(CStr(mobjDerOrderInfo.ContractInfo.Id), 10))

            'szAT_ISIN - 6 
            objSBXOrderDetails.Append(mstrISINNo)

            'szACCOUNT_NO -7
            'Filler - Right append 10 Spaces
            objSBXOrderDetails.Append(appendBlankSpaces(mobjDerOrderInfo.InstrumentName.Trim, 10))
            'szCONTRACT_DESC- 8 
            objSBXOrderDetails.Append(appendBlankSpaces(mobjDerOrderInfo.Symbol.Trim, 20)) 'DERIVATIVES PROD N NAME
            'Series - 9
            objSBXOrderDetails.Append(mstrSeries)

            'szAsset_Token - 10
            'hspares8 = expiry date
            If gblnLDBAll OrElse gblnLDBSelf Then
                strExpiryDate = gobjUtilitySQLScript.GetLongExpiryDateForScript(CInt(strExchangeIntCode), mobjDerOrderInfo.ExpiryDate, strMarketIntId)
                objSBXOrderDetails.Append(appendBlankSpaces(strExpiryDate, 10))

                'szInstType - 11
                'Display_strike_price
                strActualPrice = UtilitiesHelper.UtilityScritSql.GetActualStrikePrice(mobjDerOrderInfo.StrikePrice, CInt(strMarketIntId))
            Else
                strExpiryDate = gobjUtilityScript.GetLongExpiryDateForScript(CInt(strExchangeIntCode), mobjDerOrderInfo.ExpiryDate, strMarketIntId)
                objSBXOrderDetails.Append(appendBlankSpaces(strExpiryDate, 10))
                strActualPrice = UtilitiesHelper.UtilityScript.GetActualStrikePrice(mobjDerOrderInfo.StrikePrice, CInt(strMarketIntId))
            End If
            objSBXOrderDetails.Append(appendBlankSpaces(strActualPrice, 20))

            'hExpiry_Date - 12
            objSBXOrderDetails.Append(appendBlankSpaces(mobjDerOrderInfo.OptionType.Trim, 10))

            'hOrd_Type- 13
            objSBXOrderDetails.Append(mstrMsgType) 'szWhat_Type

            'szSegmentNo
            objSBXOrderDetails.Append(strMarketIntId)
            'hMarketNo/Segmentno   
            objSBXOrderDetails.Append(strSegmentIntId)

            'szFiller			  
            objSBXOrderDetails.Append(mstrFiller)

            'szUserType filler		  
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                objSBXOrderDetails.Append(strDestinationIntExchCode) 'intFromExchangeCode
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.Source.Trim)
            End If

            'hFrInternalExg - 14
            objSBXOrderDetails.Append(strDestinationIntExchCode)

            'szScripCode 15
            objSBXOrderDetails.Append(appendBlankSpaces(CStr(mobjDerOrderInfo.ContractInfo.Id), 10)) 'intProductNo - szScripCode

            'hToken2           
            objSBXOrderDetails.Append(mstrToken2)


            'Filler            
            objSBXOrderDetails.Append(mstrMsgOrgTime)

            'szMisc_Purpose    
            objSBXOrderDetails.Append(mstrPurpose)

            'szUser_Id
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                objSBXOrderDetails.Append(mobjDerOrderInfo.OrderId + "|")
            Else
                objSBXOrderDetails.Append("|")
            End If

            '+Delimiter
            objSBXOrderDetails.Append("0|")
            'szClearingAcc
            objSBXOrderDetails.Append("0|")
            'szAffirm_Flag						                 
            objSBXOrderDetails.Append("|")

            ' Add uses trans code 2000. Every other mode, not just Edit, sends 2040.
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                objSBXOrderDetails.Append("2000|") 'Trans_Code - 16
            Else
                objSBXOrderDetails.Append("2040|") 'Trans_Code - 16
            End If

            'Error_description
            'Version_No
            'Spare1
            'Spare5
            'Spare4
            objSBXOrderDetails.Append("0|0|0|")
            'szMember_IdProClient_Id
            If mobjDerOrderInfo.ProClientIndicator AndAlso mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                objSBXOrderDetails.Append("0|")
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.UserId + "|")
            End If

            ' INDIAINX and DGCX carry the participant code here; all other exchanges send a
            ' literal "S".
            If strExchangeIntCode = EX_INDIAINX_VALUE OrElse strExchangeIntCode = EX_DGCX_VALUE Then
                'hClearing_Amt/hUserId3
                objSBXOrderDetails.Append(mobjDerOrderInfo.ParticipantCode + "|")
            Else
                objSBXOrderDetails.Append("S|")
            End If

            ''szUser_IdUser_Id
            objSBXOrderDetails.Append("1|")

            'szRemarks/hPanNo			                            
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                objSBXOrderDetails.Append("0|")
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.OrderNumber + "|")
            End If

            'hOrd_Type/hOrderType 
            objSBXOrderDetails.Append(mobjDerOrderInfo.OrderType + "|") 'Book Type- 22

            'Filler/hMarketTy
            If mobjDerOrderInfo.BuySellIndicator.ToUpper = BUY.ToUpper Then
                objSBXOrderDetails.Append(BUY_VALUE + "|") '24 'szBuy_Sell_Indicator
            Else
                objSBXOrderDetails.Append(SELL_VALUE + "|") '24 'szBuy_Sell_Indicator
            End If

            'szOriginal_Qty/hDiscQty
            objSBXOrderDetails.Append(mobjDerOrderInfo.Volume + "|")

            'lTradQty/lPend_Qty
            objSBXOrderDetails.Append(mobjDerOrderInfo.VolumeRemaining + "|")

            'hDiscloseQty			     
            objSBXOrderDetails.Append(mobjDerOrderInfo.DisclosedVolume + "|0|")

            'hSettlorId
            'szFor_UserId
            objSBXOrderDetails.Append("0|0|")

            'szRate_per_share/sPrice - 18 
            objSBXOrderDetails.Append(mobjDerOrderInfo.Price + "|")

            'szStoploss_Price/sTriggerPrice - 21 
            If mobjDerOrderInfo.TriggerPrice.Length = 0 Then
                objSBXOrderDetails.Append("0|")
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.TriggerPrice + "|")
            End If

            'szGood_till_days
            'szMarket_Order
            'szSl_Order
            objSBXOrderDetails.Append("0|")
            objSBXOrderDetails.Append("0|0|0|")

            'RemainingTime/sRemarks
            If Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                objSBXOrderDetails.Append(mobjDerOrderInfo.OrderRemarks + "|")
            Else
                objSBXOrderDetails.Append("0|")
            End If

            'szBr_Ref_no
            'szPan_numCardName
            objSBXOrderDetails.Append("0|0|")

            'sBackOfficeId
            If mobjDerOrderInfo.ProClientIndicator Then
                objSBXOrderDetails.Append("BROKER")
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.BackOfficeId)
            End If

            objSBXOrderDetails.Append("|0|")
            'Filler			   
            If (strExchangeIntCode = EX_BSE_VALUE AndAlso (strMarketIntId = MKT_DERIVATIVE_VALUE OrElse strMarketIntId = MKT_CURRENCY_VALUE) AndAlso mobjDerOrderInfo.OrderType = ORDER_TYPE_PF_CONV_VALUE) Then
                If mobjDerOrderInfo.ContractInfo.IsDefaultOrdSettings AndAlso IsNumeric(mobjDerOrderInfo.ContractInfo.defaultProtPer) AndAlso CDbl(mobjDerOrderInfo.ContractInfo.defaultProtPer) > 0 Then
                    objSBXOrderDetails.Append((CDbl(mobjDerOrderInfo.ContractInfo.defaultProtPer) * 100000000)) 'szDefaultSetting
                ElseIf glngDefaultProtectionPercentage > 0 Then
                    objSBXOrderDetails.Append((glngDefaultProtectionPercentage * 100000000)) 'szDefaultSetting
                Else
                    objSBXOrderDetails.Append("")
                End If
            Else
                'szDefaultSetting
                objSBXOrderDetails.Append("")
            End If
            'International_order
            'szTrailing_sl
            'szInternationalOrder
            'szSCANCode
            'szReferencerate
            objSBXOrderDetails.Append("|T|")
            'hGSLM_id
            'hGSLM_Frequency
            'hIRD_Qty
            'hIRD_RelQty
            objSBXOrderDetails.Append("0|0|||")
            'lGTD - 25
            objSBXOrderDetails.Append(getGTD() + "|")
            'szSettlorId - 26
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                objSBXOrderDetails.Append("0|")
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.Settlor + "|")
            End If
            'Beneficiary Value
            If mobjDerOrderInfo.ProClientIndicator Then
                objSBXOrderDetails.Append("2|")
            Else
                objSBXOrderDetails.Append("1|")
            End If

            objSBXOrderDetails.Append("0|")
            'ClientType - 78-80
            If mobjDerOrderInfo.ClientType = INSTITUTION Then
                objSBXOrderDetails.Append("90|")
            ElseIf mobjDerOrderInfo.ClientType = SPLCLI Then
                objSBXOrderDetails.Append("40|")
            Else
                objSBXOrderDetails.Append("30|")
            End If
            'szOption6/hSpares/hSpares/hSpares
            objSBXOrderDetails.Append("|||0|")

            'szAdmin_Flag						 
            objSBXOrderDetails.Append(mobjDerOrderInfo.AdminUsId + "|")


            'szDealer_Empid
            'szUser_Remarks
            If Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                objSBXOrderDetails.Append("|") 'Dealer_Id - 29
            Else
                objSBXOrderDetails.Append(mobjDerOrderInfo.UserRemarks + "^|")
            End If

            'Filler/hSpares6/hSpares27/hSpares28/szUsr_Grp			   
            objSBXOrderDetails.Append("0|0|||0|0|")

            'llDate_Time/hSpares3			                
            'szTaken_Proceed_By			 
            objSBXOrderDetails.Append(gobjUtilityLoginDetails.UserId & "|" & Date.Now & "|||")

            'szCover_order_triggered/hSpares11/sBookType
            'Filler/hFilcode/szBook_Name
            objSBXOrderDetails.Append(mobjDerOrderInfo.OrderType + "|")
            objSBXOrderDetails.Append("|")

            'szClient_Selection_Value
            If chkDelivery.Checked Then
                objSBXOrderDetails.Append("Y|")
            Else
                objSBXOrderDetails.Append("N|")
            End If
            'llAffirmationDate
            objSBXOrderDetails.Append("|")

            'hFlg_DelTrd/hProduct_Available_for_Delivery		                
            If mobjDerOrderInfo.Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                objSBXOrderDetails.Append(mobjDerOrderInfo.RowState + "|")
            Else
                objSBXOrderDetails.Append("0|")
            End If

            'szIOC_flag - 112
            strRetainClient = "0"
            If mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = PARAMORDERIOC Then
                strRetainClient = "1"
            End If
            If strExchangeIntCode = EX_DGCX_VALUE Then
                'szIOC_flag - 112
                If mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = PARAMORDERIOC Then
                    strRetainClient = "0"
                Else
                    strRetainClient = "1"
                End If
            ElseIf strExchangeIntCode = EX_BSE_VALUE AndAlso strMarketIntId <> MKT_CURRENCY_VALUE Then
                If mobjDerOrderInfo.ImmediateOrCancel Then
                    strRetainClient = "1"
                Else
                    strRetainClient = "0"
                End If
            End If
            objSBXOrderDetails.Append(strRetainClient + "|")
            'hCollateral_value/hSettlor_id/hMis_activity
            'szOrgOrderNumber/szAffirm_Flag
            objSBXOrderDetails.Append("|")
            'szModifedbyusrandbrcode						 
            objSBXOrderDetails.Append("N|")
            'expirydate			   
            objSBXOrderDetails.Append(mobjDerOrderInfo.GoodTillCancel + "|")
            objSBXOrderDetails.Append(mobjDerOrderInfo.LTP + "|") 'inQryIndicator			                
            ' The login key closes the message and has no trailing pipe.
            objSBXOrderDetails.Append(gobjUtilityLoginDetails.LoginKeyValue) 'szLoginKey	 
            ' SetRetainClient runs before the connection check, so it runs even when the order is
            ' not sent.
            SetRetainClient()
            ' Sending needs all three conditions. AndAlso stops before ConnectedToServer is read
            ' when the socket is Nothing.
            If Not gobjInteractiveSocket Is Nothing AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then
                gobjInteractiveSocket.send(objSBXOrderDetails.ToString, True)
                Logger.WriteLog("Order Sent Frm EXE : " & Date.Now.ToString("dd/MM/yyyy HH:mm:ss.fffff"))
                ' The builder is emptied only after a successful send. The False paths leave it
                ' unchanged, and it is a local that goes out of scope on return anyway.
                objSBXOrderDetails.Length = 0
                Return True
            Else
                Return False
            End If
        Catch Ex As Exception
            ' Any failure, including a bad CInt or CDbl conversion, is logged with its full
            ' exception text, and nothing is sent.
            Logger.WriteLog("SetValuesForOrderDtlsContract : " & Ex.ToString)
            Return False
        End Try
    End Function
#End Region
End Class
