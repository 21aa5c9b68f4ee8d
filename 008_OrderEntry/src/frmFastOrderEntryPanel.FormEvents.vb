' Handles the fast order entry panel's form events: refilling the back-office ID and focusing the
' configured field, filtering keystrokes in the price and quantity boxes, switching the trigger
' box between trigger price and protection percentage as the price changes, and checking a price
' against a protection band around the last traded price. Closing the form is cancelled. Focus is
' handed back to another window, the position is saved, and the form is hidden later through
' BeginInvoke. Window positions live in the shared GUI.FormDetails.WindowsLocationAndSize table,
' keyed by the trimmed, upper-cased form name. SetFormDetails reads or seeds that table on Load,
' and SaveWinSizenLoc writes it on closing. mblnClearingControls lets the code reset fields
' without running the change handlers.
Imports System.Runtime.InteropServices
Imports GUI.BaseOrderControl
Imports Infrastructure
Imports Infrastructure.Messaging
Imports OrderEntry.BuySellCashControl
Imports Utilities
Imports Utilities.ProtectionPercentage
Imports Constants.General

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Outside Edit mode, when retain client is on and a previous order ID exists, the back-office
    ''' ID is refilled first. A "BROKER" ID or a checked pro box clears it, and an account prefix
    ''' wins over the previous ID. Focus then goes to the field named by gstrSetFocusOnControl,
    ''' compared trimmed and case-insensitively; any other value leaves focus where it is.
    ''' </summary>
    Public Sub setFocusOnControl()
        ' The box is usable only while the global is True, and chkRetainClient_CheckedChanged
        ' writes the box state back into that same global.
        chkRetainClient.Enabled = RETAIN_CLIENT

        If RETAIN_CLIENT AndAlso BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim.Length > 0 AndAlso Mode <> BuySellCashControl.MODES.Edit Then
            If BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim.ToUpper = "BROKER" OrElse chkProClient.Checked Then
                ctlBackOfficeId.SetTxtBackOfficeId = ""
            Else
                If gstrAccountPrefix.Length > 0 Then
                    ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
                Else
                    ' Checking the box raises chkRetainClient_CheckedChanged, which keeps
                    ' RETAIN_CLIENT True.
                    chkRetainClient.Checked = True
                    ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
                End If
            End If
        End If

        If gstrSetFocusOnControl.Trim.ToUpper = "QUANTITY" Then
            txtVolume.SelectAll()
            txtVolume.Focus()
        ElseIf gstrSetFocusOnControl.Trim.ToUpper = "PRICE" THen
            If mintMarketId = MKT_CURRENCY_VALUE Then
                ' AndAlso tests the length first, so empty or short text never reaches CDbl. The
                ' last gintHighlightedDecInMBPMW characters are selected so typing replaces them;
                ' for example, "82.1250" with a value of 4 selects from index 3 for 4 characters,
                ' giving "1250".
                If txtPrice.Text.Length > 5 AndAlso CDbl(txtPrice.Text) >= gintHighlightedDecInMBPMW Then
                    txtPrice.Select(txtPrice.Text.Length - gintHighlightedDecInMBPMW, gintHighlightedDecInMBPMW)
                    txtPrice.Focus()
                Else
                    txtPrice.Focus()
                End If
            Else
                txtPrice.Focus()
            End If
        ElseIf gstrSetFocusOnControl.Trim.ToUpper = "LOGINID" THen
            ctlBackOfficeId.Focus()
        ElseIf gstrSetFocusOnControl.Trim.ToUpper = "BOOK TYPE" THen
            cboBookType.Focus()
        End If


    End Sub


    ''' <summary>
    ''' Turns the entry panels on or off together, then moves focus to the quantity box.
    ''' </summary>
    Private Sub EnableDisableControl(ByVal PblnEnable As Boolean)

        pnlBackOfficeId.Enabled = PblnEnable
        pnlClientType.Enabled = PblnEnable
        pnlBookType.Enabled = PblnEnable
        ' In Edit mode with an SL book type, the trigger panel stays enabled whatever the flag, so
        ' the trigger can still be changed.
        If Mode = BuySellCashControl.MODES.Edit AndAlso cboBookType.Text = ORDER_TYPE_SL Then
            pnlTriggerPrice.Enabled = True
        Else
            pnlTriggerPrice.Enabled = PblnEnable
        End If

        pnlPro.Enabled = PblnEnable
        chkDelivery.Enabled = PblnEnable

        txtVolume.Focus()

    End Sub

    ''' <summary>
    ''' Quantity resets to "1" instead of blank, while the price and trigger boxes are emptied.
    ''' </summary>
    Private Sub ClearControls()

        txtPrice.Text = ""
        txtVolume.Text = "1"
        txtDisclosedVolume.Text = ""
        txtTriggerPrice.Text = ""


    End Sub

    ''' <summary>
    ''' The band is LTP × percent / 100. A buy fails when price ≥ LTP + band and any other indicator
    ''' fails when price ≤ LTP − band. With LTP 200 and 5%, the band is 10: a buy at 210 fails and
    ''' 209.99 passes, and a sell at 190 fails. pstrError is written only on failure.
    ''' </summary>
    Public Function validateForProtPercentage(ByVal plngProtper As Double, ByRef pstrError As String) As Boolean
        ' Assigning the function name makes True the result when neither check returns early.
        validateForProtPercentage = True
        ' The last traded price is looked up by token, exchange, market and leg of the current
        ' order.
        Dim dblLTP As Double = gfrmMDIMain.getLTPForProtectionPercn(mobjDerOrderInfo.Token, mobjDerOrderInfo.Exchange, mobjDerOrderInfo.Market, mobjDerOrderInfo.MWLegID)
        Dim dblTriggerPrice As Double = 0

        ' With no usable LTP (zero or negative), no band can be built and the price is accepted.
        If dblLTP > 0 Then
            dblTriggerPrice = ((dblLTP / 100) * plngProtper)
        Else
            Return True
        End If
        If mobjDerOrderInfo.BuySellIndicator = BUY Then
            If CDbl(mobjDerOrderInfo.Price) >= (dblLTP + dblTriggerPrice) Then
                pstrError = "Buy Price is greater than set limit of prot %"
                Return False
            End If

        Else
            If CDbl(mobjDerOrderInfo.Price) <= (dblLTP - dblTriggerPrice) Then
                pstrError = "Sell Price is less than set limit of prot %"
                Return False

            End If
        End If

    End Function


    ''' <summary>
    ''' Only a failed response raises OrderSent. Code 1 is used when "BUY" appears anywhere in the
    ''' message, otherwise code 2. A success response raises nothing.
    ''' </summary>
    Private Sub OrderResponseArrived(ByVal pstrResponse As String)
        ' Field (0,0) holds the status compared with SUCCESS_FLAG and field (0,1) holds the
        ' message. The "BUY" test runs on an upper-cased copy, so it ignores case, but the event
        ' receives the message as received.
        Dim lobjRecordHelper As New RecordSplitter.RecordHelper(pstrResponse)

        If lobjRecordHelper.getField(0, 0) <> SUCCESS_FLAG Then
            If lobjRecordHelper.getField(0, 1).Trim.ToUpper.IndexOf("BUY") >= 0 Then
                RaiseEvent OrderSent(lobjRecordHelper.getField(0, 1), 1)
            Else
                RaiseEvent OrderSent(lobjRecordHelper.getField(0, 1), 2)


            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a one-entry table keyed by Name. With gblnLDBSelf or gblnLDBAll set, it saves through
    ''' the SQL connection. Otherwise it saves to the SQLite store and refreshes the cached entry,
    ''' but only if the upper-cased name is already cached. Exceptions are swallowed so closing is
    ''' never blocked.
    ''' </summary>
    Public Sub SaveWinSizenLoc()
        Try
            Dim lobjWindowSettings As New Hashtable
            Dim objWinLocAndSize As New GUI.WindowLocationAndSize(Name, Location.X, Location.Y, Size.Width, Size.Height)

            lobjWindowSettings.Add(Name, objWinLocAndSize)
            If gblnLDBSelf Or gblnLDBAll Then
                UserWindowSettingsSQL.SaveWindowsLocationAndSize(gobjUserScreenFieldsConn, lobjWindowSettings, False)
            Else

                UserWindowSettings.SaveWindowsLocationAndSize(gobjSQLLiteUserScreenFieldsCon, lobjWindowSettings, False)
                If GUI.FormDetails.WindowsLocationAndSize.ContainsKey(UCase(Name.Trim)) Then

                    GUI.FormDetails.WindowsLocationAndSize(UCase(Name.Trim)) = New GUI.WindowLocationAndSize(UCase(Name.Trim), Location.X, Location.Y, Width, Height)
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when saving positions is enabled, and creates the shared table on first use. A
    ''' cached entry switches StartPosition to Manual and restores only the location, and only when
    ''' the window state is Normal; the cached size is not applied. With no entry, the current
    ''' bounds are stored. StartPosition matters only before the form is first shown, which is why
    ''' this runs from Load.
    ''' </summary>
    Public Sub SetFormDetails()
        Try

            If GUI.FormDetails.SaveWindowsLocationAndSize Then
                Dim strFormName As String
                Dim objWinLocAndSize As GUI.WindowLocationAndSize
                strFormName = UCase(Me.Name.Trim)

                If GUI.FormDetails.WindowsLocationAndSize Is Nothing Then
                    GUI.FormDetails.WindowsLocationAndSize = New Hashtable
                End If

                If GUI.FormDetails.WindowsLocationAndSize.ContainsKey(strFormName) Then
                    Me.StartPosition = FormStartPosition.Manual
                    objWinLocAndSize = GUI.FormDetails.WindowsLocationAndSize(strFormName)
                    If Me.WindowState = FormWindowState.Normal Then
                        Me.Location = objWinLocAndSize.Location
                    End If
                Else
                    Try
                        ' A failed Add is logged and does not stop loading.
                        GUI.FormDetails.WindowsLocationAndSize.Add(strFormName, New GUI.WindowLocationAndSize(strFormName, Location.X, Location.Y, Width, Height))
                    Catch ex As System.Exception
                        Logger.WriteLog("Error in Adding Form Details : " & ex.Message)
                    End Try

                End If
            End If
        Catch ex As System.Exception
            Logger.WriteLog("Error in SetFormDetails of frmFastOrderEntryPanel")
        End Try

    End Sub

    Private Sub frmFastOrderEntryPanel_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        SetFormDetails()

        ' txtVolume has no Handles clause, so the Remove/Add pair leaves exactly one subscription
        ' even when Load runs more than once.
        RemoveHandler txtVolume.KeyPress, AddressOf TextBox_Numeric_KeyPress_ForQty
        AddHandler txtVolume.KeyPress, AddressOf TextBox_Numeric_KeyPress_ForQty

        ' txtPrice is already subscribed through the Handles clause below, so the removal drops
        ' that subscription and the add restores it, leaving one.
        RemoveHandler txtPrice.KeyPress, AddressOf TextBox_Numeric_KeyPress_withMinusPlus
        AddHandler txtPrice.KeyPress, AddressOf TextBox_Numeric_KeyPress_withMinusPlus

    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        ' Equity orders go through the cash save path and every other order goes through the
        ' contract path.
        If IsEquityOrder Then
            SaveOrderCash()
        Else
            SaveOrderContract()
        End If
    End Sub

    ''' <summary>
    ''' Focus goes to the first visible window with a handle from this list: the order list or
    ''' market-by-price popup when one of them is the active popup, then the active MDI child, then
    ''' the MDI main window. The position is then saved, the close is cancelled and hiding is
    ''' deferred.
    ''' </summary>
    Private Sub frmFastOrderEntryPanel_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim objForm As Form
        Dim lptrPutFocus As IntPtr
        Try

            ' Each branch ends in the same fallback from the active MDI child to the main window.
            ' Any exception while moving focus is ignored, so the save and hide below still run.
            If Not gfrmPopupWinColl Is Nothing Then
                If gstrActivePopupWin = "frmListOrders" OrElse gstrActivePopupWin = "frmMarketByPrice" Then
                    objForm = CType(gfrmPopupWinColl(gstrActivePopupWin), GUI.cmpForm)
                    If Not objForm Is Nothing AndAlso (objForm).Visible AndAlso (objForm).Handle <> IntPtr.Zero Then

                        lptrPutFocus = (objForm).Handle
                        Putfocus(lptrPutFocus)
                    Else
                        If gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero Then
                            lptrPutFocus = gfrmMDIMain.ActiveMdiChild.Handle

                            Putfocus(lptrPutFocus)
                        Else
                            lptrPutFocus = gfrmMDIMain.Handle

                            Putfocus(lptrPutFocus)
                        End If
                    End If
                Else
                    If gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero Then
                        lptrPutFocus = gfrmMDIMain.ActiveMdiChild.Handle
                        Putfocus(lptrPutFocus)
                    Else
                        lptrPutFocus = gfrmMDIMain.Handle
                        Putfocus(lptrPutFocus)
                    End If
                End If
            Else
                If gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero Then
                    lptrPutFocus = gfrmMDIMain.ActiveMdiChild.Handle

                    Putfocus(lptrPutFocus)
                Else
                    lptrPutFocus = gfrmMDIMain.Handle

                    Putfocus(lptrPutFocus)
                End If
            End If
        Catch ex As System.Exception
        End Try

        SaveWinSizenLoc()
        e.Cancel = True

        ' BeginInvoke queues CloseForm on the UI message loop, so Visible is set False only after
        ' this cancelled closing event has returned.
        Me.BeginInvoke(New MethodInvoker(AddressOf CloseForm))
        ShiftBetweenPopupWindowsOnEscape(True)

    End Sub

    ' The panel is kept for reuse: closing only hides it.
    Private Sub CloseForm()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Digits, Backspace, Tab, "." and "/" are accepted and a second "." is rejected; the price
    ''' handlers treat "/" as an empty price. INDIAINX commodity spread contracts also accept "-",
    ''' and a second "-" is always rejected there.
    ''' </summary>
    Private Sub TextBox_Numeric_KeyPress_withMinusPlus(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrice.KeyPress, txtTriggerPrice.KeyPress
        If mintExchangeId = EX_INDIAINX_VALUE AndAlso mintMarketId = MKT_COMMODITIES_VALUE AndAlso IsSpreadContract Then
            ' A key already handled by an earlier handler is left alone. Otherwise it is rejected
            ' first and released only if it passes the tests.
            If e.Handled = False Then
                e.Handled = True
                If (IsNumeric(e.KeyChar) OrElse e.KeyChar = Microsoft.VisualBasic.ControlChars.Back) OrElse e.KeyChar = _
                                   "." OrElse e.KeyChar = Microsoft.VisualBasic.ControlChars.Tab OrElse e.KeyChar = "/" OrElse e.KeyChar = "-" Then
                    e.Handled = False
                    ' Typing "-" skips this branch. For other keys, the duplicate "." check
                    ' applies only when mstrSymbol is shorter than 6 characters.
                    If mstrSymbol.Length < 6 AndAlso e.KeyChar <> "-" THen
                        e.Handled = False
                        If e.KeyChar = "." AndAlso InStr(DirectCast(sender, TextBox).Text, ".") > 0 Then
                            e.Handled = True
                        End If
                        If e.KeyChar = "-" AndAlso InStr(DirectCast(sender, TextBox).Text, "-") > 0 Then
                            e.Handled = True
                        End If
                    Else
                        If e.KeyChar = "-" AndAlso InStr(DirectCast(sender, TextBox).Text, "-") > 0 Then
                            e.Handled = True
                        End If
                    End If
                End If
            End If
        Else
            If e.Handled = False Then
                e.Handled = True
                If (IsNumeric(e.KeyChar) OrElse e.KeyChar = Microsoft.VisualBasic.ControlChars.Back) OrElse
                       e.KeyChar = "." OrElse e.KeyChar = Microsoft.VisualBasic.ControlChars.Tab OrElse e.KeyChar = "/" Then
                    e.Handled = False
                    If e.KeyChar = "." AndAlso InStr(DirectCast(sender, TextBox).Text, ".") > 0 Then
                        e.Handled = True
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Quantity accepts digits, Backspace, Tab and "/" only, so decimals and signs are refused.
    ''' Being Shared, it can be attached to boxes on other forms.
    ''' </summary>
    Public Shared Sub TextBox_Numeric_KeyPress_ForQty(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.Handled = False Then
            e.Handled = True
            If (IsNumeric(e.KeyChar) OrElse e.KeyChar = Microsoft.VisualBasic.ControlChars.Back) OrElse e.KeyChar = _
                               Microsoft.VisualBasic.ControlChars.Tab OrElse e.KeyChar = "/" Then
                e.Handled = False

            End If
        End If
    End Sub


    Private Sub frmFastOrderEntryPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
        End If
    End Sub

    Private Sub pnlBackOfficeId_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBackOfficeId.VisibleChanged

    End Sub

    Private Sub ctlBackOfficeId_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlBackOfficeId.VisibleChanged

    End Sub

    ''' <summary>
    ''' mblnClearingControls stops programmatic resets from running this logic. Checking pro stores
    ''' the entered ID so it can be restored when the box is unchecked.
    ''' </summary>
    Private Sub chkProClient_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProClient.CheckedChanged

        ' Checking pro clears and locks the client type, turns off retain client, and puts the
        ' broker ID in a locked ID box.
        If Not mblnClearingControls Then
            If chkProClient.Checked Then
                cboClientType.Text = ""
                cboClientType.Enabled = False
                chkRetainClient.Checked = False
                mstrTempBackOfficeId = ctlBackOfficeId.SubUserDetail
                ctlBackOfficeId.SetTxtBackOfficeId = BROKER_ID
                ctlBackOfficeId.Enabled = False
            Else
                If Not mstrTempBackOfficeId Is Nothing AndAlso mstrTempBackOfficeId.Trim.Length > 0 Then
                    ctlBackOfficeId.SetTxtBackOfficeId = mstrTempBackOfficeId
                    mstrTempBackOfficeId = ""
                End If
                ' If the restored or current ID is still the broker ID, it is cleared so a client
                ' must be entered.
                If ctlBackOfficeId.SubUserBackOfficeId.Trim.ToUpper = BROKER_ID OrElse ctlBackOfficeId.Text.Trim.ToUpper = BROKER_ID Then
                    ctlBackOfficeId.SetTxtBackOfficeId = ""
                End If
                ctlBackOfficeId.Enabled = True
                ctlBackOfficeId.ResetControlDisplay = True
                ' DGCX keeps client type disabled even after pro is unchecked.
                If mintExchangeId = EX_DGCX_VALUE Then
                    cboClientType.Enabled = False
                Else
                    cboClientType.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub chkRetainClient_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRetainClient.CheckedChanged
        ' setFocusOnControl reads this global when deciding whether to refill the previous client.
        RETAIN_CLIENT = chkRetainClient.Checked
    End Sub

    Private Sub txtPrice_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrice.Leave
        'Show Trigger Price textbox on Price change for RL order if Price is 0
        If (txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0)) AndAlso cboBookType.Text = ORDER_TYPE_RL Then
            lblTriggerPrice.Visible = True
            txtTriggerPrice.Visible = True
            txtTriggerPrice.Enabled = True
            pnlTriggerPrice.Enabled = True
            pnlTriggerPrice.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Does nothing during programmatic clearing or while the price is only "-". Any exception,
    ''' such as CDbl on partial text, is swallowed.
    ''' </summary>
    Private Sub HandlePriceChangeForProtectionPrice(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mblnClearingControls Then
            Try
                'Changed For Precision
                If txtPrice.Text.Trim() <> "-" Then
                    ' More than two parts after splitting on "." means a second point was typed.
                    ' The last character is dropped and the caret moved to the end, so "12.5."
                    ' becomes "12.5".
                    If (txtPrice.Text.Length <> 0) AndAlso (txtPrice.Text.Split(CChar(".")).Length > 2) Then
                        txtPrice.Text = txtPrice.Text.Substring(0, txtPrice.Text.Length - 1)
                        txtPrice.Select(txtPrice.Text.Length, txtPrice.Text.Length)
                    End If
                    ' Only BSE, USE and INDIAINX switch the trigger box between trigger price and
                    ' protection percent; every other exchange always gets "Trg Prc".
                    If mintExchangeId = EX_BSE_VALUE OrElse mintExchangeId = gobjUtilityEMS.GetExchangeId(EX_USE) OrElse mintExchangeId = gobjUtilityEMS.GetExchangeId(EX_INDIAINX) Then


                        If mintMarketId = MKT_CURRENCY_VALUE OrElse mintMarketId = MKT_COMMODITIES_VALUE Then
                            ' On currency and commodity markets, a PF conversion order becomes a
                            ' limit order on any price change, whether or not the price is empty.
                            If cboBookType.Text = ORDER_TYPE_PF_CONV Then
                                cboBookType.Text = ORDER_TYPE_LIMIT
                            End If
                        End If
                        If txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0) Then
                            If cboBookType.Text = ORDER_TYPE_STOPLOSS_NONCONV OrElse cboBookType.Text = ORDER_TYPE_SL Then
                                lblTriggerPrice.Text = "Trg Prc"
                            Else
                                lblTriggerPrice.Text = "Prot %"
                                ' An empty or zero price unlocks the protection % box and may
                                ' prefill it.
                                If txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse CDbl(txtPrice.Text) = 0 Then
                                    txtTriggerPrice.Enabled = True
                                    If gblnUseDefaultProtectionPercentage Then
                                        CheckDefaultProtectionPercent()
                                    End If


                                Else
                                    txtTriggerPrice.Text = ""
                                    txtTriggerPrice.Enabled = False
                                End If

                            End If
                        Else
                            ' With a real price, the box is cleared and disabled unless the order
                            ' is being edited or is a stop-loss or limit type, where the trigger
                            ' keeps its value.
                            If Mode = BuySellCashControl.MODES.Edit OrElse cboBookType.Text = ORDER_TYPE_STOPLOSS_NONCONV OrElse _
                            cboBookType.Text = ORDER_TYPE_SL OrElse cboBookType.Text = ORDER_TYPE_LIMIT Then
                            Else
                                txtTriggerPrice.Text = ""
                                txtTriggerPrice.Enabled = False
                            End If
                        End If
                    Else
                        lblTriggerPrice.Text = "Trg Prc"
                    End If

                End If
            Catch ex As System.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Prefills only new or arbitrage RL or PF conversion orders whose box is labelled "Prot %" and
    ''' whose price is empty, "/" or zero. The global default is applied first. A numeric, non-zero
    ''' contract default then overrides it; a global 2 with a contract "1.5" shows "1.5". Either
    ''' value appearing as "0.0000" leaves the box empty.
    ''' </summary>
    Private Sub CheckDefaultProtectionPercent()
        If Mode = BuySellCashControl.MODES.Add OrElse Mode = BuySellCashControl.MODES.Arbitrage Then
            If cboBookType.Text.Trim.ToUpper = ORDER_TYPE_RL.ToUpper OrElse cboBookType.Text.Trim.ToUpper = ORDER_TYPE_PF_CONV.ToUpper Then
                If lblTriggerPrice.Text = "Prot %" Then
                    If txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0) Then
                        If gblnUseDefaultProtectionPercentage Then
                            txtTriggerPrice.Text = glngDefaultProtectionPercentage
                            If txtTriggerPrice.Text = "0.0000" Then
                                txtTriggerPrice.Text = ""
                            End If
                        End If
                        If Not mobjDerOrderInfo Is Nothing AndAlso Not mobjDerOrderInfo.ContractInfo Is Nothing Then
                            If Not String.IsNullOrWhiteSpace(mobjDerOrderInfo.ContractInfo.defaultProtPer) AndAlso IsNumeric(mobjDerOrderInfo.ContractInfo.defaultProtPer) AndAlso CDec(mobjDerOrderInfo.ContractInfo.defaultProtPer) <> 0 Then
                                txtTriggerPrice.Text = mobjDerOrderInfo.ContractInfo.defaultProtPer
                                If txtTriggerPrice.Text = "0.0000" Then
                                    txtTriggerPrice.Text = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
