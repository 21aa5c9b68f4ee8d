' Saves a futures order from the buy/sell control and fills its book-type, validity and
' client-type lists according to exchange and market. SaveOrder copies the control values into
' mobjOrderEntry and asks the user about banned underlyings. It saves through
' mobjOrderEntry.SaveOrder and saves again with override flags when the user accepts a quantity or
' protection warning. It then updates the remembered client, switches the UI to the confirm step
' or back to editing, reports the message, and moves focus to the failing control. When the order
' reaches Confirmation it hides the control and hands focus back to the main window.
' mlbnOrderEntered and mblnIsMaxQtyValidationDone keep their values between calls, so the result
' of one call decides how the next one behaves.
Option Strict Off
Option Explicit On

Imports BoUtility
Imports System.Math
Imports System.Runtime.InteropServices
Imports DTCommunication
Imports Utilities
Imports Constants.General
Imports Constants.FaultInfo
Imports System.Drawing.Bitmap
Imports Chart.Indicators
Imports MyColorConfiguration

Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

    ''' <summary>
    ''' Works only while mlbnOrderEntered is False. Once an order reaches Confirmation, every later
    ''' call does nothing and returns False. Any early Exit Function also returns the default False.
    ''' </summary>
    Public Function SaveOrder() As Boolean Implements IBuySellControl.SaveOrder
        Dim lblnSuccess As Boolean
        Dim lblnRetainFocus As Boolean
        Dim llngError As Integer
        Dim lstrValidationMessage As String = ""
        Dim lstrKey As String
        llngError = 0
        lblnRetainFocus = False
        If mlbnOrderEntered = False Then
            lstrKey = CurrentKey
            ' The control values must be copied into mobjOrderEntry first, because the exchange,
            ' market and contract checks below read them from that object.
            SetValuesFromControl()
            ' The banned-underlying prompt applies only to BSE or NSE derivative orders that are
            ' not in Arbitrage state. ContractInfo is cast to the contract class of that exchange.
            If (mobjOrderEntry.ExchangeID = EX_BSE_VALUE OrElse mobjOrderEntry.ExchangeID = EX_NSE_VALUE) AndAlso mobjOrderEntry.MarketID = MKT_DERIVATIVE_VALUE AndAlso mobjOrderEntry.OrderEntryState <> enmOrderEntryState.Arbitrage Then
                If mobjOrderEntry.ExchangeID = EX_BSE_VALUE AndAlso Not mobjOrderEntry.ContractInfo Is Nothing AndAlso CType(mobjOrderEntry.ContractInfo, Utilities.BSEContract).IsInBannedPeroid = True Then
                    'For BSE F&O Underlying Scrip Ban Popup
                    If MessageBox_Show(Me.ParentForm, "The Underlying Scrip is in Banned Period. Do you still want to continue?", gstrMyTitle, mstrTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.No Then
                        ' Answering No abandons the save before anything is submitted, so the
                        ' function returns False.
                        Exit Function
                    End If
                ElseIf mobjOrderEntry.ExchangeID = EX_NSE_VALUE AndAlso Not mobjOrderEntry.ContractInfo Is Nothing AndAlso CType(mobjOrderEntry.ContractInfo, Utilities.NSEContract).IsInBannedPeroid = True Then
                    If MessageBox_Show(Me.ParentForm, "The Underlying Scrip is in Banned Period. Do you still want to continue?", gstrMyTitle, mstrTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.No Then
                        Exit Function
                    End If
                End If
            End If


            mobjOrderEntry.SetScriptInfoDetails()
            ' lstrValidationMessage and llngError are read back after this call. The error number
            ' selects which prompt and which focused control follow.
            lblnSuccess = mobjOrderEntry.SaveOrder(lstrValidationMessage, llngError, mblnIsMaxQtyValidationDone, False, True, False)
            If mobjOrderEntry.OrderEntryState = enmOrderEntryState.Confirmation Then
                ' Setting this flag blocks re-entry, so pressing save again cannot submit the
                ' order twice.
                mlbnOrderEntered = True
            End If
            ' Error 9 with a volume entered: a message containing MAX always prompts, while one
            ' containing MIN prompts only if no quantity warning has been accepted yet. For
            ' example, if the user answers Yes to "...MAX...", the order is saved again with the
            ' third argument True and the flag becomes True. A later MIN warning then skips this
            ' prompt.
            If llngError = 9 AndAlso txtVolume.Text.Length > 0 Then
                If (Not lstrValidationMessage Is Nothing AndAlso lstrValidationMessage.Length > 0 AndAlso UCase(lstrValidationMessage).IndexOf("MAX") >= 0) OrElse (UCase(lstrValidationMessage).IndexOf("MIN") >= 0 AndAlso mblnIsMaxQtyValidationDone = False) Then
                    If MessageBox_Show(Me.ParentForm, lstrValidationMessage + vbCrLf + " Do you want to proceed ?", gstrMyTitle, mstrTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                        lblnSuccess = mobjOrderEntry.SaveOrder(lstrValidationMessage, llngError, True, True, True, False)
                        mblnIsMaxQtyValidationDone = True
                    Else
                        mblnIsMaxQtyValidationDone = False
                    End If
                End If
            End If
            ' Error 10 with a price entered and a "PROT %" message: the order is saved again only
            ' on Yes, with the fourth argument True and the fifth False. Both answers set
            ' lblnRetainFocus, which suppresses the final message box.
            If llngError = 10 AndAlso txtPrice.Text.Length > 0 Then
                If Not lstrValidationMessage Is Nothing AndAlso lstrValidationMessage.Length > 0 AndAlso UCase(lstrValidationMessage).IndexOf("PROT %") >= 0 Then
                    If MessageBox_Show(Me.ParentForm, lstrValidationMessage + vbCrLf + " Do you want to proceed ?", gstrMyTitle, mstrTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                        lblnSuccess = mobjOrderEntry.SaveOrder(lstrValidationMessage, llngError, True, True, False, False)
                        lblnRetainFocus = True
                    Else
                        lblnRetainFocus = True
                    End If
                End If
            End If
            ' Error 90 needs both volume and price, and prompts only while no quantity warning has
            ' been accepted. On Yes it saves again and passes the flag, which is still False here,
            ' as the third argument.
            If llngError = 90 AndAlso txtVolume.Text.Length > 0 AndAlso txtPrice.Text.Trim().Length > 0 AndAlso mblnIsMaxQtyValidationDone = False Then
                If (Not lstrValidationMessage Is Nothing AndAlso lstrValidationMessage.Length > 0 AndAlso UCase(lstrValidationMessage).IndexOf("MAX") >= 0) OrElse UCase(lstrValidationMessage).IndexOf("MIN") >= 0 Then
                    If MessageBox_Show(Me.ParentForm, lstrValidationMessage + vbCrLf + " Do you want to proceed ?", gstrMyTitle, mstrTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                        lblnSuccess = mobjOrderEntry.SaveOrder(lstrValidationMessage, llngError, mblnIsMaxQtyValidationDone, True, True, False)
                        mblnIsMaxQtyValidationDone = True
                    Else
                        mblnIsMaxQtyValidationDone = False
                    End If
                End If
            End If

            ' For new orders and trading positions, a ticked retain box remembers the current
            ' sub-user detail for the next order. An unticked box clears it unless the pro-client
            ' box is ticked.
            If RETAIN_CLIENT Then
                If mobjOrderEntry.Mode = OrderEntry.enmSaveMode.CreateOrder OrElse mobjOrderEntry.Mode = OrderEntry.enmSaveMode.CreateTradingPosition Then
                    If chkRetainClient.Checked Then
                        If BACKOFFICE_ID_OF_PREVIOUS_ORDER = "" OrElse BACKOFFICE_ID_OF_PREVIOUS_ORDER <> ctlBackOfficeId.SubUserDetail Then
                            BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlBackOfficeId.SubUserDetail
                        End If
                    Else
                        If Not chkProClient.Checked Then
                            BACKOFFICE_ID_OF_PREVIOUS_ORDER = ""
                        End If
                    End If
                End If
            End If
            ' The client type is remembered after every save attempt that reaches this point,
            ' whether it succeeded or not.
            CLIENT_TYPE_OF_PREVIOUS_ORDER = cboClientType.Text

            ' A successful save in Arbitrage state that is not part of a bulk order locks the
            ' editable fields and shows the confirm label. In every mode other than
            ' without-confirmation, the remaining controls are locked as well.
            If lblnSuccess = True AndAlso mobjOrderEntry.OrderEntryState = enmOrderEntryState.Arbitrage AndAlso mobjOrderEntry.UsedForBulkOrders = False Then
                If mobjOrderEntry.Mode = OrderEntry.enmSaveMode.CreateOrderWithoutConfirmation Then
                    EnableDisableEditableControls(False)
                Else
                    EnableDisableEditableControls(False)
                    EnableDisableControls(False)
                End If
                If gblnShowOrderDetails = True Then
                    ShowOrderDetails(mobjOrderEntry.Mode)
                End If
                ' Appends a confirm-key hint to the text of the grandparent container. A custom
                ' second order key takes priority over the Ctrl hint.
                If gblnCustomOrderEntryKeys AndAlso gstrOrderKey2 <> "" Then
                    Me.Parent.Parent.Text = Me.Parent.Parent.Text + " - Press " & gstrOrderKey2 & " To Confirm"
                ElseIf gblnControlOnOrderEntry = True Then
                    Me.Parent.Parent.Text = Me.Parent.Parent.Text + " - Press Ctrl To Confirm"
                End If
                lblConfirm.Visible = True
                lblConfirm.Focus()
            ElseIf lblnSuccess = False AndAlso mobjOrderEntry.OrderEntryState = enmOrderEntryState.Modification Then
                If mobjOrderEntry.Mode = OrderEntry.enmSaveMode.CreateOrderWithoutConfirmation Then
                    EnableDisableEditableControls(True)
                Else
                    EnableDisableControls(True)
                End If
                lblConfirm.Visible = False
            End If
            ' The message is shown as a warning when llngError is 0 and as information otherwise.
            ' It is skipped after the PROT prompt, which has already shown it.
            If Not lblnRetainFocus AndAlso lstrValidationMessage IsNot Nothing AndAlso lstrValidationMessage.Length > 0 Then
                If llngError = 0 Then
                    MessageBox_Show(Me.ParentForm, lstrValidationMessage, gstrMyTitle, Me.Text, MessageBoxIcon.Exclamation)
                Else
                    MessageBox_Show(Me.ParentForm, lstrValidationMessage, gstrMyTitle, Me.Text, MessageBoxIcon.Information)
                End If
            End If

            ' mobjControls is indexed by the error number, so error 9 focuses whichever control is
            ' stored at index 9. Error 90 moves no focus.
            If llngError > 0 Then
                If Not mobjControls Is Nothing AndAlso mobjControls.Length > 0 Then
                    If llngError <> 90 Then
                        If (Not mobjControls(llngError) Is Nothing) Then
                            CType(mobjControls(llngError), System.Windows.Forms.Control).Focus()
                        End If
                    End If
                End If
            End If
            ' Bulk-order entries that are not modifications pass their values to the listener
            ' through ReturnOrderValues and hide the control. Exit Function here returns the
            ' default False, not lblnSuccess.
            If mobjOrderEntry.UsedForBulkOrders AndAlso mobjOrderEntry.OrderEntryState <> enmOrderEntryState.Modification Then
                RaiseEvent ReturnOrderValues(mobjOrderEntry.GetValues)
                Me.Hide()
                Exit Function
            ElseIf mobjOrderEntry.OrderEntryState = enmOrderEntryState.Confirmation Then
                EnableDisableEditableControls(True)
                EnableDisableControls(True)
                Me.Hide()

                If gblnShowOrderDetails = True Then
                    If Not mobjOrderDetails Is Nothing Then
                        mobjOrderDetails.Close()
                    End If
                End If

                If Not Me.Parent Is Nothing Then
                    Me.Parent.Visible = False
                End If

                If mobjOrderEntry.Mode <> OrderEntry.enmSaveMode.CreateOrderWithoutConfirmation Then
                    ' If the active popup is the order list or market-by-price window and it is
                    ' visible with a valid handle, focus returns there and the function ends.
                    If Not gfrmPopupWinColl Is Nothing AndAlso (gstrActivePopupWin = "frmListOrders" OrElse gstrActivePopupWin = "frmMarketByPrice") Then
                        Dim lfrmForm As GUI.cmpForm
                        lfrmForm = gfrmPopupWinColl.Item(gstrActivePopupWin)
                        If Not lfrmForm Is Nothing AndAlso lfrmForm.Visible AndAlso lfrmForm.Handle <> IntPtr.Zero Then
                            Putfocus(lfrmForm.Handle)
                            Return lblnSuccess
                        End If
                    End If
                    If Not gfrmMDIMain.ActiveMdiChild Is Nothing AndAlso gfrmMDIMain.ActiveMdiChild.Visible AndAlso gfrmMDIMain.ActiveMdiChild.Handle <> IntPtr.Zero Then
                        Putfocus(gfrmMDIMain.ActiveMdiChild.Handle)
                    Else
                        Putfocus(gfrmMDIMain.Handle)
                    End If
                Else
                    ' In without-confirmation mode, the listener moves focus through
                    ' SetFocusToOrderBook instead.
                    RaiseEvent SetFocusToOrderBook()
                End If
            End If
        End If
        Return lblnSuccess
    End Function

    ''' <summary>
    ''' In Arbitrage state no validation runs and the result is True. In every other state the
    ''' result comes from ValidateOrder.
    ''' </summary>
    Public Function ValidateArbitrageOrder() As Boolean Implements IBuySellControl.ValidateArbitrageOrder
        If mobjOrderEntry.OrderEntryState = enmOrderEntryState.Arbitrage Then
            Return True
        Else
            Return ValidateOrder()
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the book-type list from the exchange id. For example, BSE with a non-spread
    ''' contract gives Limit, PF-conv and SL, plus RollOver for a without-confirmation SLB future.
    ''' NMCE and USE give Limit, PF-conv and non-converting stop-loss. DGCX gives Limit, PF-conv and
    ''' SL. Every other exchange gives RL, adding SL and PF-conv only for non-spread contracts.
    ''' </summary>
    Private Sub FillBookType(ByVal pstrExchange As String)
        cboBookType.Items.Clear()
        Dim lstrExchangeId As String
        lstrExchangeId = gobjUtilityEMS.GetExchangeId(pstrExchange)
        If lstrExchangeId = EX_BSE_VALUE OrElse lstrExchangeId = EX_NMCE_VALUE OrElse lstrExchangeId = gobjUtilityEMS.GetExchangeId(EX_USE) Then
            cboBookType.Items.Add(ORDER_TYPE_LIMIT)
            If lstrExchangeId = EX_BSE_VALUE AndAlso gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_CURRENCY_VALUE Then
                cboBookType.Items.Remove(ORDER_TYPE_PF_KILL)
            End If
            cboBookType.Items.Add(ORDER_TYPE_PF_CONV)
            If lstrExchangeId = EX_BSE_VALUE Then
                If mobjOrderEntry.ContractInfo Is Nothing OrElse mobjOrderEntry.ContractInfo.IsSpreadContract = False Then
                    cboBookType.Items.Add(ORDER_TYPE_SL)
                Else
                    ' A BSE spread contract drops PF-conv, leaving Limit as the only standard
                    ' type.
                    cboBookType.Items.Remove(ORDER_TYPE_PF_CONV)
                End If
                If Not mobjOrderEntry Is Nothing AndAlso mobjOrderEntry.Mode = OrderEntry.enmSaveMode.CreateOrderWithoutConfirmation AndAlso mobjOrderEntry.InstrumentName = INSTRUMENT_TYPE_SLB_FUTURE Then
                    cboBookType.Items.Add(ORDER_TYPE_RollOver)
                Else
                    cboBookType.Items.Remove(ORDER_TYPE_RollOver)
                End If
            Else
                cboBookType.Items.Add(ORDER_TYPE_STOPLOSS_NONCONV)
            End If
        ElseIf lstrExchangeId = EX_DGCX_VALUE Then
            cboBookType.Items.Add(ORDER_TYPE_LIMIT)
            cboBookType.Items.Add(ORDER_TYPE_PF_CONV)
            cboBookType.Items.Add(ORDER_TYPE_SL)
        Else
            cboBookType.Items.Add(ORDER_TYPE_RL)
            If mobjOrderEntry.ContractInfo Is Nothing OrElse mobjOrderEntry.ContractInfo.IsSpreadContract = False Then
                cboBookType.Items.Add(ORDER_TYPE_SL)
                cboBookType.Items.Add(ORDER_TYPE_PF_CONV)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the validity list from the exchange and market ids and then selects the first
    ''' entry. For example, BSE gives Day, IOC and FOK. DGCX adds cancel-on-logout before FOK, and
    ''' GTC and GTD follow when the market is currency. NCDEX gives GTC and IOC.
    ''' </summary>
    Private Sub FillGoodTillCancel(ByVal pstrExchange As String, ByVal pstrMarket As String)
        cboGoodTillCancel.Items.Clear()
        Dim lstrExchangeId As String
        Dim lstrMarketId As String
        lstrExchangeId = gobjUtilityEMS.GetExchangeId(pstrExchange)
        lstrMarketId = gobjUtilityEMS.GetMarketId(pstrMarket, "")
        If (lstrExchangeId = EX_BSE_VALUE OrElse lstrExchangeId = EX_INDIAINX_VALUE OrElse lstrExchangeId = EX_DGCX_VALUE) Then
            cboGoodTillCancel.Items.Add(GOOD_FOR_A_DAY)
            cboGoodTillCancel.Items.Add(Constants.OrderConstants.PARAMORDERIOC)
            If lstrExchangeId = EX_DGCX_VALUE Then
                cboGoodTillCancel.Items.Add(CANCEL_ON_LOGOUT)
            End If
            cboGoodTillCancel.Items.Add(FILL_OR_KILL)


        End If

        If lstrExchangeId = EX_NCDEX_VALUE Then
            cboGoodTillCancel.Items.Add(GOOD_TILL_CANCEL)
            cboGoodTillCancel.Items.Add(Constants.OrderConstants.PARAMORDERIOC)
        End If
        ' GTC is added for currency markets on any exchange except NCDEX, BSE and USE. NCDEX has
        ' already received GTC above, so this check prevents a duplicate entry.
        If lstrExchangeId <> EX_NCDEX_VALUE Then
            If lstrExchangeId <> EX_BSE_VALUE AndAlso lstrExchangeId <> gobjUtilityEMS.GetExchangeId(EX_USE) AndAlso lstrMarketId = MKT_CURRENCY_VALUE Then
                cboGoodTillCancel.Items.Add(GOOD_TILL_CANCEL)
            End If
        End If
        If lstrExchangeId <> EX_BSE_VALUE AndAlso lstrExchangeId <> gobjUtilityEMS.GetExchangeId(EX_USE) AndAlso lstrMarketId = MKT_CURRENCY_VALUE Then
            cboGoodTillCancel.Items.Add(GOOD_TILL_DAYS)
        End If
        ' NSE discards everything added above and offers only IOC for its currency and derivative
        ' markets. Any other NSE market is left with an empty list.
        If lstrExchangeId = EX_NSE_VALUE Then
            cboGoodTillCancel.Items.Clear()
            If lstrMarketId = MKT_CURRENCY_VALUE Then
                cboGoodTillCancel.Items.Add(Constants.OrderConstants.PARAMORDERIOC)
            ElseIf lstrMarketId = MKT_DERIVATIVE_VALUE Then
                cboGoodTillCancel.Items.Add(Constants.OrderConstants.PARAMORDERIOC)
            End If

        End If
        ' An exchange and market offered no validity (no exchange yet, NMCE) leave the list empty.
        If cboGoodTillCancel.Items.Count > 0 Then cboGoodTillCancel.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Rebuilds the client-type list. Every exchange except BSE gets a blank first entry, and
    ''' INSTITUTION appears only when mblnInstitutionalClient is set. Every combination except pro
    ''' with institutional presets the text to CLIENT.
    ''' </summary>
    Private Sub FillClientTypes()
        If PRO_CLIENT_INDICATOR AndAlso mblnInstitutionalClient Then
            cboClientType.Items.Clear()
            If mobjOrderEntry.Exchange <> Constants.General.EX_BSE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(Constants.General.INSTITUTION)
            cboClientType.Items.Add(Constants.General.CLIENT)
            cboClientType.Items.Add(Constants.General.SPLCLI)
        ElseIf PRO_CLIENT_INDICATOR AndAlso mblnInstitutionalClient = False Then
            cboClientType.Items.Clear()
            If mobjOrderEntry.Exchange <> Constants.General.EX_BSE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(Constants.General.CLIENT)
            cboClientType.Items.Add(Constants.General.SPLCLI)
            cboClientType.Text = Constants.General.CLIENT
        ElseIf PRO_CLIENT_INDICATOR = False AndAlso mblnInstitutionalClient Then
            cboClientType.Items.Clear()
            If mobjOrderEntry.Exchange <> Constants.General.EX_BSE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(Constants.General.INSTITUTION)
            cboClientType.Items.Add(Constants.General.CLIENT)
            cboClientType.Items.Add(Constants.General.SPLCLI)
            cboClientType.Text = Constants.General.CLIENT
        ElseIf PRO_CLIENT_INDICATOR = False AndAlso mblnInstitutionalClient = False Then
            cboClientType.Items.Clear()
            If mobjOrderEntry.Exchange <> Constants.General.EX_BSE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(Constants.General.CLIENT)
            cboClientType.Items.Add(Constants.General.SPLCLI)
            cboClientType.Text = Constants.General.CLIENT
        End If
        ' A DMA login removes CLIENT and selects INSTITUTION. Otherwise, if nothing is selected in
        ' a non-empty list, the text falls back to CLIENT.
        If LoginBackOfficeIdControl.BackOffice.IS_DMA Then
            cboClientType.Items.Remove(Constants.General.CLIENT)
            cboClientType.SelectedItem = Constants.General.INSTITUTION
        ElseIf cboClientType.SelectedIndex = -1 AndAlso cboClientType.Items.Count > 0 Then
            cboClientType.Text = Constants.General.CLIENT
        End If

    End Sub
End Class
