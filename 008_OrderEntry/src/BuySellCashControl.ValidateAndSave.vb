' Turns the cash order form's inputs into a validated, saved order and drives the screen through
' the save states the order entry object reports. Control values are copied into mobjOrderEntry,
' which validates or saves them and hands back a message and an error number. The message picks
' the dialog icon, and the error number indexes mobjControls, filled by MapControlToProperties, to
' focus the field at fault. After a successful save in state 2 the inputs are locked and a confirm
' label is shown. State 3 marks the order as entered, hides the control and moves focus elsewhere.
' BSE and NSE differ in visible panels, symbol box, client type list and trigger price meaning.
Imports System.Windows.Forms
Imports System.Drawing
Imports Utilities
Imports GUI.GUI
Imports Constants.General
Partial Public Class BuySellCashControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region "Methods for Price change event - "


    ''' <summary>
    ''' Sets the meaning of the trigger price box for BSE orders. For book types other than SL and
    ''' OCO, a zero, blank or "/" price turns it into a protection percentage input, and any other
    ''' price clears and disables it. OCO makes it a stop price. Any exchange other than BSE only
    ''' resets the label.
    ''' </summary>
    Private Sub HandlePriceChangeForProtectionPrice(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lstrExchange As String
        lstrExchange = gobjUtilityEMS.GetExchangeId(cboExchange.Text)
        If lstrExchange = EX_BSE_VALUE Then
            Dim lblnTriggerPriceStatus As Boolean
            ' True only when the book type is neither SL nor OCO, because those two types use the
            ' box as a real trigger or stop price.
            lblnTriggerPriceStatus = (cboBookType.Text <> ORDER_TYPE_SL) And (cboBookType.Text <> ORDER_TYPE_OCO)
            If lblnTriggerPriceStatus Then
                Dim lblnIsItProtectionPrice As Boolean
                ' Only the literal texts "0.00" and "0" count as zero here; other zero spellings
                ' go on to the next test.
                If (txtPrice.Text = "0.00" Or txtPrice.Text = "0") Then
                    lblnIsItProtectionPrice = True
                ElseIf txtPrice.Text.Trim.Length Then
                    lblnIsItProtectionPrice = ((txtPrice.Text.Trim = "/"))
                Else
                    lblnIsItProtectionPrice = True
                End If
                If lblnIsItProtectionPrice Then
                    lblTriggerPrice.Text = "Prot %"
                    ' In modify mode the box keeps whatever enabled state it already had; only
                    ' other modes switch it on here.
                    If mobjOrderEntry.Mode <> BuySellModes.MODIFY Then
                        txtTriggerPrice.Enabled = True
                        ' A formatted zero is blanked so the box starts empty for the percentage.
                        If txtTriggerPrice.Text = "0.0000" Then
                            txtTriggerPrice.Text = ""
                        End If
                    End If
                Else
                    lblTriggerPrice.Text = "Trg Prc"
                    ' Clearing stops a previously typed percentage from staying in the box once a
                    ' real price is entered.
                    txtTriggerPrice.Text = ""
                    txtTriggerPrice.Enabled = False
                End If
            Else
                ' SL keeps its current label and state; only OCO is relabelled.
                If cboBookType.Text = ORDER_TYPE_OCO Then
                    lblTriggerPrice.Text = "Stp Prc"
                    txtTriggerPrice.Enabled = True

                End If
            End If
        Else
            lblTriggerPrice.Text = "Trg Prc"
        End If
    End Sub

#End Region

#Region "Methods for disabling enabling conrols"

    ''' <summary>
    ''' Locks (False) or reopens (True) the new-order inputs. SaveOrder locks them while an order
    ''' waits for confirmation and reopens them when a save fails back to state 1.
    ''' </summary>
    Private Sub EnableDisableControls(ByVal pblnEnable As Boolean)
        cboExchange.Enabled = pblnEnable
        txtSymbol.Enabled = pblnEnable
        txtSymbolNse.Enabled = pblnEnable
        txtSeries.Enabled = pblnEnable
        txtVolume.Enabled = pblnEnable
        txtPrice.Enabled = pblnEnable
        ChkBlockDeal.Enabled = pblnEnable
        chkProClient.Enabled = pblnEnable
        cboOrderRetentionStatus.Enabled = pblnEnable
        cboInstitutionalClient.Enabled = pblnEnable
        txtDisclosedVolume.Enabled = pblnEnable
        chkRetainClient.Enabled = pblnEnable

        ctlBackOfficeId.Enabled = pblnEnable
        CmbSegment.Enabled = pblnEnable
        ' The back office display is reset only when reopening, so the locked view keeps showing
        ' the chosen id.
        If pblnEnable Then
            'to clear the displayed string
            ctlBackOfficeId.ResetControlDisplay = True

        End If
        txtParticipantCode.Enabled = pblnEnable
        chkDelivery.Enabled = pblnEnable
        btnSaveOrder.Visible = pblnEnable
        ' The modify-save button is hidden only when enabling; disabling leaves its visibility
        ' unchanged.
        If pblnEnable Then
            btnSaveModifiedOrder.Visible = Not pblnEnable
        End If
        chkImmediateOrCancel.Enabled = pblnEnable
        cboBookType.Enabled = pblnEnable
        CmbSegment.Enabled = pblnEnable
        pnlUserReason.Enabled = pblnEnable

    End Sub

#End Region

#Region "Methods assiging and visiblity of clients"
    ''' <summary>
    ''' Shows the panels that fit the exchange. NSE hides institutional client and retention status
    ''' and uses txtSymbolNse, while BSE shows them and uses txtSymbol. Only the NSE branch touches
    ''' the participant code panel. Other exchange ids leave the panels as they were, but the
    ''' retain-client checkbox is set in every case.
    ''' </summary>
    Private Sub VisibleInvisiblePanel(ByVal pstrExchange As String)
        If mobjBusinessLogic.EMS.GetExchangeId(pstrExchange) = EX_NSE_VALUE Then
            pnlInstitutionalClient.Visible = False
            pnlOrderRetentionStatus.Visible = False
            pnlParticipantCode.Visible = DefaultInstitutionalOrders
            pnlProClient.Visible = DefaultProClient
            pnlProClient.Enabled = DefaultProClient
            txtSymbol.Visible = False
            txtSymbolNse.Visible = True
        ElseIf mobjBusinessLogic.EMS.GetExchangeId(pstrExchange) = EX_BSE_VALUE Then
            pnlInstitutionalClient.Visible = True
            pnlOrderRetentionStatus.Visible = True
            pnlProClient.Visible = DefaultProClient
            pnlProClient.Enabled = DefaultProClient
            txtSymbol.Visible = True
            txtSymbolNse.Visible = False
        End If
        chkRetainClient.Visible = RETAIN_CLIENT
    End Sub

    ' enabling disabling of editable controls. Used for Modify Order
#End Region

#Region "Methods for enabling/disabling editable controls"
    ''' <summary>
    ''' Modify-mode counterpart of EnableDisableControls, covering only the fields a modify can
    ''' change plus the modify-save button.
    ''' </summary>
    Private Sub EnableDisableEditableControls(ByVal pblnEnable As Boolean)
        txtVolume.Enabled = pblnEnable
        txtPrice.Enabled = pblnEnable
        cboBookType.Enabled = pblnEnable
        txtDisclosedVolume.Enabled = pblnEnable
        chkImmediateOrCancel.Enabled = pblnEnable
        btnSaveModifiedOrder.Enabled = pblnEnable
        btnSaveModifiedOrder.Visible = pblnEnable
    End Sub
#End Region

#Region "Methods for mapping controls"

    ''' <summary>
    ''' Fills mobjControls slots so an error number from validation or save can focus the field at
    ''' fault. For example, error 8 focuses txtPrice and error 9 focuses txtTriggerPrice. Slot 5
    ''' points to whichever symbol box matches the exchange at the time of the call.
    ''' </summary>
    Private Sub MapControlToProperties()
        mobjControls(3) = cboExchange
        If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_BSE_VALUE Then
            mobjControls(5) = txtSymbol
        Else
            mobjControls(5) = txtSymbolNse
        End If
        mobjControls(7) = txtVolume
        mobjControls(8) = txtPrice
        mobjControls(9) = txtTriggerPrice
        mobjControls(10) = txtDisclosedVolume
        mobjControls(11) = ctlBackOfficeId
        mobjControls(22) = chkProClient
        mobjControls(23) = txtParticipantCode
        mobjControls(24) = cboInstitutionalClient
        mobjControls(27) = cboBookType
    End Sub

#End Region

#Region "Sets the Institution order list"
    ''' <summary>
    ''' Builds the client type list from the pro-client and institutional-order defaults; the four
    ''' branches cover every combination of the two. For example, with both defaults False on BSE
    ''' the items are "", CLIENT and SPLCLI, and CLIENT is selected. On any other exchange, QFI, HNI
    ''' and BCO are added as well.
    ''' </summary>
    Private Sub SetInstitutionalOrderList()
        If DefaultProClient AndAlso DefaultInstitutionalOrders Then
            FillClientType(cboInstitutionalClient)
        ElseIf DefaultProClient AndAlso (Not DefaultInstitutionalOrders) Then
            cboInstitutionalClient.Items.Clear()
            cboInstitutionalClient.Items.Add("")
            cboInstitutionalClient.Items.Add(CLIENT)
            cboInstitutionalClient.Items.Add(SPLCLI)
            If Not (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.Text) = EX_BSE_VALUE) Then
                cboInstitutionalClient.Items.Add(QFI)
                cboInstitutionalClient.Items.Add(HNI)
                cboInstitutionalClient.Items.Add(BCO)
            End If
            cboInstitutionalClient.Text = CLIENT
        ElseIf (DefaultProClient = False) AndAlso DefaultInstitutionalOrders Then
            FillClientType(cboInstitutionalClient)
            cboInstitutionalClient.Text = FII
        ElseIf (DefaultProClient = False) AndAlso (DefaultInstitutionalOrders = False) Then
            cboInstitutionalClient.Items.Clear()
            cboInstitutionalClient.Items.Add("")
            cboInstitutionalClient.Items.Add(CLIENT)
            cboInstitutionalClient.Items.Add(SPLCLI)
            If Not (mobjBusinessLogic.EMS.GetExchangeId(cboExchange.Text) = EX_BSE_VALUE) Then
                cboInstitutionalClient.Items.Add(QFI)
                cboInstitutionalClient.Items.Add(HNI)
                cboInstitutionalClient.Items.Add(BCO)
            End If
            cboInstitutionalClient.Text = CLIENT
        End If
        ' A DMA back office drops the blank and CLIENT entries and selects INSTITUTION. Otherwise,
        ' if nothing ended up selected while the list has items, CLIENT is used.
        If LoginBackOfficeIdControl.BackOffice.IS_DMA Then
            cboInstitutionalClient.Items.Remove("")
            cboInstitutionalClient.Items.Remove(CLIENT)
            cboInstitutionalClient.SelectedItem = INSTITUTION

        ElseIf cboInstitutionalClient.SelectedIndex = -1 AndAlso cboInstitutionalClient.Items.Count > 0 Then
            cboInstitutionalClient.Text = CLIENT
        End If

    End Sub

#End Region

#Region "Functions to validate and """


    ''' <summary>
    ''' Copies the control values into mobjOrderEntry, then shows any message it reports and focuses
    ''' the control its error number points to. The Boolean it returns is passed through unchanged.
    ''' </summary>
    Public Function ValidateOrder() As Boolean Implements IBuySellControl.ValidateOrder
        Dim lintError As Integer = 0
        Dim lstrError As String = ""
        Dim lblnError As Boolean
        SetValuesFromControl()
        lblnError = mobjOrderEntry.ValidateOrder(lstrError, lintError, False)
        If lstrError IsNot Nothing AndAlso lstrError.Length > 0 Then
            ' Error number 0 gets an exclamation icon and any other number an information icon.
            If lintError = 0 Then
                MessageBox_Show(Me.ParentForm, lstrError, gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Else
                MessageBox_Show(Me.ParentForm, lstrError, gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxIcon.Information)
            End If
        End If
        If lintError > 0 Then
            If mobjControls IsNot Nothing AndAlso mobjControls.Length > 0 Then
                ' Error numbers whose slot was never mapped are skipped, so no focus change
                ' happens for them.
                If mobjControls(lintError) IsNot Nothing Then
                    mobjControls(lintError).Focus()
                End If
            End If
        End If

        Return lblnError

    End Function

#End Region

#Region "Functions to Save /Order before entry of order / modification of Order"
    ''' <summary>
    ''' Two-pass save. Each call forwards to mobjOrderEntry.SaveOrder and reacts to the
    ''' OrderEntryState it reports afterwards. Once state 3 has set mlbnOrderEntered, later calls
    ''' skip everything and return False, the default of lintRetValue.
    ''' </summary>
    Public Function SaveOrder() As Boolean Implements IBuySellControl.SaveOrder
        Dim lintErrorNumber As Integer
        Dim lstrErrorMessage As String = String.Empty
        Dim lintRetValue As Boolean
        Dim lblnWarning As Boolean
        If Not mlbnOrderEntered Then
            ' The current token is populated and the controls are copied into the order entry
            ' object before any prompt or save reads them.
            PopulateCurrentToken()
            Dim lstrToken As String
            lstrToken = CurrentKey
            SetValuesFromControl()


            ' Extra confirmation only on the first pass (state 1) and only when the global prompt
            ' flag is set. Answering No returns False without saving.
            If gblnPromptIf_T_GroupScrip = True AndAlso mobjOrderEntry.OrderEntryState = 1 Then
                If mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE Then
                    ' The BSE group is trimmed and upper-cased before comparison, so " xt "
                    ' matches XT.
                    If mobjOrderEntry.SecurityInfo IsNot Nothing AndAlso ((CType(mobjOrderEntry.SecurityInfo, Utilities.BSESecurity).Group.Trim.ToUpper = "T") Or (CType(mobjOrderEntry.SecurityInfo, Utilities.BSESecurity).Group.Trim.ToUpper = "TS") Or (CType(mobjOrderEntry.SecurityInfo, Utilities.BSESecurity).Group.Trim.ToUpper = "Z") Or (CType(mobjOrderEntry.SecurityInfo, Utilities.BSESecurity).Group.Trim.ToUpper = "XC") Or (CType(mobjOrderEntry.SecurityInfo, Utilities.BSESecurity).Group.Trim.ToUpper = "XD") Or (CType(mobjOrderEntry.SecurityInfo, Utilities.BSESecurity).Group.Trim.ToUpper = "XT")) Then
                        If MessageBox_Show(Me.ParentForm, "Do you want to place an Order in 'T','XC','XD','XT','TS' OR 'Z' Group Scrip.", gstrMyTitle, "T,XC,XD,XT,TS,Z Group Scrip.", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return False

                    End If
                ElseIf mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_NSE_VALUE Then
                    If mobjOrderEntry.SecurityInfo IsNot Nothing AndAlso mobjOrderEntry.SecurityInfo.Series.Trim().ToUpper() = "BE" Then
                        If MessageBox_Show(Me.ParentForm, "Do you want to place an Order in 'BE' Group Scrip.", gstrMyTitle, "BE Group Scrip.", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return False
                    End If
                End If

            End If
            ' The first save passes False as the third argument. The error 9 path below may repeat
            ' the call with True after the user agrees.
            lintRetValue = mobjOrderEntry.SaveOrder(lstrErrorMessage, lintErrorNumber, False, False, chkIsSOR.Checked)
            ' Reaching state 3 marks the order as entered, so repeated clicks do nothing.
            If mobjOrderEntry.OrderEntryState = 3 Then
                mlbnOrderEntered = True
            End If
            ' Error 9 whose message contains "MAX" in any case, with a volume entered, asks
            ' whether to proceed. Either answer sets lblnWarning so the same message is not shown
            ' a second time below.
            If lintErrorNumber = 9 AndAlso txtVolume.Text.Length > 0 Then
                If lstrErrorMessage IsNot Nothing AndAlso lstrErrorMessage.Length > 0 AndAlso UCase(lstrErrorMessage).IndexOf("MAX") >= 0 Then
                    If MessageBox_Show(Me.ParentForm, lstrErrorMessage & vbCrLf & " Do you want to proceed ?", gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        lintRetValue = mobjOrderEntry.SaveOrder(lstrErrorMessage, lintErrorNumber, True, False, chkIsSOR.Checked)
                        lblnWarning = True
                    Else
                        lblnWarning = True
                    End If
                End If
            End If
            ' For new and internal arbitrage orders, a checked retain-client box remembers this
            ' back office id for the next order. An unchecked box clears it unless the pro client
            ' box is checked.
            If RETAIN_CLIENT Then
                If mobjOrderEntry.Mode = BuySellModes.NEW_ORDER OrElse mobjOrderEntry.Mode = BuySellModes.ARBITRAGE_INTERNAL Then
                    If chkRetainClient.Checked Then
                        If BACKOFFICE_ID_OF_PREVIOUS_ORDER = "" OrElse Not BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlBackOfficeId.SubUserDetail Then
                            BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlBackOfficeId.SubUserDetail
                        End If
                        SetParticipantCodeOnBackOfficeIDChanged()
                    Else
                        If Not chkProClient.Checked Then
                            BACKOFFICE_ID_OF_PREVIOUS_ORDER = ""
                        End If
                    End If
                End If
            End If
            ' The client type is recorded whatever the outcome of the save.
            CLIENT_TYPE_OF_PREVIOUS_ORDER = cboInstitutionalClient.Text
            ' A successful save that left state 2 for a non-bulk order locks the inputs,
            ' optionally shows the details window, adds a confirm hint to the grandparent's
            ' caption and focuses the confirm label.
            If lintRetValue AndAlso mobjOrderEntry.OrderEntryState = 2 AndAlso Not mobjOrderEntry.UsedForBulkOrders Then
                If mobjOrderEntry.Mode = BuySellModes.MODIFY Then
                    EnableDisableEditableControls(False)
                Else
                    EnableDisableControls(False)
                End If
                If gblnShowOrderDetails Then ShowOrderDetails(mobjOrderEntry.Mode)
                If gblnCustomOrderEntryKeys AndAlso gstrOrderKey2 <> "" Then
                    ' The hint names the configured custom key when one is set, otherwise Ctrl
                    ' when that option is on.
                    Me.Parent.Parent.Text &= " - Press " & gstrOrderKey2 & " To Confirm"
                ElseIf gblnControlOnOrderEntry Then
                    Me.Parent.Parent.Text &= " - Press Ctrl To Confirm"
                End If
                lblConfirm.Visible = True
                lblConfirm.Focus()

            ElseIf lintRetValue = False AndAlso mobjOrderEntry.OrderEntryState = 1 Then
                If mobjOrderEntry.Mode = BuySellModes.MODIFY Then
                    EnableDisableEditableControls(True)
                Else
                    EnableDisableControls(True)
                End If
                lblConfirm.Visible = False
            End If
            ' Skipped when the MAX prompt already showed this message.
            If Not lblnWarning AndAlso lstrErrorMessage IsNot Nothing AndAlso lstrErrorMessage.Length > 0 Then
                If lintErrorNumber = 0 Then
                    MessageBox_Show(Me.ParentForm, lstrErrorMessage, gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Else
                    MessageBox_Show(Me.ParentForm, lstrErrorMessage, gstrMyTitle, mstrTitle, System.Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
            ' Same error-number-to-control focus rule as ValidateOrder.
            If lintErrorNumber > 0 Then
                If mobjControls IsNot Nothing AndAlso mobjControls.Length > 0 Then
                    If mobjControls(lintErrorNumber) IsNot Nothing Then
                        mobjControls(lintErrorNumber).Focus()
                    End If
                End If
            End If
            ' Bulk orders stop at state 2. The values go to listeners through ReturnOrderValues
            ' and the control hides, returning False whatever lintRetValue was.
            If mobjOrderEntry.UsedForBulkOrders AndAlso mobjOrderEntry.OrderEntryState = 2 Then
                RaiseEvent ReturnOrderValues(mobjOrderEntry.GetValues())
                Me.Hide()
                Return False
            End If
            ' State 3 hides this control, its parent and any open details window, then hands focus
            ' to another window.
            If mobjOrderEntry.OrderEntryState = 3 Then
                Me.Hide()
                If gblnShowOrderDetails Then
                    If mobjOrderDetails IsNot Nothing Then
                        mobjOrderDetails.Close()
                    End If
                End If
                If Me.Parent IsNot Nothing Then
                    Me.Parent.Visible = False
                End If
                If mobjOrderEntry.Mode <> BuySellModes.MODIFY Then
                    ' New orders give focus to the active popup window when it is visible,
                    ' otherwise to the active MDI child, otherwise to the MDI main form. Modify
                    ' mode raises SetFocusToOrderBook instead.
                    If Not gfrmPopupWinColl Is Nothing Then
                        Dim lfrmForm As Form
                        lfrmForm = CType(gfrmPopupWinColl.Item(gstrActivePopupWin), GUI.cmpForm)
                        If lfrmForm IsNot Nothing AndAlso lfrmForm.Visible Then
                            Call Putfocus(lfrmForm.Handle.ToInt64)
                            Return lintRetValue
                        End If
                    End If

                    If gfrmMDIMain.ActiveMdiChild IsNot Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> System.IntPtr.Zero Then
                        Call Putfocus(gfrmMDIMain.ActiveMdiChild.Handle.ToInt64)
                    Else
                        Call Putfocus(gfrmMDIMain.Handle.ToInt64)
                    End If
                Else
                    RaiseEvent SetFocusToOrderBook()
                End If
            End If
        End If
        Return lintRetValue
    End Function


    ''' <summary>
    ''' A mode value of 1 shows the details without highlights. Any other mode compares against
    ''' mobjOldOrderEntry and passes the indexes of the changed fields to frmOrderDetails.
    ''' </summary>
    Private Sub ShowOrderDetails(ByVal pintAddOrder As Integer)
        Dim lblnControlsCollection() As Integer
        SetOrderDetailNamesForDisplay()
        SetOrderDetailValuesForDisplay(mobjOrderEntry)
        If pintAddOrder = 1 Then
            mobjOrderDetails = New frmOrderDetails(mobjParameterNames, mobjParameterValues, Nothing)
        Else
            lblnControlsCollection = CompareOrderDetailForChanges(mobjOldOrderEntry)
            mobjOrderDetails = New frmOrderDetails(mobjParameterNames, mobjParameterValues, lblnControlsCollection)
        End If
        mobjOrderDetails.MdiParent = gfrmMDIMain
        mobjOrderDetails.Location = New Point(300, 300)
        mobjOrderDetails.Show()
        mobjOrderDetails.SetSize()

    End Sub

    ''' <summary>
    ''' Fills the value array in the same index order that SetOrderDetailNamesForDisplay uses for
    ''' names; the two arrays are read as pairs.
    ''' </summary>
    Private Sub SetOrderDetailValuesForDisplay(ByVal pobjOrderEntry As CashOrderEntry)
        Array.Clear(mobjParameterValues, 0, mobjParameterValues.Length - 1)
        If pobjOrderEntry IsNot Nothing Then
            mobjParameterValues(0) = pobjOrderEntry.BuySellIndicator
            mobjParameterValues(1) = pobjOrderEntry.Exchange
            mobjParameterValues(2) = pobjOrderEntry.Symbol
            mobjParameterValues(3) = pobjOrderEntry.Series
            mobjParameterValues(4) = pobjOrderEntry.Volume
            mobjParameterValues(5) = pobjOrderEntry.DisclosedVolume
            mobjParameterValues(6) = pobjOrderEntry.Price
            mobjParameterValues(7) = pobjOrderEntry.TriggerPrice
            ' The back office id is taken from the control, not from the order entry object.
            mobjParameterValues(8) = CStr(ctlBackOfficeId.SubUserDetail)
            mobjParameterValues(9) = pobjOrderEntry.OrderRetentionStatus
            mobjParameterValues(10) = pobjOrderEntry.BookType
            mobjParameterValues(11) = pobjOrderEntry.InstitutionalClient
            mobjParameterValues(12) = CStr(pobjOrderEntry.Delivery)
            mobjParameterValues(13) = CStr(pobjOrderEntry.ImmediateOrCancel)
            mobjParameterValues(14) = CStr(pobjOrderEntry.BlockDeal)
        End If
    End Sub

    Private Sub SetOrderDetailNamesForDisplay()
        mobjParameterNames(0) = "BuySellIndicator"
        mobjParameterNames(1) = "Exchange"
        mobjParameterNames(2) = "Symbol"
        mobjParameterNames(3) = "Series"
        mobjParameterNames(4) = "Volume"
        mobjParameterNames(5) = "DisclosedVolume"
        mobjParameterNames(6) = "Price"
        ' The trigger price name slot is blanked when the trigger box is disabled.
        If txtTriggerPrice.Enabled = True Then
            mobjParameterNames(7) = "TriggerPrice"
        Else
            mobjParameterNames(7) = ""
        End If
        mobjParameterNames(8) = "BackOfficeId"
        mobjParameterNames(9) = "OrderRetentionStatus"
        mobjParameterNames(10) = "BookType"
        mobjParameterNames(11) = "Client Type"
        mobjParameterNames(12) = "Delivery"
        mobjParameterNames(13) = "ImmediateOrCancel"
        mobjParameterNames(14) = "BlockDeal"
    End Sub

    ''' <summary>
    ''' Returns the indexes of fields that differ from the old order: volume, price, disclosed
    ''' volume, book type against OrderType, trigger price only while its box is enabled, and
    ''' delivery. Example: volume "100" against old " 100 " compares equal after trimming, while
    ''' price "10.5" against "10.6" adds 6, giving {6}. Delivery is compared without trimming.
    ''' </summary>
    Private Function CompareOrderDetailForChanges(ByVal pobjOldOrderEntryObject As ChangedOrderDetails) As Integer()
        Dim llstControls As New ArrayList
        If mobjParameterValues(4).Trim <> pobjOldOrderEntryObject.Volume.Trim Then
            llstControls.Add(4)
        End If
        If mobjParameterValues(6).Trim <> pobjOldOrderEntryObject.Price.Trim Then
            llstControls.Add(6)
        End If
        If mobjParameterValues(5).Trim <> pobjOldOrderEntryObject.DisclosedVolume.Trim Then
            llstControls.Add(5)
        End If
        If mobjParameterValues(10).Trim <> pobjOldOrderEntryObject.OrderType.Trim Then
            llstControls.Add(10)
        End If
        If txtTriggerPrice.Enabled = True Then
            If mobjParameterValues(7).Trim <> pobjOldOrderEntryObject.TriggerPrice.Trim Then
                llstControls.Add(7)
            End If
        End If
        If mobjParameterValues(12) <> pobjOldOrderEntryObject.Delivery Then

            llstControls.Add(12)
        End If
        Return CType(llstControls.ToArray(GetType(Integer)), Integer())

    End Function

    ''' <summary>
    ''' While an order waits for confirmation (state 2) this returns True without validating again;
    ''' otherwise it runs the normal validation.
    ''' </summary>
    Public Function ValidateArbitrageOrder() As Boolean Implements IBuySellControl.ValidateArbitrageOrder
        If mobjOrderEntry.OrderEntryState = 2 Then
            Return True
        Else
            Return ValidateOrder()
        End If
    End Function

    Private Sub btnSaveModifiedOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveModifiedOrder.Click
        ' Saves run under mobjLockObject, the same lock the new-order save button uses.
        SyncLock mobjLockObject
            SaveOrder()
        End SyncLock
    End Sub

    Private Sub btnSaveOrder_Click(sender As Object, e As EventArgs) Handles btnSaveOrder.Click
        ' Internal arbitrage orders are not saved here; the Enter key is passed on through
        ' SaveArbitrageOrder to the listener.
        If (mobjOrderEntry.Mode = BuySellModes.ARBITRAGE_INTERNAL) Then
            RaiseEvent SaveArbitrageOrder(Keys.Enter)
        Else
            SyncLock mobjLockObject
                SaveOrder()
            End SyncLock
        End If

    End Sub

#End Region

End Class
