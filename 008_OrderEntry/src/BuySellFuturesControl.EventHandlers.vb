' Event handlers for the futures buy/sell entry control: arrow-key stepping of price and quantity
' boxes, cleanup of typed quantities, a disclosed quantity worked out from a percentage,
' back-office id and pro-client switching, and a cap on the trigger price. The price and volume
' key handlers reload mobjOrderEntry.ContractInfo in the same way when its symbol no longer
' matches the selector. They call SetScriptInfoDetails first. If that yields no contract,
' Simulation mode looks one up by exchange, and every other mode drops the key. The contract's
' tick size and board lot then set the step sizes. In OrderConversion mode, quantity and
' back-office id changes go out as events and come back in through ReceiveQuantityChange and
' ReceiveBackOfficeIdChange.
Imports Utilities
Imports CommonFunctionsNet
Imports Constants
Imports Utilities.Utility
Imports DataFixer
Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

    ''' <summary>
    ''' Serves both the price and trigger price boxes. Up and Down move by one tick, and Ctrl+Up and
    ''' Ctrl+Down move by four. Any exception is swallowed, so non-numeric text leaves the key with
    ''' no effect.
    ''' </summary>
    Private Sub txtPrice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPrice.KeyDown, txtTriggerPrice.KeyDown
        Try
            Dim dblTickSize As Double = 0.0
            Dim dblPrice As Double = 0.0
            Dim intRow As Integer
            Dim blnSetPrice As Boolean = False
            Dim blnItpPrice As Boolean = False
            Dim blnSendPrice As Boolean = False
            Dim txtControl As TextBox
            Dim udtContractforSpreadCheck As ContractBase


            txtControl = CType(sender, TextBox)

            ' The cached contract is reused only when its symbol matches the selector's symbol,
            ' trimmed and compared without case.
            If (Not mobjOrderEntry.ContractInfo Is Nothing AndAlso mobjOrderEntry.ContractInfo.Symbol.Trim.ToUpper = Me.ctlContractSelector.Symbol.Trim.ToUpper) Then

                'to change key board strokes for increasing the price incase of spread contracts
                If (mobjOrderEntry.ContractInfo.IsSpreadContract AndAlso (e.KeyCode = Keys.Subtract OrElse e.KeyCode = Keys.Add)) Then
                    e.Handled = True
                End If


                If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_CURRENCY_VALUE OrElse _
                (mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE AndAlso mobjOrderEntry.DecimalLocator > MKT_DERIVATIVE_VALUE) OrElse _
                mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_ITP_VALUE Then
                    ' Currency, ITP and commodities with a DecimalLocator above
                    ' MKT_DERIVATIVE_VALUE scale TickSize by 10000, and other markets by 100. A
                    ' TickSize of 25 gives 0.0025 in the first group and 0.25 in the second.
                    dblTickSize = Double.Parse(mobjOrderEntry.ContractInfo.TickSize.ToString()) / 10000
                Else
                    dblTickSize = Double.Parse(mobjOrderEntry.ContractInfo.TickSize.ToString()) / 100
                End If
                ' blnItpPrice is False on every path, so the later tests on it reduce to their
                ' other conditions.
                blnItpPrice = False

            Else
                ' The selected symbol differs from the cached contract, so contract details are
                ' reloaded before any step is worked out.
                mobjOrderEntry.SetScriptInfoDetails()
                If (mobjOrderEntry.ContractInfo Is Nothing) Then
                    If (mobjOrderEntry.Mode = EMode.Simulation) Then
                        If (mobjOrderEntry.ContractInfo Is Nothing) Then
                            ' If the contract is still missing in Simulation mode, one is looked
                            ' up from the selector by exchange id. In any other mode the key is
                            ' left alone.
                            udtContractforSpreadCheck = GetContractBasedOnExchange(Me.ctlContractSelector, gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange))
                            mobjOrderEntry.ContractInfo = udtContractforSpreadCheck
                        End If
                    Else
                        Exit Sub
                    End If
                End If

                'spread instrument keyboard changes
                If (mobjOrderEntry.ContractInfo.IsSpreadContract AndAlso (e.KeyCode = Keys.Subtract OrElse e.KeyCode = Keys.Add)) Then
                    e.Handled = True
                End If

                If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_CURRENCY_VALUE OrElse (mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE AndAlso mobjOrderEntry.DecimalLocator > MKT_DERIVATIVE_VALUE) OrElse mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_ITP_VALUE Then
                    dblTickSize = Double.Parse(mobjOrderEntry.ContractInfo.TickSize.ToString()) / 10000
                Else
                    dblTickSize = Double.Parse(mobjOrderEntry.ContractInfo.TickSize.ToString()) / 100
                End If
            End If

            ' An empty box or a lone "/" counts as zero, so Up steps from zero.
            If txtControl.Text.Trim.Length = 0 OrElse txtControl.Text.Trim = "/" Then
                dblPrice = 0
            Else
                dblPrice = CDbl(txtControl.Text)
            End If

            'validate whole num part of the price entered.
            If Not Math.Abs(dblPrice) = dblPrice Then
                blnSendPrice = False
            End If

            If dblTickSize > 0 AndAlso e.KeyCode = Keys.Down AndAlso (e.Modifiers = Keys.Control OrElse e.Modifiers = Keys.ControlKey) Then

                ' A price equal to exactly one tick is not stepped down. Symbols longer than six
                ' characters may drop to zero or below. Shorter ones move only when the result
                ' stays positive. With a tick of 0.05 and a price of 0.15, a short symbol stays at
                ' 0.15 and a long symbol becomes -0.05.
                If dblPrice <> dblTickSize OrElse blnItpPrice = True Then
                    If Me.ctlContractSelector.Symbol.Length > 6 Then
                        txtControl.Text = dblPrice - (dblTickSize * 4)
                    ElseIf dblPrice - (dblTickSize * 4) > 0 Then
                        txtControl.Text = dblPrice - (dblTickSize * 4)
                    End If
                    blnSetPrice = True
                End If

                ' A negative result, such as the -0.05 of a long symbol, is reset to 0.
                If blnItpPrice = False Then
                    If CDbl(txtControl.Text.Trim) < 0 Then
                        txtControl.Text = "0"
                    End If
                End If

            ElseIf dblTickSize > 0 AndAlso e.KeyCode = Keys.Up AndAlso (e.Modifiers = Keys.Control OrElse e.Modifiers = Keys.ControlKey) Then
                ' Ctrl+Up adds four ticks and has no upper limit.
                txtControl.Text = dblPrice + (dblTickSize * 4)
                blnSetPrice = True


            ElseIf dblTickSize > 0 AndAlso e.KeyCode = Keys.Down Then
                ' For INDIAINX commodity symbols ending in "CFS", Down always subtracts one tick
                ' and may go below zero. A symbol shorter than three characters makes Substring
                ' throw, and the Catch drops the key.
                If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE AndAlso mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_INDIAINX_VALUE _
                    AndAlso Me.ctlContractSelector.Symbol.Substring(Me.ctlContractSelector.Symbol.Length - 3) = "CFS" Then
                    txtControl.Text = dblPrice - (dblTickSize)
                ElseIf dblPrice <> dblTickSize OrElse blnItpPrice = True OrElse mobjOrderEntry.ContractInfo.IsSpreadContract Then
                    If Me.ctlContractSelector.Symbol.Length > 6 Then
                        txtControl.Text = dblPrice - (dblTickSize)
                    ElseIf dblPrice - (dblTickSize) > 0 Then
                        txtControl.Text = dblPrice - (dblTickSize)
                    End If
                    blnSetPrice = True
                ElseIf mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE AndAlso mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_INDIAINX_VALUE Then
                    txtControl.Text = dblPrice - (dblTickSize)
                    blnSetPrice = True
                End If
                ' Negative results are reset to 0, except for CFS symbols and spread contracts,
                ' which keep negative prices.
                If blnItpPrice = False Then
                    If CDbl(txtControl.Text.Trim) < 0 Then
                        If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE AndAlso mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_INDIAINX_VALUE _
                            AndAlso Me.ctlContractSelector.Symbol.Substring(Me.ctlContractSelector.Symbol.Length - 3) = "CFS" Then
                            'do nothing
                        ElseIf Not mobjOrderEntry.ContractInfo.IsSpreadContract Then
                            txtControl.Text = "0"
                        End If
                    End If
                End If

            ElseIf dblTickSize > 0 AndAlso e.KeyCode = Keys.Up Then
                ' Up adds one tick and has no upper limit.
                txtControl.Text = dblPrice + dblTickSize
                blnSetPrice = True
            End If

            ' After a step, currency prices and high-decimal commodity prices are snapped to a
            ' tick multiple and padded to four decimals. ITP and other markets keep the raw sum,
            ' and zero is left as it is.
            If Not String.IsNullOrWhiteSpace(txtControl.Text) Then
                If CDbl(txtControl.Text.Trim) = 0 Then
                    'do nothing
                ElseIf blnSetPrice = True AndAlso (mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_CURRENCY_VALUE OrElse _
                (mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE AndAlso mobjOrderEntry.DecimalLocator > MKT_DERIVATIVE_VALUE)) Then
                    ' Example with a tick of 0.0025 and text of 1.2349: 1.2349 / 0.0025 = 493.96,
                    ' which rounds to 494, and 494 × 0.0025 = 1.235.
                    txtControl.Text = Math.Round(Math.Round(CDbl(txtControl.Text) / dblTickSize, MidpointRounding.AwayFromZero) * dblTickSize, 4)
                    ' The padding relies on "." as the decimal separator in the text. 1.235 has
                    ' three decimals, so it becomes "1.2350".
                    If txtControl.Text.IndexOf(".") > 0 Then
                        If txtControl.Text.Trim.Split(".")(1).Length = 3 Then
                            txtControl.Text = txtControl.Text & "0"
                        End If
                        If txtControl.Text.Trim.Split(".")(1).Length = 2 Then
                            txtControl.Text = txtControl.Text & "00"
                        End If
                        If txtControl.Text.Trim.Split(".")(1).Length = 1 Then
                            txtControl.Text = txtControl.Text & "000"
                        End If
                    Else
                        ' A whole result such as 2 becomes "2.0000".
                        txtControl.Text = txtControl.Text & ".0000"
                    End If
                Else
                    'do nothing
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Serves both the volume and disclosed volume boxes. The step is the contract's board lot,
    ''' except in the cases forced to 1 below. Exceptions are swallowed.
    ''' </summary>
    Private Sub txtVolume_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVolume.KeyDown, txtDisclosedVolume.KeyDown
        Try
            Dim intVolume As Long = 0
            Dim txtControl As TextBox
            Dim udtContractforSpreadCheck As ContractBase

            txtControl = CType(sender, TextBox)

            If (Not mobjOrderEntry.ContractInfo Is Nothing AndAlso mobjOrderEntry.ContractInfo.Symbol.Trim.ToUpper = Me.ctlContractSelector.Symbol.Trim.ToUpper) Then
                ' The board lot of the cached contract is used when its symbol still matches the
                ' selector.
                intVolume = mobjOrderEntry.ContractInfo.BoardLotQuantity
            Else
                mobjOrderEntry.SetScriptInfoDetails()
                If (mobjOrderEntry.ContractInfo Is Nothing) Then
                    If (mobjOrderEntry.Mode = EMode.Simulation) Then
                        If (mobjOrderEntry.ContractInfo Is Nothing) Then
                            udtContractforSpreadCheck = GetContractBasedOnExchange(Me.ctlContractSelector, gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange))
                            mobjOrderEntry.ContractInfo = udtContractforSpreadCheck
                        End If
                    Else
                        Exit Sub
                    End If
                End If
                intVolume = mobjOrderEntry.ContractInfo.BoardLotQuantity
            End If

            ' Currency on INDIAINX, DGCX, NSE, BSE or the EX_USE exchange, and INDIAINX
            ' commodities, step by 1 instead of the board lot. The exchange is read from
            ' cboExchange, while the market comes from the order entry object.
            If ((mobjBusinessLogic.EMS.GetExchangeId(cboExchange.text) = EX_INDIAINX_VALUE OrElse (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.text) = EX_DGCX_VALUE) OrElse
                (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.text) = EX_NSE_VALUE) OrElse (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.text) = EX_BSE_VALUE) OrElse
                (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.text) = gobjUtilityEMS.GetExchangeId(EX_USE))) AndAlso (mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_CURRENCY_VALUE)) OrElse
                (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.text) = EX_INDIAINX_VALUE AndAlso mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market) = MKT_COMMODITIES_VALUE) Then
                intVolume = 1
            End If

            If e.KeyCode = Windows.Forms.Keys.Down Then

                If txtControl.Text.Trim.Length > 0 Then
                    If Not CInt(txtControl.Text) = intVolume Then
                        ' Steps down to the next lower board-lot multiple. With a lot of 50, 120
                        ' and 150 both give 100. A value equal to one lot is left unchanged.
                        txtControl.Text = CInt(Math.Ceiling(CInt(txtControl.Text) / intVolume) - 1) * intVolume
                    End If

                    ' A step that lands at or below zero resets to one lot. With a lot of 50, 10
                    ' gives 0, so the field is reset to 50.
                    If CInt(txtControl.Text) <= 0 Then
                        txtControl.Text = intVolume
                    End If
                End If

            ElseIf e.KeyCode = Windows.Forms.Keys.Up Then
                ' Steps up to the next higher board-lot multiple. With a lot of 50, 120 gives
                ' 150. An empty field makes CInt throw, and the Catch swallows it, so Up does
                ' nothing there.
                txtControl.Text = CInt(Math.Floor(CInt(txtControl.Text) / intVolume) + 1) * intVolume
            End If

        Catch ex As Exception

        End Try


    End Sub

    'to key in vol % at the time of key up
    Private Sub txtVolume_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVolume.KeyUp
        ' Runs on every key release, arrow steps included, so the disclosed quantity follows each
        ' volume change while gblnUseDefaultDQPercent is set. It overwrites any disclosed quantity
        ' that was typed.
        Dim lngDisclosedVolume As Long
        If (gblnUseDefaultDQPercent = True) Then
            If IsNumeric(txtVolume.Text.Trim) AndAlso CLng(txtVolume.Text.Trim) > 0 Then
                lngDisclosedVolume = CLng(txtVolume.Text.Trim)
                ' "/" divides as a floating-point number, so 10 gives 0.1. A volume of 255 at 10%
                ' gives 25.5, which rounds up to 26.
                txtDisclosedVolume.Text = Math.Ceiling(lngDisclosedVolume * (CDbl(glngDQPercentage / 100)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes "." and "-" from either quantity box. Any piece that IsNumeric rejects is dropped.
    ''' "12.5" becomes "125", "-40" becomes "40" and "1a2" becomes empty. Writing the same text back
    ''' does not raise TextChanged again, so the cleanup settles after one pass.
    ''' </summary>
    Private Sub Quantity_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVolume.TextChanged, txtDisclosedVolume.TextChanged
        Dim chrSeparators() As Char = {"."c, "-"c}
        Dim strTempBuffer As New System.Text.StringBuilder("")
        Dim txtQuantity As TextBox
        Dim strQuantityText As String()
        Dim intIndex As Integer
        Dim longUpperBound As Integer

        txtQuantity = CType(sender, System.Windows.Forms.TextBox)

        strQuantityText = txtQuantity.Text.Split(chrSeparators)

        longUpperBound = strQuantityText.Length - 1
        For intIndex = 0 To longUpperBound
            If IsNumeric(strQuantityText(intIndex)) Then
                strTempBuffer.Append(strQuantityText(intIndex))
            End If
        Next
        txtQuantity.Text = strTempBuffer.ToString()
    End Sub

    Private Sub ctlContractSelector_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlContractSelector.SizeChanged

        ' Keeps the panel two pixels wider than the contract selector whenever the selector
        ' resizes.
        Me.pnlContractSelector.Width = Me.ctlContractSelector.Width + 2

    End Sub

    Private Sub mntBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetBuySellIndicator(BUY)
    End Sub

    Private Sub mntSell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetBuySellIndicator(SELL)
    End Sub

    Private Sub mnuOrderEntry_Popup(ByVal sender As Object, ByVal e As System.EventArgs)
        If mobjOrderEntry.Mode = EMode.Simulation Then
            Exit Sub
        End If
        If mobjOrderEntry.Mode = EMode.Update Then

        End If
    End Sub

    Private Sub cboDMABrokers_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDMABrokers.LostFocus
        ' Leaving the broker list starts a user search in the back-office control.
        Me.ctlBackOfficeId.SearchUser()
    End Sub

    Private Sub cboDMABrokers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDMABrokers.SelectedIndexChanged
        ' Choosing a broker passes it to the back-office control and clears the id shown there, so
        ' an id from another broker does not carry over.
        If Me.cboDMABrokers.SelectedIndex > -1 Then
            Me.ctlBackOfficeId.CurrentDMA_Broker = Me.cboDMABrokers.Text
            Me.ctlBackOfficeId.SetTxtBackOfficeId = ""
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Applies an id sent from outside. It does nothing while this control is raising its own
    ''' change, or when the id is already the current one, so the two sides do not echo the same
    ''' change back and forth.
    ''' </summary>
    Public Sub ReceiveBackOfficeIdChange(ByVal pstrBackOfficeId As String) Implements IBuySellControl.ReceiveBackOfficeIdChange
        If Not mblnBackOfficeIDChanged Then
            If (Not pstrBackOfficeId = Me.ctlBackOfficeId.SubUserBackOfficeId) Then
                Me.ctlBackOfficeId.SetTxtBackOfficeId = pstrBackOfficeId
            End If
        End If
    End Sub

    ''' <summary>
    ''' In OrderConversion mode the flag is set around the raise, so an id echoed back into
    ''' ReceiveBackOfficeIdChange during the event is ignored. The participant code and the retained
    ''' client are then updated in every mode.
    ''' </summary>
    Private Sub ctlBackOfficeId_BackOfficeIdChanged() Handles ctlBackOfficeId.BackOfficeIdChanged
        If mobjOrderEntry.Mode = EMode.OrderConversion Then

            mblnBackOfficeIDChanged = True
            RaiseEvent BackOfficeIdChanged(Me, Me.ctlBackOfficeId.SubUserBackOfficeId)
            mblnBackOfficeIDChanged = False

        End If

        SetParticipantCodeOnBackOfficeIDChanged()

        ' With client retention on and the box checked, a non-blank sub-user detail is kept for
        ' the next order.
        If RETAIN_CLIENT AndAlso Me.chkRetainClient.Checked Then
            If Not String.IsNullOrWhiteSpace(Me.ctlBackOfficeId.SubUserDetail) Then
                BACKOFFICE_ID_OF_PREVIOUS_ORDER = Me.ctlBackOfficeId.SubUserDetail
            End If

        End If
    End Sub

    Private Sub SetParticipantCodeOnBackOfficeIDChanged()
        ' A blank or missing participant code on the sub-user clears the box, so a code from a
        ' previous client is not left behind.
        If Me.ctlBackOfficeId.SubUserParticipantCode IsNot Nothing AndAlso Me.ctlBackOfficeId.SubUserParticipantCode.Trim().Length > 0 Then
            Me.txtParticipantCode.Text = Me.ctlBackOfficeId.SubUserParticipantCode
        Else
            Me.txtParticipantCode.Text = ""
        End If
    End Sub

    Public Sub ReceiveQuantityChange(ByVal pstrQuantity As String) Implements IBuySellControl.ReceiveQuantityChange
        ' Assigning the text fires the TextChanged handlers when the value differs. These include
        ' the quantity cleanup and, in OrderConversion mode, QuantityChanged.
        Me.txtVolume.Text = pstrQuantity
    End Sub

    Private Sub txtVolume_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVolume.TextChanged
        'send an event to the market watch for updating the volume for current order row
        If mobjOrderEntry.Mode = EMode.OrderConversion Then
            RaiseEvent QuantityChanged(Me, Me.txtVolume.Text)
        End If

    End Sub

    Private Sub Buttons_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkProClient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProClient.CheckedChanged
        ' Skipped while the controls are being cleared, so a reset does not switch the client
        ' fields.
        If Not mblnClearingControls Then
            If Me.chkProClient.Checked = True Then
                Me.cboClientType.Text = ""
                Me.cboClientType.Enabled = False
                Me.chkRetainClient.Checked = False
                ' Keeps the entered id so it can be restored when the pro-client box is
                ' unchecked.
                mstrTempBackOfficeId = Me.ctlBackOfficeId.SubUserDetail
                ' Pro-client orders use the broker's own id and lock the client entry. The
                ' participant code stays editable except on NSE.
                Me.ctlBackOfficeId.SetBackOfficeText = BROKER_ID
                Me.ctlBackOfficeId.Enabled = False
                If gobjUtilityEMS.GetExchangeId(Me.cboExchange.Text) = EX_NSE_VALUE Then
                    Me.txtParticipantCode.Enabled = False
                Else
                    Me.txtParticipantCode.Enabled = True
                End If
            Else
                ' The id saved when the box was checked is restored once, then the saved value is
                ' emptied.
                If mstrTempBackOfficeId IsNot Nothing AndAlso mstrTempBackOfficeId.Trim().Length > 0 Then
                    Me.ctlBackOfficeId.SetTxtBackOfficeId = mstrTempBackOfficeId
                    mstrTempBackOfficeId = ""
                End If
                ' If the broker id is still shown, for example because nothing was saved, it is
                ' cleared so the user enters a client.
                If Me.ctlBackOfficeId.SubUserBackOfficeId.Trim.ToUpper = BROKER_ID OrElse Me.ctlBackOfficeId.Text.Trim.ToUpper = BROKER_ID Then
                    Me.ctlBackOfficeId.SetTxtBackOfficeId = ""
                End If
                Me.ctlBackOfficeId.Enabled = True
                Me.ctlBackOfficeId.ResetControlDisplay = True
                Me.txtParticipantCode.Enabled = True
                ' DGCX keeps the client type disabled even for non-pro orders.
                If gobjUtilityEMS.GetExchangeId(Me.cboExchange.Text) = EX_DGCX_VALUE Then
                    Me.cboClientType.Enabled = False
                Else
                    Me.cboClientType.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On BSE or the EX_USE exchange, with a blank or RL book type, a digit is refused when it
    ''' would push the trigger price above 100. The check only applies once the box already holds a
    ''' number.
    ''' </summary>
    Private Sub txtTriggerPrice_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtTriggerPrice.KeyPress
        'Trigger price must be smaller than 4 digit
        If (gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = gobjUtilityEMS.GetExchangeId(EX_USE)) _
        AndAlso (Me.cboBookType.Text.Trim.Length = 0 OrElse Me.cboBookType.Text = ORDER_TYPE_RL) _
        AndAlso (txtTriggerPrice.Text.Trim.Length > 0 AndAlso IsNumeric(txtTriggerPrice.Text) AndAlso IsNumeric(e.KeyChar)) Then
            ' The typed digit is tested as if appended at the end of the text, whatever the caret
            ' position. Typing "1" after "10" gives 101 and is refused, while "0" gives 100 and is
            ' accepted.
            If (CLng(txtTriggerPrice.Text) < 0 OrElse CLng(txtTriggerPrice.Text & e.KeyChar) > 100) Then
                e.Handled = True
            End If
        End If
    End Sub
End Class
