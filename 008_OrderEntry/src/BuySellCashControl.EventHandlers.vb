' Event handlers for a cash-market buy/sell order entry control. Changing the exchange swaps the
' symbol box and panels and rebuilds the book-type list. The book type then decides whether the
' trigger field and the IOC checkbox can be used. Arrow keys step price and trigger price by the
' security's tick size, and volume by its board lot. One shared KeyDown handler, attached
' recursively to every child control, turns the configured keys into an order save limited by a
' shared stopwatch, and sends Escape and other keys back to the popup or MDI window. Buy/sell
' choice recolours the control, and DMA broker and back-office id changes are passed to the
' back-office id control.
Imports System.Windows.Forms
Imports System.Diagnostics.StackTrace
Imports Utilities.DateAndTimeFunctions
Imports System.Math
Imports Constants
Imports Infrastructure

Partial Public Class BuySellCashControl
    Inherits BuySellControlBase
    Implements IBuySellControl


#Region "Exchange Selected Event Handlers"

    ''' <summary>
    ''' Does nothing unless both the business logic and its EMS exist. BSE shows txtSymbol and the
    ''' block-deal panel, and NSE shows txtSymbolNse and hides that panel. Any other exchange id
    ''' clears both choice lists but leaves visibility as it was. A symbol list is assigned only
    ''' while the box's list is empty, so each list is loaded once per box.
    ''' </summary>
    Private Sub cboExchange_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExchange.SelectedIndexChanged
        If mobjBusinessLogic IsNot Nothing AndAlso mobjBusinessLogic.EMS IsNot Nothing Then
            If mobjBusinessLogic.EMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_BSE_VALUE Then
                If txtSymbol.Choices.Length <= 0 Then
                    txtSymbol.Choices = SymbolEquityBse
                End If
                txtSymbol.Visible = True
                txtSymbolNse.Visible = False
                pnlBlockDeal.Visible = True
            ElseIf mobjBusinessLogic.EMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_NSE_VALUE Then

                If txtSymbolNse.Choices.Length <= 0 Then
                    txtSymbolNse.Choices = SymbolEquityNse
                End If
                txtSymbol.Visible = False
                txtSymbolNse.Visible = True
                pnlBlockDeal.Visible = False
            Else
                txtSymbol.Choices = Nothing
                txtSymbolNse.Choices = Nothing
            End If

            ' The order matters here. The book types are rebuilt first, and the handler's
            ' stack-trace check ignores the selection change this causes. The direct handler call
            ' then applies the settings of the new first entry (RL) before the token and
            ' properties are refreshed. SelectedItem must not be Nothing here, or ToString throws.
            VisibleInvisiblePanel(cboExchange.SelectedItem.ToString())
            FillBookType()
            cboBookType_SelectedIndexChanged(Nothing, Nothing)
            PopulateCurrentToken()
            MapControlToProperties()
        End If
    End Sub

#End Region

#Region " Control Entry"

    ''' <summary>
    ''' Walks the control tree depth-first and attaches ControlKeyDown to every control at every
    ''' level. Each call adds another handler, so running it twice on the same tree would make
    ''' ControlKeyDown run twice per key press.
    ''' </summary>
    Private Sub SetKeyDownControl(ByRef pobjControls As System.Windows.Forms.Control.ControlCollection)

        Dim objControl As Control
        For Each objControl In pobjControls
            AddHandler objControl.KeyDown, AddressOf ControlKeyDown
            If objControl.Controls.Count > 0 Then SetKeyDownControl(objControl.Controls)
        Next

    End Sub
    ''' <summary>
    ''' Runs under mobjLockObject, so key presses that reach it are handled one at a time. By
    ''' default Enter saves in Modify state, and the Ctrl key saves in Create state only when
    ''' CONTROL_ON_ORDER_ENTRY is set. With custom keys, the key names in gstrOrderKey1 and
    ''' gstrOrderKey2 take those two roles.
    ''' </summary>
    Private Sub ControlKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Save the order when Control and enter is pressed. 
        ' If the order control is in dialog based then get the focus put into nothing.
        SyncLock (mobjLockObject)
            Dim objControl As Windows.Forms.Form
            If e.Handled = False Then
                If gblnCustomOrderEntryKeys = False Then
                    If ((e.KeyCode = Keys.Enter AndAlso mobjOrderEntry.OrderEntryState = OrderState.Modify) OrElse _
                        (e.KeyCode = Keys.ControlKey AndAlso mobjOrderEntry.OrderEntryState = OrderState.Create AndAlso CONTROL_ON_ORDER_ENTRY)) Then
                        Logger.WriteLog(mobjLastOrderTimeStamp.ElapsedMilliseconds)
                        ' This is the throttle. For example, with gintOrderDelayTime at 500 a
                        ' second save key 300 ms after an accepted save is only logged. The
                        ' stopwatch is restarted only on an accepted save, so the window is always
                        ' measured from the last real save.
                        If (CLng(mobjLastOrderTimeStamp.ElapsedMilliseconds) > gintOrderDelayTime) Then
                            mobjLastOrderTimeStamp.Reset()
                            mobjLastOrderTimeStamp.Restart()
                            ' In Arbitrage mode the key code is raised in SaveArbitrageOrder for a
                            ' listener to act on, and no direct save is made. All other modes save
                            ' here.
                            If mobjOrderEntry.Mode = OrderEntryBase.OrderMode.Arbitrage Then
                                Logger.WriteLog("Arbitrage Order placed from ControlKeyDown Current key " & e.KeyCode & " at " & Date.Now & ":" & Date.Now.Millisecond)
                                RaiseEvent SaveArbitrageOrder(e.KeyCode)
                            Else
                                Logger.WriteLog("Order placed from ControlKeyDown CTrl+Enter Current key " & e.KeyCode & " at " & Date.Now & ":" & Date.Now.Millisecond)
                                SaveOrder()
                            End If
                        Else
                            Logger.WriteLog("Skipping Order Entry Key Press as the Order came before " & CStr(gintOrderDelayTime) & " MilliSeconds")
                        End If
                        e.Handled = True
                    End If
                Else
                    ' Both key names must be non-blank, or custom keys never save. They are
                    ' matched against the Keys enum name, so "F12" matches Keys.F12.
                    If (gstrOrderKey1.Trim().Length > 0 AndAlso gstrOrderKey2.Trim().Length > 0) Then
                        If ((e.KeyCode.ToString() = gstrOrderKey1 AndAlso mobjOrderEntry.OrderEntryState = OrderState.Modify) OrElse _
                            (e.KeyCode.ToString() = gstrOrderKey2 AndAlso mobjOrderEntry.OrderEntryState = OrderState.Create)) Then
                            Logger.WriteLog(mobjLastOrderTimeStamp.ElapsedMilliseconds)
                            If (CLng(mobjLastOrderTimeStamp.ElapsedMilliseconds) > gintOrderDelayTime) Then
                                mobjLastOrderTimeStamp.Reset()
                                mobjLastOrderTimeStamp.Restart()
                                If mobjOrderEntry.Mode = OrderEntryBase.OrderMode.Arbitrage Then
                                    Logger.WriteLog("Arbitrage Order placed from ControlKeyDown Current key " & e.KeyCode & " at " & Date.Now & ":" & Date.Now.Millisecond)
                                    RaiseEvent SaveArbitrageOrder(e.KeyCode)
                                Else
                                    Logger.WriteLog("Order placed from ControlKeyDown With Keys " & gstrOrderKey1 & " and " & gstrOrderKey2 & " keys at " & Date.Now & ":" & Date.Now.Millisecond)
                                    SaveOrder()
                                End If
                            Else
                                Logger.WriteLog("Skipping Order Entry Key Press as the Order came before " & CStr(gintOrderDelayTime) & "  MilliSeconds")
                            End If
                            e.Handled = True
                        End If
                    End If
                End If

                ' Delete does no more than keep the key away from the MDI shortcut handler. Escape
                ' moves focus away from the order entry.
                If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Escape Then
                    If e.KeyCode = Keys.Escape Then
                        'Get the focus back to the MDI  for future reference for the shortcut keys. The getting of active 
                        'popup windows is done here for the case when the authentication module returns the order entry control when
                        'the authentication window is open.
                        If gfrmPopupWinColl IsNot Nothing Then
                            ' The active popup is found by name. If it is visible and has a handle
                            ' it gets focus, and Exit Sub leaves the method, with SyncLock still
                            ' releasing the lock.
                            objControl = CType(gfrmPopupWinColl(gstrActivePopupWin), GUI.cmpForm)
                            If Not objControl Is Nothing AndAlso _
                                objControl.Visible = True _
                                AndAlso objControl.Handle <> IntPtr.Zero Then
                                Putfocus(objControl.Handle.ToInt64)
                                Exit Sub
                            End If
                        End If
                        ' With no usable popup, focus goes to the active MDI child, or to the MDI
                        ' main form when there is no child.
                        If Not gfrmMDIMain.ActiveMdiChild Is Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero Then
                            Putfocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                        Else
                            Putfocus(gfrmMDIMain.Handle.ToInt64)
                        End If
                    End If
                ElseIf e.Control AndAlso e.KeyCode = Keys.Tab Then
                    ' Ctrl+Tab hands focus back to the order form's parent through the MDI form.
                    gfrmMDIMain.setFocusToOrdFormParent()
                Else
                    ' From here control will check the global shortcut pressed.
                    gfrmMDIMain.frmMDI_KeyDown(sender, e)
                End If
            End If
        End SyncLock
    End Sub
#End Region

    ''' <summary>
    ''' RL and SL are always offered, and OCO only when the exchange name matches BSE ignoring case.
    ''' Index 0 selects RL, but the book-type handler ignores this change because it is made from
    ''' inside FillBookType.
    ''' </summary>
    Private Sub FillBookType()
        cboBookType.Items.Clear()
        cboBookType.Items.Add(Constants.General.ORDER_TYPE_RL)
        cboBookType.Items.Add(Constants.General.ORDER_TYPE_SL)
        If cboExchange.Text.ToUpper = Constants.General.EX_BSE.ToUpper() Then
            cboBookType.Items.Add(Constants.General.ORDER_TYPE_OCO)
        End If

        cboBookType.SelectedIndex = 0
    End Sub

#Region "Event Handlers"

#Region "Book type Selected Event Handler"
    ''' <summary>
    ''' If FillBookType appears anywhere in the current call stack the handler returns at once. Code
    ''' that fills the list must then call this handler itself, as the exchange handler does.
    ''' </summary>
    Private Sub cboBookType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBookType.SelectedIndexChanged
        Dim objStackTrace As New System.Diagnostics.StackTrace
        If objStackTrace.ToString().IndexOf("FillBookType") <> -1 Then
            Exit Sub
        End If

        ' RL clears and disables the trigger and enables IOC. On BSE the trigger box becomes a
        ' protection percentage when the price is blank, "0", "0.00" or "/". Any other price, such
        ' as "101.50", jumps to L1 and the trigger stays disabled.
        If cboBookType.Text.Trim.ToUpper = Constants.General.ORDER_TYPE_RL.ToUpper Then
            lblTriggerPrice.Text = "Trg Prc"
            txtTriggerPrice.Text = ""
            txtTriggerPrice.Enabled = False
            chkImmediateOrCancel.Enabled = True
            If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_BSE_VALUE Then
                If txtPrice.Text = "0" OrElse txtPrice.Text = "0.00" Then
                    'Do Nothing
                ElseIf Not txtPrice.Text = "" Then
                    If txtPrice.Text.Trim = "/" Then
                        'Do Nothing
                    Else
                        GoTo L1
                    End If
                End If
' This point is reached only by falling through from the price checks; the GoTo above targets L1,
' not this label.
Label1:         lblTriggerPrice.Text = "Prot %"
                txtTriggerPrice.Enabled = True
                ' Clears the "0.0000" placeholder so the protection field starts empty.
                If txtTriggerPrice.Text = "0.0000" Then txtTriggerPrice.Text = ""
            End If
        ElseIf cboBookType.Text.Trim.ToUpper = Constants.General.ORDER_TYPE_SL.ToUpper Then
            ' SL needs a trigger price and does not allow IOC, so IOC is unchecked and locked.
            txtTriggerPrice.Enabled = True
            chkImmediateOrCancel.Checked = False
            chkImmediateOrCancel.Enabled = False
            lblTriggerPrice.Text = "Trg Prc"
        ElseIf cboBookType.Text.Trim.ToUpper = Constants.General.ORDER_TYPE_OCO.ToUpper Then
            ' OCO uses the same box for a stop price and also turns IOC off and locks it.
            txtTriggerPrice.Enabled = True
            chkImmediateOrCancel.Checked = False
            chkImmediateOrCancel.Enabled = False
            lblTriggerPrice.Text = "Stp Prc"
        Else
            ' Any other book text only enables the trigger and leaves the label and IOC as they
            ' were.
            txtTriggerPrice.Enabled = True
        End If

' Target of the GoTo in the RL branch; it skips the protection-percent setup.
L1:     'Bringing control here to save code repeatition
    End Sub
#End Region

#Region "Up Down Handlers"

    ''' <summary>
    ''' SecurityInfo is loaded on demand through SetScriptInfoDetails. TickSize is divided by 100 to
    ''' get a price step, so 5 becomes 0.05. If no security info is found the step stays 0 and Up
    ''' and Down change nothing.
    ''' </summary>
    Private Sub txtPrice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPrice.KeyDown
        Dim lngTickSize As Long
        Dim dblTickSize As Double = 0
        Dim dblPrice As Double
        Try
            If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                lngTickSize = mobjOrderEntry.SecurityInfo.TickSize
                dblTickSize = Double.Parse(lngTickSize.ToString) / 100
            Else
                mobjOrderEntry.SetScriptInfoDetails()
                If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                    lngTickSize = mobjOrderEntry.SecurityInfo.TickSize
                    dblTickSize = Double.Parse(lngTickSize.ToString) / 100
                End If
            End If

            ' A blank price or "/" counts as 0. Any other text that is not a number makes CDbl
            ' throw, and the Catch below logs it.
            If txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim() = "/" Then
                dblPrice = 0
            Else
                dblPrice = CDbl(txtPrice.Text)
            End If

            ' Down subtracts one tick unless the price equals exactly one tick, so a tick price of
            ' 0.05 stays 0.05 and 10 becomes 9.95. A starting price of zero or less is set to "0".
            If e.KeyCode = Keys.Down And dblTickSize > 0 Then
                If Not dblPrice = dblTickSize Then
                    txtPrice.Text = dblPrice - dblTickSize
                End If
                If dblPrice <= 0 Then
                    txtPrice.Text = "0"
                End If

            ElseIf e.KeyCode = Keys.Up And dblTickSize > 0 Then
                txtPrice.Text = dblPrice + dblTickSize
            ElseIf e.KeyCode = Keys.Delete Then
                e.Handled = True
            End If

            ' After an Up or Down that leaves a non-zero value, the price is snapped to the tick
            ' grid and shown with two decimals. For example, with tick 0.05, "10.07" gives
            ' 10.07/0.05 = 201.4, which rounds to 201, giving 10.05. "10.1" is padded to "10.10".
            If Not String.IsNullOrWhiteSpace(txtPrice.Text) AndAlso CDbl(txtPrice.Text.Trim()) <> 0 AndAlso (e.KeyCode = System.Windows.Forms.Keys.Up OrElse e.KeyCode = System.Windows.Forms.Keys.Down) AndAlso dblTickSize > 0 Then
                If txtPrice.Text.IndexOf(".") > 0 Then
                    txtPrice.Text = Math.Round((Math.Round(CDbl(txtPrice.Text) / dblTickSize, MidpointRounding.AwayFromZero) * dblTickSize), 2)
                    If txtPrice.Text.Trim.Split(".")(1).Length = 1 Then
                        txtPrice.Text = txtPrice.Text & "0"
                    End If
                    If txtPrice.Text.Trim.Split(".")(1).Length = 0 Then ' when the number is entered followed by .    
                        txtPrice.Text = txtPrice.Text & "00"
                    End If
                Else
                    ' A value with no decimal point gets ".00", so "11" is shown as "11.00".
                    txtPrice.Text = txtPrice.Text & ".00"
                End If

            End If
        Catch ex As Exception
            ' The exception is not raised again. The token and the tick size are logged so a bad
            ' price or a missing security can be traced.
            Logger.WriteLog("Error in txtPrice.keydown:" & ex.Message)
            If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                Logger.WriteLog(" Value for mobjOrderEntry.SecurityInfo.Token" & mobjOrderEntry.SecurityInfo.Token)
            End If
            Logger.WriteLog(" Value of TickSize " & dblTickSize)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the price handler, but only "/" counts as 0. A blank trigger makes CDbl throw,
    ''' which lands in the Catch and leaves the text unchanged.
    ''' </summary>
    Private Sub txtTriggerPrice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTriggerPrice.KeyDown
        Dim lngTickSize As Long
        Dim dblTickSize As Double = 0
        Dim dblTriggerPrice As Double
        Try
            If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                lngTickSize = mobjOrderEntry.SecurityInfo.TickSize
                dblTickSize = Double.Parse(lngTickSize.ToString) / 100
            Else
                mobjOrderEntry.SetScriptInfoDetails()
                If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                    lngTickSize = mobjOrderEntry.SecurityInfo.TickSize
                    dblTickSize = Double.Parse(lngTickSize.ToString) / 100
                End If
            End If

            If txtTriggerPrice.Text.Trim = "/" Then
                dblTriggerPrice = 0
            Else
                dblTriggerPrice = CDbl(txtTriggerPrice.Text)
            End If

            If e.KeyCode = Keys.Down And dblTickSize > 0 Then
                If Not dblTriggerPrice = dblTickSize Then
                    txtTriggerPrice.Text = dblTriggerPrice - dblTickSize
                End If
                ' A zero or negative previous trigger price is forced to "0" here.
                If dblTriggerPrice <= 0 Then
                    txtTriggerPrice.Text = "0"
                End If

            ElseIf e.KeyCode = Keys.Up And dblTickSize > 0 Then
                txtTriggerPrice.Text = dblTriggerPrice + dblTickSize
            ElseIf e.KeyCode = Keys.Delete Then
                e.Handled = True
            End If

            If Not String.IsNullOrWhiteSpace(txtTriggerPrice.Text) AndAlso CDbl(txtTriggerPrice.Text.Trim()) <> 0 AndAlso (e.KeyCode = System.Windows.Forms.Keys.Up OrElse e.KeyCode = System.Windows.Forms.Keys.Down) AndAlso dblTickSize > 0 Then
                If txtTriggerPrice.Text.IndexOf(".") > 0 Then
                    txtTriggerPrice.Text = Math.Round((Math.Round(CDbl(txtTriggerPrice.Text) / dblTickSize, MidpointRounding.AwayFromZero) * dblTickSize), 2)
                    If txtTriggerPrice.Text.Trim.Split(".")(1).Length = 1 Then
                        txtTriggerPrice.Text = txtTriggerPrice.Text & "0"
                    End If
                    If txtTriggerPrice.Text.Trim.Split(".")(1).Length = 0 Then
                        txtTriggerPrice.Text = txtTriggerPrice.Text & "00"
                    End If
                Else
                    ' A whole-number trigger gets ".00", the same as the price field.
                    txtTriggerPrice.Text = txtTriggerPrice.Text & ".00"
                    If txtTriggerPrice.Text = "0.00" Then
                        txtTriggerPrice.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Logger.WriteLog("Error in txtTriggerPrice.keydown:" & ex.Message)
            If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                Logger.WriteLog(" Value for mobjOrderEntry.SecurityInfo.Token" & mobjOrderEntry.SecurityInfo.Token)
            End If
            Logger.WriteLog(" Value of TickSize " & dblTickSize)
        End Try

    End Sub


    ''' <summary>
    ''' Steps the quantity by the board lot, which is 0 if no security info can be loaded. With a
    ''' lot of 100, Down turns 250 into 150 and 50 into -50, and that is then reset to 100. Text
    ''' that is not a number throws, and the empty Catch ignores the key.
    ''' </summary>
    Private Sub txtVolume_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVolume.KeyDown
        Try

            Dim lngBoardLotQty As Long = 0
            Dim txtControl As TextBox = CType(sender, TextBox)

            'Save the BoardLot Quantity in a variable to save the recalculation.
            If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                lngBoardLotQty = mobjOrderEntry.SecurityInfo.BoardLotQuantity
            Else
                mobjOrderEntry.SetScriptInfoDetails()
                If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                    lngBoardLotQty = mobjOrderEntry.SecurityInfo.BoardLotQuantity
                End If
            End If

            If e.KeyCode = Keys.Down Then
                If Not CInt(txtControl.Text) = lngBoardLotQty Then
                    txtControl.Text = CInt(txtControl.Text) - lngBoardLotQty
                End If
                If CInt(txtControl.Text) < 0 Then
                    txtControl.Text = lngBoardLotQty
                End If
            ElseIf e.KeyCode = Keys.Up Then
                txtControl.Text = CInt(txtControl.Text) + lngBoardLotQty
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' When the default disclosed-quantity percent is on, the disclosed volume is the total rounded
    ''' up. For example, 1234 at 10 percent gives 123.4, which becomes 124. Quantities that are
    ''' blank, not numeric or not positive leave it untouched.
    ''' </summary>
    Private Sub txtVolume_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVolume.KeyUp
        If gblnUseDefaultDQPercent AndAlso txtVolume.Name = "txtVolume" Then
            If IsNumeric(txtVolume.Text.Trim) AndAlso CLng(txtVolume.Text.Trim) > 0 Then
                Dim lngTotalQuantity As Long = CLng(txtVolume.Text.Trim)
                txtDisclosedVolume.Text = Ceiling(CDbl(lngTotalQuantity) * (glngDQPercentage / 100))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the numeric pieces between "." and "-" and joins them. So "12.5" becomes "125"
    ''' and "-10" becomes "10", and running again on the result gives the same text.
    ''' </summary>
    Private Sub Quantity_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDisclosedVolume.TextChanged
        Dim delimiters() As Char = {".", "-"}
        Dim groupNames() As String
        Dim numbers As New System.Text.StringBuilder
        numbers.Append("")
        Dim txtBox As TextBox = CType(sender, TextBox)
        groupNames = txtBox.Text.Split(delimiters)
        Dim intIndex As Integer
        For intIndex = 0 To groupNames.Length - 1
            If IsNumeric(groupNames(intIndex)) Then
                numbers.Append(groupNames(intIndex))
            End If
        Next
        txtBox.Text = numbers.ToString()
    End Sub

    Private Sub mntBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetBuySellIndicator(Constants.General.BUY)
    End Sub

    Private Sub mntSell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetBuySellIndicator(Constants.General.SELL)
    End Sub

    ''' <summary>
    ''' Stores the side on the order entry and then recolours at once, so the colour always follows
    ''' the stored indicator.
    ''' </summary>
    Public Sub SetBuySellIndicator(ByVal pstrBuySellIndicator As String)
        mobjOrderEntry.BuySellIndicator = (pstrBuySellIndicator)
        SetBuySellIndicatorColor()
    End Sub

    ''' <summary>
    ''' The comparison ignores case. Buy gives navy and "&amp;Buy", and Sell gives red and
    ''' "&amp;Sell", where the ampersand sets the Alt mnemonic. Any other value leaves colour and
    ''' caption unchanged, and the colour is assigned only when its name differs.
    ''' </summary>
    Private Sub SetBuySellIndicatorColor()
        If mobjOrderEntry.BuySellIndicator.ToUpper() = Constants.General.BUY.ToUpper Then
            If Not BackColor.Name = Color.Navy.Name Then
                BackColor = Color.Navy
            End If
            btnSaveOrder.Text = "&Buy"
        ElseIf mobjOrderEntry.BuySellIndicator.ToUpper() = Constants.General.SELL.ToUpper Then
            If Not BackColor.Name = Color.Red.Name Then
                BackColor = Color.Red
            End If
            btnSaveOrder.Text = "&Sell"
        End If
    End Sub

#Region "DMA"
    ''' <summary>
    ''' Leaving the broker box makes the back-office id control search for the user again.
    ''' </summary>
    Private Sub cboDMABrokers_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDMABrokers.LostFocus
        ctlBackOfficeId.SearchUser()
    End Sub

    ''' <summary>
    ''' A real selection passes the broker on and clears the back-office id, so an id from the
    ''' previous broker is not kept.
    ''' </summary>
    Private Sub cboDMABrokers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDMABrokers.SelectedIndexChanged
        If cboDMABrokers.SelectedIndex > -1 Then
            ctlBackOfficeId.CurrentDMA_Broker = cboDMABrokers.Text
            ctlBackOfficeId.SetTxtBackOfficeId = ""
        End If
    End Sub

#End Region

    ''' <summary>
    ''' A back-office id sent in from outside is ignored while mblnBackOfficeIDChanged is set. It is
    ''' written only when it differs from the current sub-user id.
    ''' </summary>
    Public Sub ReceiveBackOfficeIdChange(ByVal pstrBackOfficeId As String) Implements IBuySellControl.ReceiveBackOfficeIdChange
        If mblnBackOfficeIDChanged = False Then
            If Not pstrBackOfficeId = ctlBackOfficeId.SubUserBackOfficeId Then
                ctlBackOfficeId.SetTxtBackOfficeId = pstrBackOfficeId
            End If
        End If
    End Sub


#End Region

End Class
