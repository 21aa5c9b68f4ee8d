' Builds a pipe-delimited order message for a cash-segment order and sends it over the interactive
' TCP socket. SetValuesForOrderDtlsCash reads mobjCashOrderInfo, form fields such as mstrMsgCode,
' mstrSeries and mstrPurpose, and globals such as gobjUtilityEMS and gobjUtilityLoginDetails. It
' writes a fixed-width header of padded fields, then a long run of pipe-separated fields whose
' values depend on add or edit mode, exchange, market and client type. getGTD works out
' good-till-date and retention values for derivative orders from mobjDerOrderInfo by exchange and
' validity type.
Imports System.Text
Imports Constants.General
Imports Constants.OrderConstants
Imports Infrastructure
Imports OrderEntry.BuySellCashControl

Partial Public Class frmFastOrderEntryPanel
    Inherits Form

    ''' <summary>
    ''' Handlers of this delegate get a reason text and the buy/sell indicator, both as strings.
    ''' </summary>
    Public Delegate Sub OrderSentEventHandler(pstrReason As String, pintBuySellIndicator As String)

#Region "Send order functions"

    ''' <summary>
    ''' Returns True only after the message is handed to the socket. It returns False when the
    ''' socket is missing or disconnected, when order-over-TCP is off, or when any step throws.
    ''' Field order is positional, so inserting or dropping an Append shifts every later field.
    ''' </summary>
    Private Function SetValuesForOrderDtlsCash() As Boolean
        Try
            Dim strSendOrder As New StringBuilder
            ' Destination and source exchange IDs are resolved separately. The source ID picks the
            ' exchange-specific branches below, and the destination ID is written into the
            ' message.
            Dim strExchangeId As String = gobjUtilityEMS.GetExchangeId(mobjCashOrderInfo.Destination).Trim
            Dim strSourceExchId As String = gobjUtilityEMS.GetExchangeId(mobjCashOrderInfo.Exchange).Trim
            Dim strMktId As String = gobjUtilityEMS.GetMarketId(mobjCashOrderInfo.Market, "").Trim()
            Dim strSegment As String = mobjCashOrderInfo.SegmentValue
            ' mstrSeries is a form field, so the "*D" series set for DGCX commodities stays for
            ' later orders from this form unless other code resets it.
            If strSourceExchId = EX_DGCX_VALUE AndAlso strMktId = MKT_COMMODITIES_VALUE Then
                mstrSeries = "*D"
            End If
            strSendOrder.Append(mstrMsgCode)
            strSendOrder.Append(mstrTblName)
            ' The header carries the edit code in Edit mode and the add code in every other mode.
            If mobjCashOrderInfo.Mode = MODES.Edit Then
                strSendOrder.Append(mstrEditOrdercd)
            Else
                strSendOrder.Append(mstrAddOrdercd)
            End If
            strSendOrder.Append(mstrDirection)
            ' Header fields are padded by appendBlankSpaces to fixed widths (10 for ID and name,
            ' 20 for symbol), so each value lands at a set position.
            strSendOrder.Append(appendBlankSpaces(mobjCashOrderInfo.SecurityInfo.Id, 10))
            strSendOrder.Append(mstrISINNo)
            strSendOrder.Append(appendBlankSpaces(mobjCashOrderInfo.SecurityInfo.Name.Trim, 10))
            strSendOrder.Append(appendBlankSpaces(mobjCashOrderInfo.Symbol.Trim, 20))
            strSendOrder.Append(mstrSeries)
            Dim strProduct As String
            Dim strSubOrd As String
            If gblnLDBAll OrElse gblnLDBSelf Then
                strProduct = ""
                strSendOrder.Append(appendBlankSpaces(strProduct, 10))
                strSubOrd = ""
            Else
                strProduct = ""
                strSendOrder.Append(appendBlankSpaces(strProduct, 10))
                strSubOrd = ""
            End If
            strSendOrder.Append(appendBlankSpaces(strSubOrd, 20))
            strSendOrder.Append(appendBlankSpaces("", 10))
            strSendOrder.Append(mstrMsgType)
            strSendOrder.Append(strMktId)
            strSendOrder.Append(strSegment)
            strSendOrder.Append(mstrFiller)
            ' New orders repeat the destination exchange as the source, while edits keep the
            ' order's original Source; the destination follows in both cases.
            If mobjCashOrderInfo.Mode = MODES.Add Then
                strSendOrder.Append(strExchangeId)
            Else
                strSendOrder.Append(mobjCashOrderInfo.Source.Trim)
            End If
            strSendOrder.Append(strExchangeId)
            ' BSE takes the cover-order indicator "-1" before the token, and other exchanges take
            ' the token first.
            If strSourceExchId = EX_BSE_VALUE Then
                strSendOrder.Append(appendBlankSpaces("-1", 10)) 'Cover Order Indicator 
                strSendOrder.Append(appendBlankSpaces(mobjCashOrderInfo.SecurityInfo.Token, 10))
            Else
                strSendOrder.Append(appendBlankSpaces(mobjCashOrderInfo.SecurityInfo.Token, 10))
                strSendOrder.Append(appendBlankSpaces("-1", 10))
            End If
            strSendOrder.Append(mstrMsgOrgTime)
            ''Purpose
            strSendOrder.Append(mstrPurpose)
            ' Edits carry the existing order ID; new orders leave this field empty but keep its
            ' delimiter.
            If mobjCashOrderInfo.Mode = MODES.Edit Then
                strSendOrder.Append(mobjCashOrderInfo.OrderId & "|")
            Else
                strSendOrder.Append("|")
            End If
            strSendOrder.Append("0|")
            strSendOrder.Append("0|")
            strSendOrder.Append("|")
            ' The message code is 2000 for Add and 2040 for any other mode.
            If mobjCashOrderInfo.Mode = MODES.Add Then
                strSendOrder.Append("2000|")
            Else
                strSendOrder.Append("2040|")
            End If
            strSendOrder.Append("0|0|0|")
            strSendOrder.Append(mobjCashOrderInfo.UserId & "|")
            ' INDIAINX and DGCX orders send the participant code; all other exchanges send the
            ' literal "S".
            If strSourceExchId = EX_INDIAINX_VALUE OrElse strSourceExchId = EX_DGCX_VALUE Then
                strSendOrder.Append(mobjCashOrderInfo.ParticipantCode & "|")
            Else
                strSendOrder.Append("S|")
            End If
            strSendOrder.Append("1|")
            '- order type
            If mobjCashOrderInfo.Mode = MODES.Add Then
                strSendOrder.Append("0|")
            Else
                strSendOrder.Append(mobjCashOrderInfo.OrderNumber & "|")
            End If
            strSendOrder.Append(mobjCashOrderInfo.OrderType & "|")
            ''Buy Sell Indicator
            If mobjCashOrderInfo.BuySellIndicator.ToUpper = BUY.ToUpper Then
                strSendOrder.Append(BUY_VALUE & "|")
            Else
                strSendOrder.Append(SELL_VALUE & "|")
            End If
            strSendOrder.Append(mobjCashOrderInfo.Volume & "|")
            strSendOrder.Append(mobjCashOrderInfo.VolumeRemaining & "|")
            strSendOrder.Append(mobjCashOrderInfo.DisclosedVolume & "|0|")
            strSendOrder.Append("0|0|")
            strSendOrder.Append(mobjCashOrderInfo.Price & "|")
            ' An empty trigger price is sent as "0". A Nothing trigger price throws here, and the
            ' catch turns that into False.
            If mobjCashOrderInfo.TriggerPrice.Length = 0 Then
                strSendOrder.Append("0|")
            Else
                strSendOrder.Append(mobjCashOrderInfo.TriggerPrice & "|")
            End If
            strSendOrder.Append("0|")
            strSendOrder.Append("0|0|0|")
            If Mode = MODES.Edit Then
                strSendOrder.Append(mobjCashOrderInfo.OrderRemarks & "|")
            Else
                strSendOrder.Append("0|")
            End If
            strSendOrder.Append("0|0|")
            ' Proprietary orders send "BROKER" in place of the client's back-office ID.
            If mobjCashOrderInfo.ProClientIndicator = True Then
                strSendOrder.Append("BROKER")
            Else
                strSendOrder.Append(mobjCashOrderInfo.BackOfficeId)
            End If
            strSendOrder.Append("|0|")
            ' Taken only for BSE equity (by the form's mintExchangeId and mintMarketId) when the
            ' order type is ORDER_TYPE_RL_VALUE and the price is blank or zero. A non-numeric
            ' price makes CDec throw, and the method returns False.
            If (mintExchangeId = CDbl(EX_BSE_VALUE) AndAlso mintMarketId = CDbl(MKT_EQUITY_VALUE)) AndAlso _
                Not (((mobjCashOrderInfo.Price.Trim.Length <> 0) AndAlso (CDec(mobjCashOrderInfo.Price) <> 0)) OrElse _
                mobjCashOrderInfo.OrderType <> ORDER_TYPE_RL_VALUE) Then
                ' Fallback order: trigger price, then the security's default protection percent
                ' (if default settings are on and it is a positive number), then the global
                ' default. Each is scaled by 100000000. For example, a defaultProtPer of "1.5"
                ' with no trigger sends 150000000. If none applies, the field is left empty.
                If Not String.IsNullOrWhiteSpace(mobjCashOrderInfo.TriggerPrice) Then
                    strSendOrder.Append(CDbl(mobjCashOrderInfo.TriggerPrice) * 100000000.0)
                ElseIf mobjCashOrderInfo.SecurityInfo.IsDefaultOrdSettings AndAlso IsNumeric(mobjCashOrderInfo.SecurityInfo.defaultProtPer) AndAlso CDbl(mobjCashOrderInfo.SecurityInfo.defaultProtPer) > 0 Then
                    strSendOrder.Append(CDbl(mobjCashOrderInfo.SecurityInfo.defaultProtPer) * 100000000.0)
                ElseIf glngDefaultProtectionPercentage > 0 Then
                    strSendOrder.Append(glngDefaultProtectionPercentage * 100000000.0)
                Else
                    strSendOrder.Append("")
                End If
            Else
                strSendOrder.Append("")
            End If
            strSendOrder.Append("|T|")
            strSendOrder.Append("0|0|||")
            strSendOrder.Append("|")
            If mobjCashOrderInfo.Mode = MODES.Add Then
                strSendOrder.Append("0|")
            Else
                strSendOrder.Append("|")
            End If
            ' This code pairs with the "BROKER" choice above: 2 for proprietary, 1 for client.
            If mobjCashOrderInfo.ProClientIndicator = True Then
                strSendOrder.Append("2|")
            Else
                strSendOrder.Append("1|")
            End If
            strSendOrder.Append("0|")
            ' Client category: INSTITUTION sends 90, SPLCLI sends 40, anything else sends 30.
            If mobjCashOrderInfo.InstitutionalClient = INSTITUTION Then
                strSendOrder.Append("90|")
            ElseIf mobjCashOrderInfo.InstitutionalClient = SPLCLI Then
                strSendOrder.Append("40|")
            Else
                strSendOrder.Append("30|")
            End If
            strSendOrder.Append("|||0|")

            'For Terminal Id
            strSendOrder.Append(mobjCashOrderInfo.AdminUsId & "|")

            If Mode = MODES.Edit Then
                strSendOrder.Append("|")
            Else
                strSendOrder.Append(mobjCashOrderInfo.OrderRemarks & "^|")
            End If

            strSendOrder.Append("0|0|||0|0|")

            ' The timestamp uses the default DateTime.ToString format of the current culture.
            strSendOrder.Append(gobjUtilityLoginDetails.UserId & "|" & System.DateTime.Now & "|||")


            strSendOrder.Append(mobjCashOrderInfo.OrderType & "|")
            strSendOrder.Append("|")

            ' The delivery flag comes straight from the form's checkbox, not from
            ' mobjCashOrderInfo.
            If chkDelivery.Checked = True Then
                strSendOrder.Append("Y|")
            Else
                strSendOrder.Append("N|")
            End If

            strSendOrder.Append("|")
            ' Edits echo back the order's RowState; new orders send 0.
            If mobjCashOrderInfo.Mode = MODES.Edit Then
                strSendOrder.Append(mobjCashOrderInfo.RowState & "|")
            Else
                strSendOrder.Append("0|")
            End If

            ' The default sets AON to 1 for IOC order types. DGCX inverts this (IOC gives 0,
            ' anything else gives 1). BSE outside the currency market ignores the order type and
            ' follows the ImmediateOrCancel flag.
            Dim strAON As String = "0"
            If mobjCashOrderInfo.OrderType.Trim.ToUpper = PARAMORDERIOC Then
                strAON = "1"
            End If

            If strSourceExchId = EX_DGCX_VALUE Then
                If mobjCashOrderInfo.OrderType.Trim.ToUpper = PARAMORDERIOC Then
                    strAON = "0"
                Else
                    strAON = "1"
                End If
            ElseIf strSourceExchId = EX_BSE_VALUE AndAlso Not strMktId = MKT_CURRENCY_VALUE Then
                If mobjCashOrderInfo.ImmediateOrCancel Then
                    strAON = "1"
                Else
                    strAON = "0"
                End If
            End If

            ''-- AON
            strSendOrder.Append(strAON & "|")
            strSendOrder.Append("|")

            strSendOrder.Append("N|")
            strSendOrder.Append("0|")
            strSendOrder.Append(mobjCashOrderInfo.LTP & "|")
            ' The login key closes the message with no trailing delimiter.
            strSendOrder.Append(gobjUtilityLoginDetails.LoginKeyValue)
            ' SetRetainClient runs before the connection check, so it runs even when the order is
            ' not sent.
            SetRetainClient()
            If Not gobjInteractiveSocket Is Nothing AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then
                gobjInteractiveSocket.send(strSendOrder.ToString, True)
                Logger.WriteLog("Order Sent Frm EXE : " & System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fffff"))
                ' The builder is cleared only after a successful send.
                strSendOrder.Length = 0
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function getGTD() As String
        Dim strGTD As String
        Dim strRetention As String
        ' Outside NSE, the starting values come from the order's retention status and GTC setting;
        ' for NSE the two strings start unassigned.
        If gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) <> EX_NSE_VALUE Then
            strGTD = mobjDerOrderInfo.OrderRetentionStatus
            strRetention = mobjDerOrderInfo.GoodTillCancel
        End If
        ' For the listed exchanges both values reset to "0" and are then chosen by the GTC kind,
        ' compared trimmed and without case. An empty GTC leaves both at "0".
        If gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_NCDEX_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_NMCE_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_INDIAINX_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_DGCX_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_BSE_VALUE OrElse _
            gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = gobjUtilityEMS.GetExchangeId(EX_USE) Then
            strGTD = 0
            strRetention = 0
            If mobjDerOrderInfo.GoodTillCancel.Trim = "" Then 'No value should be given if the GTC is nothing
            ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = GOOD_TILL_DAYS.ToUpper Then
                strGTD = mobjDerOrderInfo.GoodTillDate.Trim
                strRetention = 0
            ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = GOOD_TILL_DATE.ToUpper Then
                strGTD = mobjDerOrderInfo.GoodTillDate.Trim
                strRetention = 0
            ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = GOOD_TILL_CANCEL.ToUpper Then
                ' A GTC order on NMCE, INDIAINX, DGCX, BSE or EX_USE gets GTD "-1" with retention
                ' "1". Among the exchanges listed above, only NCDEX reaches the Else branch, which
                ' sets retention "1" and leaves GTD at "0".
                If gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_NMCE_VALUE OrElse _
                    gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_INDIAINX_VALUE OrElse _
                    gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_DGCX_VALUE OrElse _
                    gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = EX_BSE_VALUE OrElse _
                    gobjUtilityEMS.GetExchangeId(mobjDerOrderInfo.Exchange) = gobjUtilityEMS.GetExchangeId(EX_USE) Then
                    strGTD = -1
                    strRetention = "1"
                Else
                    strRetention = 0
                    strRetention = "1"
                End If
            ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = GOOD_FOR_A_DAY.ToUpper Then
                strGTD = mobjDerOrderInfo.GoodTillDate.Trim
                strRetention = "0"
            ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = EOSESS.ToUpper Then
                strGTD = "1"
                strRetention = "0"
            End If
        End If
        Return ""
    End Function

    Private Function getGTDCash() As String

    End Function
#End Region

End Class
