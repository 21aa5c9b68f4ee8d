' Steps quantities and prices with the arrow keys, keeps quantity boxes to digits only, fills in
' the disclosed quantity, and filters keystrokes in the trigger price box of the fast order entry
' form. Quantity steps snap to multiples of the board lot in mlngBoardLotQuantity. Price steps
' come from the tick size in mdblTickSize, divided by 10000 for currency and commodity markets and
' by 100 elsewhere. Every handler branches on the shared exchange id, market id, symbol and spread
' flag. Both key-down handlers catch every exception and only log it, so bad input leaves the box
' as it was when the failure happened.
Imports System.Text
Imports Constants.General
Imports Infrastructure

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

#Region "Controls' Events"

    ''' <summary>
    ''' Moves the volume or disclosed volume box to the next lower or higher multiple of the board
    ''' lot on Down or Up.
    ''' </summary>
    Private Sub txtVolume_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDisclosedVolume.KeyDown, txtVolume.KeyDown
        Try
            Dim objTextBox As TextBox
            objTextBox = CType(sender, TextBox)

            ' AndAlso binds tighter than OrElse, so the lot is forced to 1 for currency on any of
            ' the five listed exchanges, and for commodities only on INDIAINX.
            If (mintExchangeId = EX_INDIAINX_VALUE OrElse mintExchangeId = EX_DGCX_VALUE OrElse mintExchangeId = EX_NSE_VALUE OrElse mintExchangeId = EX_BSE_VALUE OrElse mintExchangeId = EX_USE_VALUE) AndAlso mintMarketId = MKT_CURRENCY_VALUE OrElse (mintExchangeId = EX_INDIAINX_VALUE AndAlso mintMarketId = MKT_COMMODITIES_VALUE) Then mlngBoardLotQuantity = 1

            ' With a lot of 50, Up on 120 gives Floor(2.4)+1 = 3, so 150. Up on an empty box makes
            ' CInt throw, and the Catch logs it.
            If e.KeyCode = Keys.Down Then
                'Down key was pressed
                If objTextBox.Text.Trim.Length > 0 Then
                    ' A value already equal to one lot is left alone, so Down never goes below one
                    ' lot.
                    If Not (CInt(objTextBox.Text) = mlngBoardLotQuantity) Then
                        ' Rounding up before subtracting one lot also snaps values that are not
                        ' multiples. With a lot of 50, 120 gives Ceiling(2.4)-1 = 2, so 100, and
                        ' 100 gives 50. Zero gives -50, which the following check resets to 50.
                        objTextBox.Text = CInt(Math.Ceiling(CInt(objTextBox.Text) / mlngBoardLotQuantity) - 1) * mlngBoardLotQuantity
                    End If

                    'Handle zero or negative
                    If CInt(objTextBox.Text) <= 0 Then objTextBox.Text = mlngBoardLotQuantity
                End If

            ElseIf e.KeyCode = Keys.Up Then
                'Up key was pressed
                objTextBox.Text = CInt(Math.Floor(CInt(objTextBox.Text) / mlngBoardLotQuantity) + 1) * mlngBoardLotQuantity
            End If

        Catch ex As Exception
            Logger.WriteLog("Fast OrderEntry txtVolume_KeyDown" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the default disclosed-quantity percentage is on, the disclosed volume is recomputed
    ''' after every key released in the volume box.
    ''' </summary>
    Private Sub txtVolume_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVolume.KeyUp
        If gblnUseDefaultDQPercent Then
            If IsNumeric(txtVolume.Text.Trim) AndAlso CLng(txtVolume.Text.Trim) > 0 Then
                Dim lngQuantity As Long = CLng(txtVolume.Text.Trim)
                ' This rounds up, so a quantity of 75 at 10 percent gives Ceiling(7.5) = 8.
                txtDisclosedVolume.Text = Math.Ceiling(lngQuantity * (glngDQPercentage / 100))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every dot and minus sign and drops any piece that is not numeric, so both quantity
    ''' boxes hold only whole unsigned numbers.
    ''' </summary>
    Private Sub Quantity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDisclosedVolume.TextChanged, txtVolume.TextChanged
        Dim chrSeparator() As Char = New Char() {"."c, "-"c}
        Dim objSB As StringBuilder
        Dim objTextbox As TextBox
        Dim strNumericArray() As String
        Dim intCount As Integer
        objSB = New StringBuilder()
        objSB.Append(String.Empty)
        objTextbox = CType(sender, TextBox)
        ' "12.5" splits into "12" and "5" and becomes "125". "-40" becomes "40". "1a" is dropped
        ' entirely and leaves the box empty.
        strNumericArray = objTextbox.Text.Split(chrSeparator)
        For intCount = 0 To strNumericArray.Length - 1
            If IsNumeric(strNumericArray(intCount)) Then
                objSB.Append(strNumericArray(intCount))
            End If
        Next

        ' Assigning Text raises this handler again, but the cleaned text is already free of
        ' separators, so the second pass gives the same result.
        objTextbox.Text = objSB.ToString()
    End Sub

    ''' <summary>
    ''' For currency prices longer than five characters, only the last gintHighlightedDecInMBPMW
    ''' characters are selected so the trailing decimals can be overtyped. In every other case the
    ''' whole price is selected.
    ''' </summary>
    Private Sub txtPrice_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrice.GotFocus
        If mintMarketId = MKT_CURRENCY_VALUE Then
            If Me.txtPrice.Text.Length > 5 Then
                If Me.txtPrice.Text.Length > 5 AndAlso gintHighlightedDecInMBPMW > 0 AndAlso Me.txtPrice.Text.Length >= gintHighlightedDecInMBPMW Then
                    ' For "83.2500" with the setting at 2, selection starts at 5 and covers the
                    ' final "00".
                    Me.txtPrice.Select(Me.txtPrice.Text.Length - gintHighlightedDecInMBPMW, gintHighlightedDecInMBPMW)
                Else
                    Me.txtPrice.SelectAll()
                End If
            Else
                Me.txtPrice.SelectAll()
            End If
        Else
            Me.txtPrice.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Steps the price or trigger price by one tick on Up or Down, or by four ticks with Ctrl held.
    ''' It then clamps negatives where needed and snaps the result to a tick multiple with a fixed
    ''' number of decimals.
    ''' </summary>
    Private Sub txtPrice_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPrice.KeyDown, txtTriggerPrice.KeyDown
        Try
            Dim dblChange, dblPrice As Double
            Dim blnIsKeyUp, blnIsFractional, blnIsNegative As Boolean
            Dim objTextBox As TextBox

            dblChange = 0.0
            dblPrice = 0.0
            blnIsKeyUp = False
            blnIsFractional = False
            blnIsNegative = False

            objTextBox = CType(sender, TextBox)
            ' For spread contracts the numeric keypad plus and minus keys are marked handled here.
            If (IsSpreadContract AndAlso (e.KeyCode = Keys.Subtract OrElse e.KeyCode = Keys.Add)) Then
                e.Handled = True
            End If

            ' Handling Fractional Price
            If mintMarketId = MKT_CURRENCY_VALUE OrElse mintMarketId = MKT_COMMODITIES_VALUE Then
                ' A tick size of 25 becomes 0.0025 here, and 0.25 in the other branch. blnIsKeyUp
                ' marks these fractional markets for the later checks.
                dblChange = Double.Parse(mdblTickSize) / 10000
                blnIsKeyUp = True
            Else
                dblChange = Double.Parse(mdblTickSize) / 100
            End If

            ' Empty, "/" or non-numeric text is stepped from zero.
            If (objTextBox.Text.Trim.Length = 0 OrElse objTextBox.Text.Trim = "/" OrElse Not IsNumeric(objTextBox.Text)) Then
                dblPrice = 0.0
            Else
                dblPrice = CDbl(objTextBox.Text)
            End If

            If Not Math.Abs(dblPrice) = dblPrice Then 'True for a Negative Number
                blnIsNegative = True
            End If

            ' The Ctrl cases come before the plain arrow cases, because the plain conditions would
            ' also match when Ctrl is held.
            If dblChange > 0 AndAlso e.KeyCode = Keys.Down AndAlso (e.Modifiers = Keys.Control OrElse e.Modifiers = Keys.ControlKey) Then
                ' Reduce the price on down arrow key with ctrl key
                If dblPrice <> dblChange OrElse blnIsKeyUp Then
                    ' Symbols longer than six characters may go to zero or below. Shorter symbols
                    ' only step down if the result stays positive.
                    If mstrSymbol.Length > 6 Then
                        objTextBox.Text = dblPrice - (dblChange * 4)
                    ElseIf dblPrice - (dblChange * 4) > 0 Then
                        objTextBox.Text = dblPrice - (dblChange * 4)
                    End If
                    blnIsFractional = True
                End If
            ElseIf dblChange > 0 AndAlso e.KeyCode = Keys.Up AndAlso (e.Modifiers = Keys.Control OrElse e.Modifiers = Keys.ControlKey) Then
                objTextBox.Text = dblPrice + (dblChange * 4)
                blnIsFractional = True
            ElseIf dblChange > 0 AndAlso e.KeyCode = Keys.Down Then
                ' BSE derivative symbols ending in "CFS" step down only when longer than six
                ' characters. A symbol shorter than three characters makes Substring throw, which
                ' the Catch logs.
                If mintMarketId = MKT_DERIVATIVE_VALUE AndAlso mintExchangeId = EX_BSE_VALUE AndAlso mstrSymbol.Substring(mstrSymbol.Length - 3) = "CFS" Then
                    If mstrSymbol.Length > 6 Then
                        objTextBox.Text = dblPrice - dblChange
                    End If
                ElseIf mintMarketId = MKT_CURRENCY_VALUE AndAlso mintExchangeId = EX_BSE_VALUE Then 'changes for BSE currency symbol
                    objTextBox.Text = dblPrice - dblChange
                    blnIsFractional = True
                ElseIf dblPrice <> dblChange OrElse blnIsKeyUp OrElse IsSpreadContract Then
                    If mstrSymbol.Length > 6 Then
                        objTextBox.Text = dblPrice - dblChange
                    ElseIf dblPrice - dblChange > 0 Then
                        objTextBox.Text = dblPrice - dblChange
                    End If

                    blnIsFractional = True
                End If

                ' Outside fractional markets, a result below zero is reset to "0", except for BSE
                ' CFS symbols and spread contracts.
                If Not blnIsKeyUp AndAlso CDbl(objTextBox.Text.Trim) < 0 Then
                    If mintMarketId = MKT_DERIVATIVE_VALUE AndAlso mintExchangeId = EX_BSE_VALUE AndAlso mstrSymbol.Substring(mstrSymbol.Length - 3) = "CFS" Then
                    Else
                        If Not IsSpreadContract Then
                            objTextBox.Text = "0"
                        End If
                    End If
                End If

            ElseIf dblChange > 0 AndAlso e.KeyCode = Keys.Up Then
                objTextBox.Text = dblPrice + dblChange
                blnIsFractional = True
            End If

            ' INDIAINX never keeps a negative non-spread price in these three markets, even in
            ' fractional markets.
            If mintExchangeId = EX_INDIAINX_VALUE Then

                If (mintMarketId = MKT_CURRENCY_VALUE OrElse mintMarketId = MKT_DERIVATIVE_VALUE OrElse mintMarketId = MKT_COMMODITIES_VALUE) AndAlso _
                        Not IsSpreadContract AndAlso IsNumeric(objTextBox.Text.Trim) AndAlso CDbl(objTextBox.Text.Trim) < 0 Then
                    objTextBox.Text = "0"
                End If
            End If

            If Not String.IsNullOrWhiteSpace(objTextBox.Text) Then
                ' Fractional markets snap to the nearest tick multiple and show four decimals.
                ' With a 0.0025 tick, 83.25 gives 33300 ticks, then "83.25", then "83.2500". A
                ' whole 84 becomes "84.0000".
                If CDbl(objTextBox.Text.Trim) <> 0.0 AndAlso blnIsFractional AndAlso (mintMarketId = MKT_CURRENCY_VALUE OrElse mintMarketId = MKT_COMMODITIES_VALUE) Then
                    objTextBox.Text = Math.Round(Math.Round(CDbl(objTextBox.Text) / dblChange, MidpointRounding.AwayFromZero) * dblChange, 4)
                    If objTextBox.Text.IndexOf(".") > 0 Then
                        If objTextBox.Text.Trim.Split(CType(".", Char))(1).Length = 3 Then objTextBox.Text += "0"
                        If objTextBox.Text.Trim.Split(CType(".", Char))(1).Length = 2 Then objTextBox.Text += "00"
                        If objTextBox.Text.Trim.Split(CType(".", Char))(1).Length = 1 Then objTextBox.Text += "000"
                    Else
                        objTextBox.Text += ".0000"
                    End If
                ElseIf CDbl(objTextBox.Text.Trim) <> 0.0 AndAlso (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso dblChange > 0 Then
                    ' Other markets snap on arrow keys to two decimals. With a 0.05 tick, 101.3
                    ' becomes "101.30". A zero price is never reformatted.
                    objTextBox.Text = Math.Round(Math.Round(CDbl(objTextBox.Text) / dblChange, MidpointRounding.AwayFromZero) * dblChange, 2)
                    If objTextBox.Text.IndexOf(".") > 0 Then
                        If objTextBox.Text.Trim.Split(CType(".", Char))(1).Length = 1 Then objTextBox.Text += "0"
                        If objTextBox.Text.Trim.Split(CType(".", Char))(1).Length = 0 Then objTextBox.Text += "00"
                    Else
                        objTextBox.Text += ".00"
                    End If
                End If
            End If

        Catch ex As Exception
            Logger.WriteLog("Fast OrderEntry txtPrice_KeyDown" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects each typed character by default and re-allows only digits, backspace, '.', tab and
    ''' '/'. The minus sign is also allowed for BSE or USE currency and BSE derivative spreads. A
    ''' key already handled by an earlier handler is left untouched.
    ''' </summary>
    Private Sub txtTriggerPrice_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If (((mintExchangeId = EX_USE_VALUE) OrElse (mintExchangeId = EX_BSE_VALUE)) AndAlso (mintMarketId = MKT_CURRENCY_VALUE)) OrElse (mintExchangeId = EX_BSE_VALUE AndAlso mintMarketId = MKT_DERIVATIVE_VALUE AndAlso IsSpreadContract) Then
            If (Not (e.Handled)) Then
                e.Handled = True
                If ((IsNumeric(e.KeyChar) OrElse (e.KeyChar = Chr(8))) OrElse ((e.KeyChar = ".") OrElse (e.KeyChar = vbTab OrElse e.KeyChar = "/"c OrElse e.KeyChar = "-"c))) Then
                    e.Handled = False
                    ' For symbols shorter than six characters, a second '.' is rejected.
                    If mstrSymbol.Length < 6 AndAlso Not e.KeyChar = "-"c Then
                        e.Handled = False
                        If e.KeyChar = "."c AndAlso InStr(CType(sender, TextBox).Text, ".", CompareMethod.Binary) > 0 Then
                            e.Handled = True
                        End If
                        If e.KeyChar = "-"c AndAlso InStr(CType(sender, TextBox).Text, "-", CompareMethod.Binary) > 0 Then
                            e.Handled = True
                        End If
                    Else
                        ' For symbols of six or more characters, and for the minus key, only a
                        ' second '-' is rejected, and further dots are let through.
                        If e.KeyChar = "-"c AndAlso InStr(CType(sender, TextBox).Text, "-", CompareMethod.Binary) > 0 Then
                            e.Handled = True
                        End If
                    End If
                End If
            End If
        Else
            ' In all other contexts minus is not accepted at all, and a second '.' is rejected.
            If (Not (e.Handled)) Then
                e.Handled = True
                If ((IsNumeric(e.KeyChar) OrElse (e.KeyChar = Chr(8))) OrElse ((e.KeyChar = ".") OrElse (e.KeyChar = vbTab OrElse e.KeyChar = "/"c))) Then
                    e.Handled = False
                    If e.KeyChar = "."c AndAlso InStr(CType(sender, TextBox).Text, ".", CompareMethod.Binary) > 0 Then
                        e.Handled = True
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
