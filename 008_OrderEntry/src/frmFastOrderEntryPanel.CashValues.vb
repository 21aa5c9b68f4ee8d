' Handles cash (equity) order entry on the fast order panel. It routes keys, fills the book-type
' and client-type lists for the current exchange, copies control values into mobjCashOrderInfo,
' and turns that object into two parallel 42-slot name and value arrays. State shared by the
' methods: mintExchangeId, mintMarketId, Mode, mobjCashOrderInfo and mobjDerOrderInfo. Call order
' matters: ValidateOrderCash runs SetValuesFromControlCash first, and GetValuesCash reads what
' that step stored. GetNamesCash and GetValuesCash must fill the same indices, because slot n of
' one array labels slot n of the other.
Option Explicit On

Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Utilities
Imports OrderEntry.BuySellCashControl
Imports Constants
Imports Constants.General
Imports Infrastructure

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

#Region " Fields "

#End Region

#Region " EventHandlers "

    ''' <summary>
    ''' Key handler for the panel's controls. It acts only when no earlier handler has marked the
    ''' key handled. Enter saves the order, using the cash path when IsEquityOrder is True and the
    ''' contract path otherwise. Escape closes the form, and Delete is swallowed with no action.
    ''' Ctrl+Tab moves focus to the MDI order form, and every other key goes to the MDI main form's
    ''' key handler.
    ''' </summary>
    Private Sub ControlKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not e.Handled Then
            If e.KeyCode = Keys.Enter Then
                ' The log line carries the time plus milliseconds, because two Enter presses can
                ' fall within the same second.
                Logger.WriteLog("FastOrder entry SaveOrder Called from ControlKeyDown." & Now.ToString & ":" & Now.Millisecond.ToString())
                If IsEquityOrder = True Then
                    SaveOrderCash()
                Else
                    SaveOrderContract()
                End If
                ' Marks Enter as consumed once the save has run.
                e.Handled = True
            ElseIf e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Escape Then
                ' Delete shares this branch only so it is marked handled; only Escape closes the
                ' form.
                If e.KeyCode = Keys.Escape Then Me.Close()
                e.Handled = True
            ElseIf e.Control = True And e.KeyCode = Keys.Tab Then
                ' Handled is left False here, so Ctrl+Tab can still be processed after focus
                ' moves.
                gfrmMDIMain.setFocusToOrdFormParent()
            Else
                ' Any key not matched above is passed on unchanged, so shortcuts of the main
                ' window still work while this panel has focus.
                gfrmMDIMain.frmMDI_KeyDown(sender, e)
            End If
        End If
    End Sub

#End Region

#Region " FillBookTypes "

    ''' <summary>
    ''' The cash list always starts with RL, SL and PF_KILL in that order. OCO is added only when
    ''' mintExchangeId equals General.ORDER_TYPE_OCO_VALUE. Setting SelectedIndex to 0 always
    ''' selects RL.
    ''' </summary>
    Private Sub FillBookTypeCash()
        cboBookType.Items.Clear()
        cboBookType.Items.Add(ORDER_TYPE_RL)
        cboBookType.Items.Add(ORDER_TYPE_SL)
        cboBookType.Items.Add(ORDER_TYPE_PF_KILL)
        If mintExchangeId = General.ORDER_TYPE_OCO_VALUE Then
            cboBookType.Items.Add(ORDER_TYPE_OCO)
        End If
        cboBookType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds the contract book-type list for each exchange. For BSE, a spread contract gives
    ''' LIMIT, PF_KILL, OCO (PF_CONV is added and then removed); any other BSE contract gives LIMIT,
    ''' PF_KILL, PF_CONV, OCO, SL. NMCE and USE give LIMIT, PF_KILL, PF_CONV, STOPLOSS_NONCONV. DGCX
    ''' gives LIMIT, SL, PF_CONV. Every other exchange gets RL, plus SL and PF_CONV unless the
    ''' contract is a spread. Unlike the cash list, no item is selected here.
    ''' </summary>
    Private Sub FillBookTypeContract()
        cboBookType.Items.Clear()
        If mintExchangeId = EX_NMCE_VALUE OrElse mintExchangeId = General.EX_BSE_VALUE _
        OrElse mintExchangeId = EX_USE_VALUE Then
            cboBookType.Items.Add(ORDER_TYPE_LIMIT)
            cboBookType.Items.Add(ORDER_TYPE_PF_KILL)
            cboBookType.Items.Add(ORDER_TYPE_PF_CONV)
            If mintExchangeId = EX_BSE_VALUE Then
                cboBookType.Items.Add(ORDER_TYPE_OCO)
                ' A missing ContractInfo is treated as a non-spread contract, so the null check
                ' keeps SL in the list instead of throwing.
                If mobjDerOrderInfo.ContractInfo IsNot Nothing AndAlso mobjDerOrderInfo.ContractInfo.IsSpreadContract Then
                    cboBookType.Items.Remove(ORDER_TYPE_PF_CONV)
                Else
                    cboBookType.Items.Add(ORDER_TYPE_SL)
                End If
            Else
                cboBookType.Items.Add(ORDER_TYPE_STOPLOSS_NONCONV)
            End If
        Else
            If mintExchangeId = EX_DGCX_VALUE Then
                cboBookType.Items.Add(ORDER_TYPE_LIMIT)
                cboBookType.Items.Add(ORDER_TYPE_SL)
                cboBookType.Items.Add(ORDER_TYPE_PF_CONV)
            Else
                cboBookType.Items.Add(ORDER_TYPE_RL)
                ' The empty Then branch means a spread contract on these exchanges gets only RL.
                If mobjDerOrderInfo.ContractInfo IsNot Nothing AndAlso mobjDerOrderInfo.ContractInfo.IsSpreadContract Then
                Else
                    cboBookType.Items.Add(ORDER_TYPE_SL)
                    cboBookType.Items.Add(ORDER_TYPE_PF_CONV)
                End If

            End If
        End If
    End Sub

#End Region

#Region " FillClientTypes "

    ''' <summary>
    ''' Picks one of four lists from the PRO_CLIENT_INDICATOR and mblnInstitutionalClient
    ''' combinations. INSTITUTION is offered only to institutional users. A leading blank entry is
    ''' added for every exchange except BSE.
    ''' </summary>
    Private Sub FillClientTypes()
        ' This branch leaves Text unset; the fallback at the end of the method then selects
        ' CLIENT.
        If PRO_CLIENT_INDICATOR = True AndAlso mblnInstitutionalClient = True Then
            cboClientType.Items.Clear()
            If mintExchangeId <> EX_BSE_VALUE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(INSTITUTION)
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
        ElseIf PRO_CLIENT_INDICATOR = True AndAlso mblnInstitutionalClient = False Then
            cboClientType.Items.Clear()
            If mintExchangeId <> EX_BSE_VALUE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
            cboClientType.Text = CLIENT
        ElseIf PRO_CLIENT_INDICATOR = False AndAlso mblnInstitutionalClient = True Then
            cboClientType.Items.Clear()
            If mintExchangeId <> EX_BSE_VALUE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(INSTITUTION)
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
            cboClientType.Text = CLIENT
        ElseIf PRO_CLIENT_INDICATOR = False AndAlso mblnInstitutionalClient = False Then
            cboClientType.Items.Clear()
            If mintExchangeId <> General.EX_BSE_VALUE Then
                cboClientType.Items.Add("")
            End If
            cboClientType.Items.Add(CLIENT)
            cboClientType.Items.Add(SPLCLI)
            cboClientType.Text = CLIENT
        End If
        ' Setting Text to CLIENT selects the matching item. The guard on Items.Count keeps the
        ' fallback away from an empty list.
        If cboClientType.SelectedIndex = -1 AndAlso cboClientType.Items.Count > 0 Then cboClientType.Text = Constants.General.CLIENT
    End Sub

#End Region

#Region " GetNames - GetValues - Cash "

    ''' <summary>
    ''' New String(41) creates 42 slots, numbered 0 to 41. Slots 39 to 41 are never assigned in
    ''' either array and stay Nothing. In add mode the edit-only names (19, 20, 27 to 30, 32) are
    ''' set to "", to match the blank values GetValuesCash writes there.
    ''' </summary>
    Public Function GetNamesCash() As String()
        Dim lstrNames As String() = New String(41) {}
        lstrNames(0) = Constants.OrderBean.f_Token
        lstrNames(1) = Constants.OrderBean.f_NseToken
        lstrNames(2) = Constants.OrderBean.f_BseToken
        lstrNames(3) = Constants.OrderBean.f_Destination
        lstrNames(4) = Constants.OrderBean.f_Market
        lstrNames(5) = Constants.OrderBean.f_Symbol
        lstrNames(6) = Constants.OrderBean.f_Series
        lstrNames(7) = Constants.OrderBean.f_Volume
        lstrNames(8) = Constants.OrderBean.f_Price
        lstrNames(9) = Constants.OrderBean.f_TriggerPrice
        lstrNames(10) = Constants.OrderBean.f_DisclosedVolume
        ' Slot 11 takes its name from UserBean, not OrderBean; the same holds for slots 19 and 20
        ' below.
        lstrNames(11) = Constants.UserBean.f_BackOfficeId
        lstrNames(12) = Constants.OrderBean.f_Field3
        lstrNames(13) = Constants.OrderBean.f_BuySellIndicator
        lstrNames(14) = Constants.OrderBean.f_AlphaChar
        lstrNames(15) = Constants.OrderBean.f_ActualApproverId
        lstrNames(16) = Constants.OrderBean.f_VolumeRemaining
        lstrNames(17) = Constants.OrderBean.f_DisclosedVolumeRemaining
        lstrNames(18) = Constants.OrderBean.f_AdminUsId
        ' Slots 19, 20, 26 to 30 and 32 are skipped here and filled by the Mode branch below.
        lstrNames(21) = Constants.OrderBean.f_Status
        lstrNames(22) = Constants.OrderBean.f_ProClientIndicator
        lstrNames(23) = Constants.OrderBean.f_ParticipantType
        lstrNames(24) = Constants.OrderBean.f_IntuitionalClient
        lstrNames(25) = Constants.OrderBean.f_GoodTillDate
        lstrNames(31) = Constants.OrderBean.f_BookType
        lstrNames(35) = Constants.OrderBean.f_BlockDeal
        lstrNames(36) = Constants.OrderBean.f_Reason

        If Mode = BuySellCashControl.MODES.Edit Then
            ' In edit mode the immediate-or-cancel parameter is named only for NSE, matching the
            ' blank value GetValuesCash gives other exchanges.
            If mintExchangeId = EX_NSE_VALUE Then
                lstrNames(26) = Constants.OrderConstants.PARAMORDERIOC
            Else
                lstrNames(26) = ""
            End If
            lstrNames(27) = Constants.OrderBean.f_TransactionCode
            lstrNames(28) = Constants.OrderBean.f_Id
            lstrNames(29) = Constants.OrderBean.f_OrderNumber
            lstrNames(32) = Constants.OrderBean.f_RowState
            lstrNames(30) = Constants.OrderBean.f_Source
            lstrNames(19) = Constants.UserBean.f_Id
            lstrNames(20) = Constants.UserBean.f_LoginId
        Else
            lstrNames(26) = Constants.OrderConstants.PARAMORDERIOC
            lstrNames(27) = ""
            lstrNames(28) = ""
            lstrNames(29) = ""
            lstrNames(32) = ""
            lstrNames(30) = ""
            lstrNames(19) = ""
            lstrNames(20) = ""
        End If
        lstrNames(33) = Constants.OrderBean.f_Segment
        lstrNames(34) = Constants.OrderBean.f_Group
        lstrNames(37) = Constants.OrderBean.f_ApproverRemarks
        lstrNames(38) = Constants.OrderBean.f_SolicitorPeriod
        Return lstrNames
    End Function

    ''' <summary>
    ''' Reads mobjCashOrderInfo, so SetValuesFromControlCash should run first. SecurityInfo must be
    ''' non-null, since its Id and Token are read at once.
    ''' </summary>
    Public Function GetValuesCash() As String()
        Dim lstrValues As String() = New String(41) {}
        lstrValues(0) = CStr(mobjCashOrderInfo.SecurityInfo.Id)
        ' Only one exchange token is real. BSE puts the token in slot 2 and "-1" in slot 1, and
        ' every other exchange does the reverse.
        If mintExchangeId = EX_BSE_VALUE Then
            lstrValues(1) = "-1"
            lstrValues(2) = CStr(mobjCashOrderInfo.SecurityInfo.Token)
        Else
            lstrValues(1) = CStr(mobjCashOrderInfo.SecurityInfo.Token)
            lstrValues(2) = "-1"
        End If
        lstrValues(3) = mintExchangeId.ToString
        lstrValues(4) = mintMarketId.ToString
        ' The comparison ignores case. If the indicator is neither BUY nor SELL, slot 13 stays
        ' Nothing.
        If mstrBuySellIndicator.ToUpper = BUY.ToUpper Then
            lstrValues(13) = BUY_VALUE
        ElseIf mstrBuySellIndicator.ToUpper = SELL.ToUpper Then
            lstrValues(13) = SELL_VALUE
        End If
        lstrValues(5) = mobjCashOrderInfo.Symbol
        lstrValues(6) = mobjCashOrderInfo.Series
        lstrValues(7) = mobjCashOrderInfo.Volume
        lstrValues(16) = mobjCashOrderInfo.VolumeRemaining
        lstrValues(10) = mobjCashOrderInfo.DisclosedVolume
        lstrValues(17) = mobjCashOrderInfo.DisclosedVolumeRemaining
        lstrValues(8) = mobjCashOrderInfo.Price
        lstrValues(9) = mobjCashOrderInfo.TriggerPrice
        lstrValues(11) = mobjCashOrderInfo.BackOfficeId
        If mobjCashOrderInfo.BlockDeal Then
            lstrValues(35) = General.YESNO_Y
        Else
            lstrValues(35) = General.YESNO_N
        End If
        ' OrElse means InstitutionalClient is read only for non-pro orders on BSE. A pro order, or
        ' a BSE order whose InstitutionalClient equals OWN, gets back office "BROKER" (overwriting
        ' the value set above) and flag "2". All other orders get "1".
        If mobjCashOrderInfo.ProClientIndicator OrElse (mintExchangeId = EX_BSE_VALUE AndAlso mobjCashOrderInfo.InstitutionalClient.ToUpper = OWN.ToUpper) Then
            lstrValues(11) = "BROKER"
            lstrValues(22) = "2"
        Else
            lstrValues(22) = "1"
        End If
        lstrValues(24) = mobjCashOrderInfo.InstitutionalClient
        lstrValues(23) = mobjCashOrderInfo.ParticipantCode
        If mobjCashOrderInfo.Delivery Then
            lstrValues(12) = General.YESNO_Y
        Else
            lstrValues(12) = General.YESNO_N
        End If
        lstrValues(14) = mobjCashOrderInfo.AlphaChar
        lstrValues(15) = mobjCashOrderInfo.ActualApproverId
        lstrValues(18) = mobjCashOrderInfo.AdminUsId
        ' A batch order sends status "1"; any other order sends a blank status.
        If mobjCashOrderInfo.BatchOrder Then
            lstrValues(21) = "1"
        Else
            lstrValues(21) = ""
        End If
        ' NSE always sends "0" for good-till-date. Other exchanges map the upper-cased retention
        ' status through CashOrderEntry.GetRetentionTypeId.
        If mintExchangeId = EX_NSE_VALUE Then
            lstrValues(25) = CStr(0)
        Else
            lstrValues(25) = CashOrderEntry.GetRetentionTypeId(mobjCashOrderInfo.OrderRetentionStatus.ToUpper)
        End If
        ' In edit mode the reason is blank, the IOC value is sent only for NSE, and the stored
        ' order identifiers fill slots 19, 20, 27 to 30 and 32. In add mode those slots are blank
        ' and IOC is always "1" or "0".
        If Mode = BuySellCashControl.MODES.Edit Then
            lstrValues(36) = ""
            If mintExchangeId = EX_NSE_VALUE Then
                If mobjCashOrderInfo.ImmediateOrCancel Then
                    lstrValues(26) = "1"
                Else
                    lstrValues(26) = "0"
                End If
            Else
                lstrValues(26) = ""
            End If
            lstrValues(27) = mobjCashOrderInfo.TransactionCode
            lstrValues(28) = mobjCashOrderInfo.OrderId
            lstrValues(29) = mobjCashOrderInfo.OrderNumber
            lstrValues(30) = mobjCashOrderInfo.Source
            lstrValues(32) = mobjCashOrderInfo.RowState
            lstrValues(19) = mobjCashOrderInfo.UserId
            lstrValues(20) = mobjCashOrderInfo.LoginId
        Else
            ' A "^" is always appended, so an empty reason becomes "^".
            lstrValues(36) = mobjCashOrderInfo.Reason & "^"
            If mobjCashOrderInfo.ImmediateOrCancel Then
                lstrValues(26) = "1"
            Else
                lstrValues(26) = "0"
            End If
            lstrValues(27) = ""
            lstrValues(28) = ""
            lstrValues(29) = ""
            lstrValues(30) = ""
            lstrValues(32) = ""
            lstrValues(19) = ""
            lstrValues(20) = ""
        End If
        lstrValues(31) = CashOrderEntry.GetBookTypeId(mobjCashOrderInfo.BookType)
        lstrValues(33) = mobjCashOrderInfo.SegmentValue
        If mintExchangeId = EX_BSE_VALUE Then
            ' CType throws InvalidCastException if a BSE order's SecurityInfo is not a
            ' BSESecurity.
            lstrValues(34) = CType(mobjCashOrderInfo.SecurityInfo, Utilities.BSESecurity).Group
        Else
            lstrValues(34) = ""
        End If
        lstrValues(37) = mobjCashOrderInfo.ExcelFlag
        ' Slot 38, named f_SolicitorPeriod, carries a scaled protection value only for BSE equity
        ' RL orders whose price is blank or zero. The length test runs first, so CDec never sees a
        ' blank price; a non-numeric price would still make CDec throw.
        If mintExchangeId = General.EX_BSE_VALUE AndAlso mintMarketId = General.MKT_EQUITY_VALUE _
            AndAlso (mobjCashOrderInfo.Price.Trim().Length = 0 OrElse CDec(mobjCashOrderInfo.Price) = 0) _
            AndAlso mobjCashOrderInfo.OrderType = General.ORDER_TYPE_RL_VALUE Then
            ' Sources are tried in this order: the trigger price, then the security's default
            ' protection when IsDefaultOrdSettings is set and the value is numeric and above 0,
            ' then glngDefaultProtectionPercentage when above 0, and otherwise "". Example: a
            ' trigger of "2.5" gives 2.5 * 100000000, which is sent as "250000000".
            If Not String.IsNullOrWhiteSpace(mobjCashOrderInfo.TriggerPrice) Then
                lstrValues(38) = CStr(CDbl(mobjCashOrderInfo.TriggerPrice) * 100000000)
            Else
                If mobjCashOrderInfo.SecurityInfo.IsDefaultOrdSettings AndAlso IsNumeric(mobjCashOrderInfo.SecurityInfo.defaultProtPer) AndAlso _
                        CDbl(mobjCashOrderInfo.SecurityInfo.defaultProtPer) > 0 Then
                    lstrValues(38) = CStr(CDbl(mobjCashOrderInfo.SecurityInfo.defaultProtPer) * 100000000)
                Else
                    If glngDefaultProtectionPercentage > 0 Then
                        ' For example, a global value of 3 is sent as "300000000".
                        lstrValues(38) = CStr(glngDefaultProtectionPercentage * 100000000)
                    Else
                        lstrValues(38) = ""
                    End If
                End If
            End If
        Else
            lstrValues(38) = ""
        End If
        ' Runs on every call, just before the array is returned.
        SetRetainClient()
        Return lstrValues
    End Function

    ''' <summary>
    ''' Add and Arbitrage share one branch, which resets the order from the controls. Edit copies a
    ''' narrower set and leaves retention, user ids, VolumeRemaining, BatchOrder and Reason as they
    ''' already are. Any other Mode changes nothing.
    ''' </summary>
    Private Sub SetValuesFromControlCash()
        If (Mode = MODES.Add) OrElse (Mode = MODES.Arbitrage) Then
            mobjCashOrderInfo.Mode = 1
            mobjCashOrderInfo.Volume = txtVolume.Text.Trim
            mobjCashOrderInfo.DisclosedVolume = txtDisclosedVolume.Text.Trim
            mobjCashOrderInfo.Price = txtPrice.Text.Trim
            ' The LTP cache is keyed with "-" where the order key has "^", so a key such as "A^B"
            ' is looked up as "A-B". If the cache is missing or has no entry, LTP keeps its
            ' previous value.
            If LDB.CurrentMarketByPrice.mobjLTPDataHash IsNot Nothing AndAlso LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjCashOrderInfo.Key.Replace("^", "-")) Then mobjCashOrderInfo.LTP = CStr(LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjCashOrderInfo.Key.Replace("^", "-")).LTP)
            mobjCashOrderInfo.TriggerPrice = txtTriggerPrice.Text.Trim
            ' If the sub-user detail equals the typed text, the sub-user's back-office id is used;
            ' otherwise the typed text itself becomes the back-office id.
            If ctlBackOfficeId.SubUserDetail = ctlBackOfficeId.MyTextData Then
                mobjCashOrderInfo.BackOfficeId = ctlBackOfficeId.SubUserBackOfficeId
            Else
                mobjCashOrderInfo.BackOfficeId = ctlBackOfficeId.MyTextData
            End If
            mobjCashOrderInfo.UserId = CStr(ctlBackOfficeId.SubSelectedUserID)
            mobjCashOrderInfo.AdminUsId = CStr(gobjUtilityLoginDetails.UserId)
            mobjCashOrderInfo.ProClientIndicator = chkProClient.Checked
            mobjCashOrderInfo.OrderRetentionStatus = General.EOTODY_VALUE
            mobjCashOrderInfo.InstitutionalClient = ""
            mobjCashOrderInfo.ParticipantCode = ""
            mobjCashOrderInfo.Delivery = chkDelivery.Checked
            mobjCashOrderInfo.VolumeRemaining = ""
            ' In a new order the disclosed remaining volume starts equal to the disclosed volume,
            ' while VolumeRemaining is left blank.
            mobjCashOrderInfo.DisclosedVolumeRemaining = txtDisclosedVolume.Text.Trim
            mobjCashOrderInfo.BatchOrder = False
            mobjCashOrderInfo.BlockDeal = False
            mobjCashOrderInfo.Reason = ""
            ' PF_KILL is never sent as its own order type. It is sent as RL with ImmediateOrCancel
            ' set. OrderType and BookType always get the same id.
            If cboBookType.Text.Trim = General.ORDER_TYPE_PF_KILL Then
                mobjCashOrderInfo.ImmediateOrCancel = True
                mobjCashOrderInfo.OrderType = GetOrderTypeIdContract(ORDER_TYPE_RL)
                mobjCashOrderInfo.BookType = GetOrderTypeIdContract(ORDER_TYPE_RL)
            Else
                mobjCashOrderInfo.ImmediateOrCancel = False
                mobjCashOrderInfo.OrderType = GetOrderTypeIdContract(cboBookType.Text.Trim)
                mobjCashOrderInfo.BookType = GetOrderTypeIdContract(cboBookType.Text.Trim)
            End If
        ElseIf Mode = MODES.Edit Then
            mobjCashOrderInfo.Volume = txtVolume.Text.Trim
            mobjCashOrderInfo.DisclosedVolume = txtDisclosedVolume.Text.Trim
            mobjCashOrderInfo.Price = txtPrice.Text.Trim
            If LDB.CurrentMarketByPrice.mobjLTPDataHash IsNot Nothing AndAlso LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjCashOrderInfo.Key.Replace("^", "-")) Then mobjCashOrderInfo.LTP = CStr(LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjCashOrderInfo.Key.Replace("^", "-")).LTP)
            mobjCashOrderInfo.TriggerPrice = txtTriggerPrice.Text.Trim
            ' Edit always uses the sub-user's back-office id and ignores typed text, unlike the
            ' add branch.
            mobjCashOrderInfo.BackOfficeId = ctlBackOfficeId.SubUserBackOfficeId
            mobjCashOrderInfo.ProClientIndicator = chkProClient.Checked
            mobjCashOrderInfo.InstitutionalClient = ""
            mobjCashOrderInfo.ParticipantCode = ""
            mobjCashOrderInfo.Delivery = chkDelivery.Checked
            mobjCashOrderInfo.BlockDeal = False
            ' In edit mode IOC is always reset to False, and the combo text is mapped directly
            ' with no PF_KILL substitution.
            mobjCashOrderInfo.ImmediateOrCancel = False
            mobjCashOrderInfo.OrderType = GetOrderTypeIdContract(cboBookType.Text.Trim)
            mobjCashOrderInfo.BookType = GetOrderTypeIdContract(cboBookType.Text.Trim)
        End If
    End Sub

#End Region

#Region " ValidateOrder"

    ''' <summary>
    ''' Copies the controls into the order, then returns the result of the five-argument
    ''' ValidateOrderCash overload. If that overload leaves a message, it is shown with an
    ''' exclamation icon when the mode is 0 and an asterisk otherwise. Showing the message does not
    ''' change the returned result.
    ''' </summary>
    Public Function ValidateOrderCash() As Boolean
        Dim lstrValMsg As String = ""
        Dim lintValMode As Integer = 0
        ' Set values if not set already
        SetValuesFromControlCash()

        ValidateOrderCash = ValidateOrderCash(lstrValMsg, lintValMode, False, False, True)

        If lstrValMsg IsNot Nothing AndAlso lstrValMsg.Length > 0 Then
            If lintValMode = 0 Then
                MessageBox_Show(Me, lstrValMsg, gstrMyTitle, "", MessageBoxIcon.Exclamation)
            Else
                MessageBox_Show(Me, lstrValMsg, gstrMyTitle, "", MessageBoxIcon.Asterisk)
            End If
        End If
    End Function

#End Region

End Class
