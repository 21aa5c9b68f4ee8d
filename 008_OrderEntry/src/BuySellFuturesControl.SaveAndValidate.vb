' Handles the futures order entry control's validity-type selection, its save buttons and key
' presses, and the validation that runs before an order is sent. Choosing a validity type shows
' the day-count box, the date picker or neither, and bounds the picker by today, the contract
' expiry and, for NCDEX, eight days ahead. The save buttons and order keys call SaveOrder inside
' the shared mobjLockObject lock, or raise SaveArbitrageOrder when Mode is 3, and key presses are
' throttled by a stopwatch. ValidateOrder copies control values into mobjOrderEntry, reports its
' error and focuses the matching control through the mobjControls map that MapControlToProperties
' fills, so that map must be built before validation runs.
Imports GUI
Imports Infrastructure

Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

    ''' <summary>
    ''' Reconfigures the validity fields whenever the selected validity type changes; most branches
    ''' set the visibility and enablement of txtGTD, dtpGoodTillDate and pnlGoogTill together, and a
    ''' trailing block adjusts the disclosed-volume panel for INDIAINX and DGCX.
    ''' </summary>
    Private Sub cboGoodTillCancel_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cboGoodTillCancel.SelectedValueChanged
        Dim dtExpiryDate As System.DateTime
        Dim strLTPDate As String
        Dim dtMinDate As System.DateTime
        ' For NCDEX the disclosed volume is re-enabled first, and the IOC branch below disables it
        ' again, so the order of these steps decides the final state.
        If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_NCDEX_VALUE Then
            txtDisclosedVolume.Enabled = True
        End If

        If cboGoodTillCancel.Text = "" Then
            txtGTD.Text = ""
            txtGTD.Enabled = False
            txtGTD.Visible = True
            dtpGoodTillDate.Visible = False
            pnlGoogTill.Visible = False
        ElseIf cboGoodTillCancel.Text = Constants.General.GOOD_TILL_DAYS Then

            txtGTD.Enabled = True
            txtGTD.Visible = True
            dtpGoodTillDate.Visible = False
            pnlGoogTill.Visible = True
        ElseIf cboGoodTillCancel.Text = Constants.General.GOOD_TILL_DATE Then
            txtGTD.Enabled = True
            txtGTD.Visible = False
            dtpGoodTillDate.Visible = True
            dtpGoodTillDate.Enabled = True
            pnlGoogTill.Visible = True
            ' MaxDate is widened before MinDate is set because the picker throws if MinDate is
            ' raised above a MaxDate left over from an earlier contract.
            dtpGoodTillDate.MaxDate = DateTimePicker.MaximumDateTime
            ' When Mode is 2 and the chosen type differs from the one stored on the order, the
            ' earliest date is tomorrow; if it matches, today stays selectable so a stored date of
            ' today can still be shown.
            If mobjOrderEntry.Mode = 2 Then

                If mobjOrderEntry.GoodTillCancel.Trim.ToUpper() <> cboGoodTillCancel.Text.Trim.ToUpper() Then
                    dtpGoodTillDate.MinDate = System.DateTime.Today + New TimeSpan(1, 0, 0, 0)
                Else
                    dtpGoodTillDate.MinDate = System.DateTime.Today
                End If
            Else
                dtpGoodTillDate.MinDate = System.DateTime.Today + New TimeSpan(1, 0, 0, 0)
            End If


            ' Expiry caps the range. Example: today the 10th, minimum the 11th, expiry the 20th
            ' gives the 11th to the 20th, or the 11th to the 18th for NCDEX. If expiry is before
            ' the minimum, MinDate drops to the expiry, and non-NCDEX exchanges then get a
            ' single-day range.
            If Not String.IsNullOrWhiteSpace(mobjOrderEntry.ExpiryDate) Then

                If (dtpGoodTillDate.MinDate <= Date.Parse(mobjOrderEntry.ExpiryDate)) Then

                    If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_NCDEX_VALUE Then

                        dtpGoodTillDate.MaxDate = System.DateTime.Today.AddDays(8)
                    Else
                        dtpGoodTillDate.MaxDate = Date.Parse(mobjOrderEntry.ExpiryDate)
                    End If

                Else
                    dtpGoodTillDate.MinDate = Date.Parse(mobjOrderEntry.ExpiryDate)

                    If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_NCDEX_VALUE Then

                        dtpGoodTillDate.MaxDate = System.DateTime.Today.AddDays(8)
                    Else
                        dtpGoodTillDate.MaxDate = Date.Parse(mobjOrderEntry.ExpiryDate)
                    End If
                End If
            End If

            ' The stored GoodTillDate is a count of seconds added to a base date: 1980-01-01 by
            ' default, 1970-01-01 for INDIAINX and DGCX. For example, 86400 on the 1980 base gives
            ' 1980-01-02. Double.Parse throws if the value is blank or not numeric.
            If mobjOrderEntry.Mode = 2 Then
                strLTPDate = "1980-01-01"

                If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_INDIAINX_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_DGCX_VALUE Then

                    strLTPDate = "1970-01-01"
                End If


                dtExpiryDate = DateAdd(DateInterval.Second, Double.Parse(mobjOrderEntry.GoodTillDate), Date.Parse(strLTPDate))
                ' The converted date is written only when it lies between MinDate and MaxDate,
                ' because assigning a picker value outside that range throws; otherwise the picker
                ' keeps its current value.
                If (dtExpiryDate < dtpGoodTillDate.MinDate) OrElse dtExpiryDate > dtpGoodTillDate.MaxDate Then
                Else

                    dtpGoodTillDate.Value = dtExpiryDate

                End If

            End If
        ElseIf cboGoodTillCancel.Text = Constants.General.GOOD_TILL_CANCEL Then

            txtGTD.Text = ""
            txtGTD.Enabled = False
            txtGTD.Visible = False
            dtpGoodTillDate.Visible = False
            pnlGoogTill.Visible = False
        ElseIf cboGoodTillCancel.Text.Trim.ToUpper = Constants.General.GOOD_FOR_A_DAY.ToUpper Then

            txtGTD.Text = ""
            txtGTD.Enabled = False
            txtGTD.Visible = True
            dtpGoodTillDate.Visible = False
            pnlGoogTill.Visible = True
        ElseIf cboGoodTillCancel.Text.Trim.ToUpper = Constants.OrderConstants.PARAMORDERIOC Then

            If mobjOrderEntry.Mode = 2 Then

                If gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = Constants.General.MKT_ITP_VALUE Then

                End If

            End If
            ' IOC clears the disclosed volume and, for NCDEX, disables it, leaving the validity
            ' fields as they were.
            txtDisclosedVolume.Text = ""
            If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_NCDEX_VALUE Then

                txtDisclosedVolume.Enabled = False
            End If

        Else

            ' Any unrecognised text hides every validity field and clears the day count.
            txtGTD.Text = ""
            txtGTD.Enabled = False
            txtGTD.Visible = False
            dtpGoodTillDate.Visible = False
            pnlGoogTill.Visible = False


        End If

        ' Runs after the branches so it overrides them: for INDIAINX and DGCX the disclosed-volume
        ' panel is hidden for IOC and shown for every other type.
        If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_INDIAINX_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_DGCX_VALUE Then


            If cboGoodTillCancel.Text.Trim.ToUpper() = Constants.OrderConstants.PARAMORDERIOC.Trim.ToUpper() Then
                pnlDisclosedVolume.Visible = False
                txtDisclosedVolume.Text = ""
            Else
                pnlDisclosedVolume.Visible = True

            End If
        End If

    End Sub

    Private Sub btnSaveOrder_Click(sender As Object, e As System.EventArgs) Handles btnSaveOrder.Click

        ' When Mode is 3 the order is handed off through SaveArbitrageOrder with Enter as the key;
        ' otherwise SaveOrder runs under mobjLockObject so it cannot overlap a save from
        ' ControlKeyDown or the modify button.
        If mobjOrderEntry.Mode = 3 Then
            RaiseEvent SaveArbitrageOrder(Keys.Enter)
        Else
            SyncLock mobjLockObject
                Logger.WriteLog("Before save Order : " & Date.Now.ToString())
                SaveOrder()
                Logger.WriteLog("After save Order : " & Date.Now.ToString())

            End SyncLock
        End If

    End Sub

    Private Sub btnSaveModifiedOrder_Click(sender As Object, e As System.EventArgs) Handles btnSaveModifiedOrder.Click


        ' Shares SaveOrder and the lock with the new-order path, but has no Mode 3 hand-off.
        SyncLock mobjLockObject
            Logger.WriteLog("Before savemodify Order : " & Date.Now.ToString())
            SaveOrder()
            Logger.WriteLog("After savemodify Order : " & Date.Now.ToString())
        End SyncLock
    End Sub


    ''' <summary>
    ''' Walks the control tree depth-first, attaching ControlKeyDown to every nested control so
    ''' order keys work wherever focus sits; a second call would attach the handler again and run it
    ''' twice per key.
    ''' </summary>
    Private Sub SetKeyDownControl(ByRef pobjControls As Control.ControlCollection)

        Dim objControl As Control

        For Each objControl In pobjControls
            AddHandler objControl.KeyDown, AddressOf ControlKeyDown
            If objControl.Controls.Count > 0 Then
                SetKeyDownControl(objControl.Controls)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Under the lock, the default order keys are Enter while filling and Control while saving, the
    ''' latter only when CONTROL_ON_ORDER_ENTRY is set; with custom keys, gstrOrderKey1 and
    ''' gstrOrderKey2 are compared by key name. An order key is marked handled even when the press
    ''' is throttled.
    ''' </summary>
    Private Sub ControlKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        SyncLock mobjLockObject

            If Not e.Handled Then

                If gblnCustomOrderEntryKeys = False Then
                    If (e.KeyCode = Keys.Enter AndAlso mobjOrderEntry.OrderEntryState = OrderEntryStateConstants._FILL_ORDER) OrElse (e.KeyCode = Keys.ControlKey AndAlso mobjOrderEntry.OrderEntryState = OrderEntryStateConstants._SAVE_ORDER AndAlso CONTROL_ON_ORDER_ENTRY) Then
                        Logger.WriteLog(mobjLastOrderTimeStamp.ElapsedMilliseconds)
                        ' Example: with gintOrderDelayTime at 500, a second press 300 ms after the
                        ' last order is logged and dropped, while one at 600 ms places the order
                        ' and restarts the timer.
                        If (mobjLastOrderTimeStamp.ElapsedMilliseconds > gintOrderDelayTime) Then

                            mobjLastOrderTimeStamp.Reset()
                            mobjLastOrderTimeStamp.Restart()
                            If mobjOrderEntry.Mode = 3 Then
                                RaiseEvent SaveArbitrageOrder(e.KeyCode)
                            Else
                                Logger.WriteLog("Order placed from ControlKeyDown CTrl+Enter Current key " & e.KeyData & " at " & System.DateTime.Now & ":" & System.DateTime.Now.Millisecond)
                                SaveOrder()
                            End If


                        Else
                            Logger.WriteLog("Skipping Order Entry Key Press as the Order came before " & gintOrderDelayTime & "  MilliSeconds")

                        End If
                        e.Handled = True
                    End If
                Else
                    ' Custom keys apply only when both names are non-blank, and they must match
                    ' KeyCode.ToString names such as F12 exactly.
                    If gstrOrderKey1.Trim().Length > 0 AndAlso gstrOrderKey2.Trim.Length > 0 Then


                        If (e.KeyCode.ToString() = gstrOrderKey1 AndAlso mobjOrderEntry.OrderEntryState = OrderEntryStateConstants._FILL_ORDER) OrElse (e.KeyCode.ToString() = gstrOrderKey2 AndAlso mobjOrderEntry.OrderEntryState = OrderEntryStateConstants._SAVE_ORDER) Then
                            Logger.WriteLog(mobjLastOrderTimeStamp.ElapsedMilliseconds)
                            If (mobjLastOrderTimeStamp.ElapsedMilliseconds > gintOrderDelayTime) Then
                                mobjLastOrderTimeStamp.Reset()
                                mobjLastOrderTimeStamp.Restart()
                                If mobjOrderEntry.Mode = 3 Then
                                    RaiseEvent SaveArbitrageOrder(e.KeyCode)
                                Else
                                    SaveOrder()
                                End If
                            Else
                                Logger.WriteLog("Skipping Order Entry Key Press as the Order came before " & gintOrderDelayTime & "  MilliSeconds")

                            End If
                            e.Handled = True
                        End If
                    End If
                End If


                ' Delete and Escape skip the main window's handler. Escape hides the parent and
                ' moves focus to the list-orders or market-by-price popup if it is visible, else
                ' to the visible active MDI child, else to the main window.
                If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Escape Then
                    If e.KeyCode = Keys.Escape Then
                        If Not Me.Parent Is Nothing Then Me.Parent.Visible = False
                        If Not gfrmPopupWinColl Is Nothing Then
                            If gstrActivePopupWin = "frmListOrders" OrElse gstrActivePopupWin = "frmMarketByPrice" Then
                                Dim ofrm As cmpForm

                                ofrm = gfrmPopupWinColl(gstrActivePopupWin)
                                If Not (ofrm Is Nothing) AndAlso ofrm.Visible = True AndAlso ofrm.Handle <> System.IntPtr.Zero Then
                                    Putfocus(ofrm.Handle.ToInt64)
                                ElseIf Not (gfrmMDIMain.ActiveMdiChild Is Nothing) AndAlso gfrmMDIMain.ActiveMdiChild.Visible = True AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> System.IntPtr.Zero Then
                                    Putfocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                                Else
                                    Putfocus(gfrmMDIMain.Handle)
                                End If
                            Else
                                If Not (gfrmMDIMain.ActiveMdiChild Is Nothing) AndAlso gfrmMDIMain.ActiveMdiChild.Visible = True AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> System.IntPtr.Zero Then
                                    Putfocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                                Else
                                    Putfocus(gfrmMDIMain.Handle)
                                End If
                            End If
                        Else
                            If Not (gfrmMDIMain.ActiveMdiChild Is Nothing) AndAlso gfrmMDIMain.ActiveMdiChild.Visible = True AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> System.IntPtr.Zero Then
                                Putfocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                            Else
                                Putfocus(gfrmMDIMain.Handle)
                            End If
                        End If
                    End If
                ElseIf e.Control AndAlso e.KeyCode = Keys.Tab Then

                    gfrmMDIMain.setFocusToOrdFormParent()

                Else
                    ' All other keys, including order keys already handled above, reach the main
                    ' window's key handler.
                    gfrmMDIMain.frmMDI_KeyDown(sender, e)

                End If
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Stores the input controls at their FuturesConstants positions, so the error index returned
    ''' by validation selects the control to focus.
    ''' </summary>
    Private Sub MapControlToProperties()

        mobjControls(FuturesConstants.Exchange) = cboExchange
        mobjControls(FuturesConstants.Symbol) = ctlContractSelector
        mobjControls(FuturesConstants.Volume) = txtVolume
        mobjControls(FuturesConstants.Price) = txtPrice
        mobjControls(FuturesConstants.Triggerprice) = txtTriggerPrice

        mobjControls(FuturesConstants.BackofficeId) = ctlBackOfficeId
        mobjControls(FuturesConstants.ProClient) = chkProClient
        mobjControls(FuturesConstants.ParticipantCode) = txtParticipantCode
        mobjControls(FuturesConstants.GoodTillCancel) = cboGoodTillCancel
        mobjControls(FuturesConstants.GoodTillDate) = txtGTD
        mobjControls(FuturesConstants.ClientType) = cboClientType
        mobjControls(FuturesConstants.ClientBookType) = cboBookType
        mobjControls(FuturesConstants.DisclosedVolume) = txtDisclosedVolume

    End Sub
    ''' <summary>
    ''' Pushes the control values into mobjOrderEntry, then validates. An index of 0 shows the
    ''' message on the grandparent form with an exclamation icon. A positive index uses the parent
    ''' form with an information icon and focuses that control. The result comes only from
    ''' mobjOrderEntry.ValidateOrder, so a message can appear whatever it returns.
    ''' </summary>
    Public Function ValidateOrder() As Boolean Implements IBuySellControl.ValidateOrder

        Dim strError As String = ""
        Dim pintReturnIndex As Integer = 0
        Dim blnValidate As Boolean

        SetValuesFromControl()

        blnValidate = mobjOrderEntry.ValidateOrder(strError, pintReturnIndex, False, False, True)

        If strError IsNot Nothing AndAlso strError.Length > 0 Then

            If pintReturnIndex = 0 Then
                MessageBox_Show(Me.ParentForm.ParentForm, strError, gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxIcon.Exclamation)

            Else
                MessageBox_Show(Me.ParentForm, strError, gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxIcon.Information)


            End If
        End If
        If pintReturnIndex > 0 Then


            If mobjControls IsNot Nothing AndAlso mobjControls.Length > 0 Then

                If Not mobjControls(pintReturnIndex) Is Nothing Then

                    DirectCast(mobjControls(pintReturnIndex), Control).Focus()

                End If
            End If
        End If


        Return blnValidate
    End Function


End Class
