Imports Utilities
Imports Constants
Imports Search
Imports GUI
Imports System.Configuration


Partial Public Class BuySellCashControl
    Inherits OrderEntry.BuySellControlBase
    Implements IBuySellControl


#Region "Private declarations  "


#End Region

#Region "Methods"

#Region "Private methods"

    Private Sub SetValuesToControl(ByVal pblnAddOrderEntry As Boolean)
        'On AddOrderEntry Exchange text box contains ALWAYS_USE_DEFAULT_EXCHANGE value only if ALWAYS_USE_DEFAULT_EXCHANGE is true
        'Else for AddOrderEntry Exchange text box should contain last used exchange

        If mobjOrderEntry.Exchange = General.EX_BSE Then
            Me.txtSymbol.Text = mobjOrderEntry.Symbol
        Else
            Me.txtSymbolNse.Text = mobjOrderEntry.Symbol
        End If
        Me.txtSeries.Text = mobjOrderEntry.Series
        Me.txtVolume.Text = mobjOrderEntry.Volume
        Me.txtPrice.Text = mobjOrderEntry.Price
        Me.cboExchange.Text = mobjOrderEntry.Exchange


        ' The configured default exchange replaces the order's exchange only for new orders, and
        ' only when it is non-empty. DEFAULT_EXCHANGE must not be Nothing while the flag is on.
        If pblnAddOrderEntry AndAlso BuySellCashControl.ALWAYS_USE_DEFAULT_EXCHANGE AndAlso BuySellCashControl.DEFAULT_EXCHANGE.Length > 0 Then
            Me.cboExchange.Text = BuySellCashControl.DEFAULT_EXCHANGE
        End If

        Me.cboOrderRetentionStatus.Text = mobjOrderEntry.OrderRetentionStatus
        ' If the order's retention status is not in the list, BSE falls back to EOSESS. Other
        ' exchanges keep the unmatched text.
        If Me.cboOrderRetentionStatus.SelectedIndex = -1 AndAlso Me.cboOrderRetentionStatus.Items.Count > 0 Then
            If mobjBusinessLogic Is Nothing = False AndAlso mobjBusinessLogic.EMS Is Nothing = False Then
                If mobjBusinessLogic.EMS.GetExchangeId(Me.cboExchange.Text) = Constants.General.EX_BSE_VALUE Then
                    Me.cboOrderRetentionStatus.Text = General.EOSESS
                End If
            End If
        End If

        Me.txtDisclosedVolume.Text = mobjOrderEntry.DisclosedVolume

        'LOGIN FROM HERE
        Me.ctlBackOfficeId.ResetText()
        If gblnIVRS_Configured = False Then

            ' The account prefix pre-fills the login only for new orders (mode 1).
            If mobjOrderEntry.Mode = 1 AndAlso gstrAccountPrefix.Trim.Length > 0 Then

                Me.ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix

            Else
                Me.ctlBackOfficeId.SetTxtBackOfficeId = mobjOrderEntry.BackOfficeId
            End If

            If RETAIN_CLIENT Then
                ' Retaining the previous client applies to new (1) and arbitrage (3) orders, never
                ' to modification (2).
                If mobjOrderEntry.Mode = 1 OrElse mobjOrderEntry.Mode = 3 Then
                    ' BACKOFFICE_ID_OF_PREVIOUS_ORDER must be assigned before this runs, because a
                    ' Nothing value throws on Trim.
                    If BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim().Length > 0 Then
                        Me.ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
                        Me.SetParticipantCodeOnBackOfficeIDChanged()
                    End If

                    Me.chkRetainClient.Checked = True
                End If
            End If

        Else
            Me.ctlBackOfficeId.SetTxtBackOfficeId = IVRS_UserLoginId
        End If
        'LOGIN TILL HERE

        Me.txtParticipantCode.Text = mobjOrderEntry.ParticipantCode

        Me.SetBuySellIndicatorColor()

        Me.chkDelivery.Checked = mobjOrderEntry.Delivery

        'In the abs case of delivery order the check box on delivery is checked on. so need to uncheck on the control.
        If Not mobjOrderEntry.Mode = 2 Then
            Me.chkDelivery.Checked = gblnDefaultSettingOfDelivery
        End If

        If mobjBusinessLogic Is Nothing = False AndAlso mobjBusinessLogic.LoginDetails Is Nothing = False Then
            ' UserType must be numeric text, because CDbl throws otherwise and the exception
            ' reaches the caller.
            If CDbl(mobjBusinessLogic.LoginDetails.UserType) = Constants.UserBean.USER_TYPE_NRI Then
                Me.chkDelivery.Checked = True
                Me.chkDelivery.Enabled = False
            ElseIf CDbl(mobjBusinessLogic.LoginDetails.UserType) = Constants.UserBean.USER_TYPE_ADMINISTRATOR OrElse _
                    CDbl(mobjBusinessLogic.LoginDetails.UserType) = Constants.UserBean.USER_TYPE_EMPLOYEE OrElse _
                    mobjBusinessLogic.LoginDetails.HasSubUsers Then

            Else
                ' For ordinary users, delivery is forced on and locked unless they are
                ' speculative. Administrators, employees and users with sub-users keep the value
                ' set above.
                If SpeculativeUser = False Then
                    Me.chkDelivery.Checked = True
                End If
                Me.chkDelivery.Enabled = SpeculativeUser
            End If
        End If
        Me.chkImmediateOrCancel.Checked = mobjOrderEntry.ImmediateOrCancel

        Me.ChkBlockDeal.Checked = mobjOrderEntry.BlockDeal

        'cboBookType.SelectedIndex needs to be checked because after adding TM/RL in combo.text = TM/RL,
        'Messages in popup are at times set when form has NO TM/RL in Combo items. 
        'cboBookType.SelectedIndex = -1 is to check this condition and combo.text needs to be set to DEFAULT i.e. NORMAL, i.e.RL
        Me.cboBookType.Text = mobjOrderEntry.BookType
        ' If the order's book type is not in the list, it falls back to RL.
        If Me.cboBookType.SelectedIndex = -1 AndAlso Me.cboBookType.Items.Count > 0 Then
            Me.cboBookType.Text = General.ORDER_TYPE_RL
        End If

        '***** Starts BugID-51548 showing Prot% in txtTriggerPrice if order type is other than TM/RL *******

        If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) <> General.EX_BSE_VALUE Then
            'If modification is screen then based on Booktype value toggle label between Prot% and Trg P  and textbox enable disable
            If Me.cboBookType.Text.Trim.Length = 0 OrElse Me.cboBookType.Text = General.ORDER_TYPE_RL Then
                Me.txtTriggerPrice.Text = ""
                Me.txtTriggerPrice.Enabled = False
            Else
                Me.txtTriggerPrice.Text = mobjOrderEntry.TriggerPrice
                Me.txtTriggerPrice.Enabled = True
            End If
        Else
            'If BookTypeNot TM/RL then show Prot % in label and in textbox
            'But for Modification screen populate trigger price if it is exist else show Prot%
            If Me.cboBookType.Text.Trim.Length = 0 OrElse Me.cboBookType.Text = General.ORDER_TYPE_RL Then
                Me.txtTriggerPrice.Text = ""
                ' A zero, blank or "/" price is treated as a market order, so the field takes a
                ' protection percentage instead of a trigger price.
                If Me.txtPrice.Text = "0" OrElse Me.txtPrice.Text = "0.00" OrElse Me.txtPrice.Text = "" OrElse _
                    Me.txtPrice.Text.Trim = "/" Then
                    Me.lblTriggerPrice.Text = "Prot %"
                    Me.txtTriggerPrice.Enabled = True


                    'Default protection percentage based on Pref value
                    If gblnUseDefaultProtectionPercentage Then
                        Me.txtTriggerPrice.Text = glngDefaultProtectionPercentage
                        ' A zero percentage shows as blank rather than "0.0000".
                        If txtTriggerPrice.Text = "0.0000" Then txtTriggerPrice.Text = ""
                    End If

                    'Fastrade-1040-Set prot% as defaultProtPer of scrip.When user is in trade modification screen.
                    If mobjOrderEntry.SecurityInfo IsNot Nothing Then
                        ' A non-zero numeric scrip default overrides the user's default protection
                        ' percentage, because it is applied after it.
                        If String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultProtPer) = False AndAlso _
                            IsNumeric(mobjOrderEntry.SecurityInfo.defaultProtPer) AndAlso CDec(mobjOrderEntry.SecurityInfo.defaultProtPer) <> 0 Then
                            Me.txtTriggerPrice.Text = mobjOrderEntry.SecurityInfo.defaultProtPer
                            If txtTriggerPrice.Text = "0.0000" Then txtTriggerPrice.Text = ""
                        End If
                    End If

                Else
                    Me.lblTriggerPrice.Text = "Trg Prc"
                    Me.txtTriggerPrice.Enabled = False
                End If
            Else
                'For normal,IOC,FOK but at the time of modification we are 
                Me.txtTriggerPrice.Text = mobjOrderEntry.TriggerPrice
                If txtTriggerPrice.Text = "0.0000" Then txtTriggerPrice.Text = ""
                Me.txtTriggerPrice.Enabled = True
                ' For BSE, the book type of an order being modified cannot be changed.
                If mobjOrderEntry.Mode = 2 AndAlso gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = General.EX_BSE_VALUE Then
                    Me.cboBookType.Enabled = False
                End If
            End If
        End If
        '***** Ends BugID - 51548 *******

        'Have to clear the foreground color for Enter Quantity text box here since it remains red when
        '   entering order from Leg # panel after changing legs in a series order
        If Me.ForeColor.Name <> Color.White.Name Then
            ' The control's ForeColor is reset to white on every fill.
            Me.ForeColor = Color.White
        End If

        Me.SetInstitutionalOrderList()

        Me.FillSegmentValues()

        'Mode == add review send, mode ==2 is for modification
        If LoginBackOfficeIdControl.BackOffice.IS_DMA = True Then
            ' DMA users never see the pro-client panel. The DMA broker panel is hidden only while
            ' modifying.
            pnlProClient.Visible = False
            If mobjOrderEntry.Mode = 2 Then
                pnlDMA_Brokers.Visible = False
            Else
                pnlDMA_Brokers.Visible = True
            End If
        Else
            Me.chkProClient.Checked = mobjOrderEntry.ProClientIndicator
            pnlProClient.Visible = True
            pnlDMA_Brokers.Visible = False
        End If

        If mobjOrderEntry.Mode = 2 Then
            Me.txtVolume.Focus()
            ' Modify mode re-selects the order's segment after FillSegmentValues has reset the
            ' selection to the first item. This fires the delivery rule again for that segment.
            Me.CmbSegment.SelectedValue = Me.mobjOrderEntry.SegmentValue
            Me.cboInstitutionalClient.Text = mobjOrderEntry.InstitutionalClient
            If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = General.EX_BSE_VALUE Then
                Me.cboBookType.Enabled = False
            End If
        Else

            If LoginBackOfficeIdControl.BackOffice.IS_DMA = False Then
                ' New orders reuse the client type of the previous order.
                Me.cboInstitutionalClient.Text = BuySellCashControl.CLIENT_TYPE_OF_PREVIOUS_ORDER
            End If

            If mobjOrderEntry.Exchange = General.EX_BSE Then
                Me.txtSymbol.SelectedItem = mobjOrderEntry.Symbol
            Else
                Me.txtSymbolNse.SelectedItem = mobjOrderEntry.Symbol
            End If

            ' In add and arbitrage modes SecurityInfo must not be Nothing, because it is read here
            ' without the check used for protection percentage.
            If mobjOrderEntry.SecurityInfo.IsDefaultOrdSettings = False Then
                If gblnUseDefaultDQ Then
                    txtDisclosedVolume.Text = glngDefaultDisclosedQuantity
                End If

                If gblnUseDefaultPrice Then
                    txtPrice.Text = glngDefaultPrice
                End If
                If gblnUseDefaultQuantity Then
                    txtVolume.Text = glngDefaultQuantity
                End If

                If gblnUseDefaultDQPercent Then
                    ' A blank, non-numeric or zero quantity leaves the disclosed quantity
                    ' untouched.
                    If IsNumeric(txtVolume.Text.Trim) AndAlso CLng(txtVolume.Text.Trim) > 0 Then
                        Dim nQty As Long = CLng(txtVolume.Text.Trim)
                        ' DQ is rounded up, so it never falls below the configured share. For
                        ' example, quantity 255 at 10 percent gives 25.5, which becomes 26.
                        txtDisclosedVolume.Text = Math.Ceiling(nQty * (glngDQPercentage / 100))
                    End If
                End If
            Else
                ' Scrip defaults replace the current value only when they are numeric and
                ' non-zero. A value of 0 keeps what is already in the field.
                If String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultDQ) = False AndAlso IsNumeric(mobjOrderEntry.SecurityInfo.defaultDQ) AndAlso CInt(mobjOrderEntry.SecurityInfo.defaultDQ) <> 0 Then
                    txtDisclosedVolume.Text = mobjOrderEntry.SecurityInfo.defaultDQ
                End If

                If String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultQTY) = False AndAlso IsNumeric(mobjOrderEntry.SecurityInfo.defaultQTY) AndAlso CInt(mobjOrderEntry.SecurityInfo.defaultQTY) <> 0 Then
                    txtVolume.Text = mobjOrderEntry.SecurityInfo.defaultQTY
                End If

                If String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultPrice) = False AndAlso IsNumeric(mobjOrderEntry.SecurityInfo.defaultPrice) AndAlso CDec(mobjOrderEntry.SecurityInfo.defaultPrice) <> 0 Then
                    txtPrice.Text = mobjOrderEntry.SecurityInfo.defaultPrice
                End If


            End If
            If Not gblnIVRS_Configured Then
                ' The pro-client default applies only when the panel is enabled and IVRS is not
                ' configured.
                If Me.pnlProClient.Enabled AndAlso gblnDefaultSettingOfProClientIfApplicable Then
                    Me.chkProClient.Checked = True
                End If
            End If

            ' The user's retention preference is applied last, so for new orders it overrides the
            ' fallback chosen above.
            If gstrOrdRetentionStatus.Trim().Length > 0 Then
                Me.cboOrderRetentionStatus.Text = gstrOrdRetentionStatus
            End If
        End If


    End Sub

    Private Sub FillSegmentValues()
        Try
            If Not SEGMENT_VALUES.Trim = "" Then

                pnlSegment.Visible = True
                ' The list is built only while the combo is empty, so later calls reuse it and
                ' only reset the selection to the first item.
                If Me.CmbSegment.Items.Count = 0 Then
                    CmbSegment.Items.Clear()
                    ' SEGMENT_VALUES has the form "value|display~value|display". Blank entries are
                    ' skipped, and duplicate entries produce duplicate items.
                    Dim arrTemp() As String = SEGMENT_VALUES.Split("~"c)
                    Dim hashSegment As New Hashtable
                    Dim arrSegment As New ArrayList
                    Dim objSegment As ClsSegment
                    For Each strTemp As String In arrTemp
                        If Not strTemp.Trim = "" Then
                            objSegment = New ClsSegment
                            ' An entry without "|" throws here. The empty Catch swallows it,
                            ' DataSource is never assigned, and the combo stays empty while
                            ' pnlSegment stays visible.
                            objSegment.mstrDisplay = strTemp.Split("|"c)(1)
                            objSegment.ItemValue = strTemp.Split("|"c)(0)
                            arrSegment.Add(objSegment)
                            objSegment = Nothing
                        End If
                    Next

                    CmbSegment.DisplayMember = "mstrDisplay"
                    CmbSegment.ValueMember = "ItemValue"
                    CmbSegment.DataSource = arrSegment
                End If

                If CmbSegment.Items.Count > 0 Then
                    ' When this changes the selection, the handler above re-sets chkDelivery. This
                    ' overrides the user-type delivery rules applied earlier in
                    ' SetValuesToControl, except the NRI rule.
                    CmbSegment.SelectedIndex = 0
                End If
            Else
                pnlSegment.Visible = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CmbSegment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbSegment.SelectedIndexChanged
        Dim st As New System.Diagnostics.StackTrace
        ' The stack trace is checked so that segment changes made on a call path through
        ' frmUserStocks leave chkDelivery as it is; every other change goes through the rule
        ' below.
        If st.ToString.IndexOf("frmUserStocks") = -1 Then
            ' Segment values 1 and 9 leave delivery unchecked and editable, except for NRI users.
            ' Any other case forces delivery on and locks it.
            If (Me.CmbSegment.SelectedValue = 1 OrElse Me.CmbSegment.SelectedValue = 9) AndAlso Not IsNriUser() Then
                Me.chkDelivery.Checked = False
                Me.chkDelivery.Enabled = True
            Else
                Me.chkDelivery.Checked = True
                Me.chkDelivery.Enabled = False
            End If
        End If
        st = Nothing
    End Sub

    Private Function IsNriUser() As Boolean
        Return mobjBusinessLogic IsNot Nothing AndAlso mobjBusinessLogic.LoginDetails IsNot Nothing AndAlso _
            CDbl(mobjBusinessLogic.LoginDetails.UserType) = Constants.UserBean.USER_TYPE_NRI
    End Function


    Private Sub ClearControls()
        ' The flag stays False while fields are cleared and is set back to True at the end of the
        ' clear.
        mblnLoadingComplete = False

        'On clearing controls, Exchange text box in Add Order Entry should contain
        'ALWAYS_USE_DEFAULT_EXCHANGE value only if ALWAYS_USE_DEFAULT_EXCHANGE is true
        'Else for Add Order Entry Exchange text box should contain last used exchange
        Me.cboExchange.Text = ""
        Me.txtSymbol.Text = ""
        Me.txtSymbolNse.Text = ""
        Me.txtSeries.Text = ""
        Me.txtVolume.Text = ""
        Me.txtPrice.Text = ""
        Me.chkProClient.Checked = False


        Me.cboOrderRetentionStatus.Text = ""


        Me.cboInstitutionalClient.Text = ""
        Me.txtDisclosedVolume.Text = ""
        Me.txtTriggerPrice.Text = ""

        Me.txtParticipantCode.Text = ""

        If gblnDefaultSettingOfDelivery Then
            Me.chkDelivery.Checked = True
        Else
            Me.chkDelivery.Checked = False
        End If
        Me.btnSaveOrder.Text = ""
        Me.chkImmediateOrCancel.Checked = False
        mblnLoadingComplete = True
        Me.txtUserReason.Text = ""
    End Sub

    '-----------------------------------------------------------------------------------------
    ' Procedure   :  AddOrder
    ' Created     :  08/03/2005
    ' Parameters  :  
    'Summary    Populated new order entry control. 
    '           and pblnPrcNQty based on visibility of control and want to PRC and N Qty button click flow
    '-----------------------------------------------------------------------------------------
    Public Overloads Function AddOrder(ByVal pobjCashOrderInfo As CashOrderInfo, ByRef pstrErrorMessage As String, Optional ByVal pblnPrcNQty As Boolean = False) As Boolean
        Try
            If pobjCashOrderInfo Is Nothing = False Then
                If gstrAccountPrefix.Trim.Length > 0 Then

                    Me.ctlBackOfficeId.ShowAccountPrefix = True
                End If

                Me.lblConfirm.Visible = False
                ' This sets the mode on the caller's object as well as on the copy held by this
                ' control.
                pobjCashOrderInfo.Mode = 1

                ' In the price-and-quantity flow the current field values are kept, and only the
                ' order data is replaced.
                If pblnPrcNQty = False Then
                    Call ClearControls()
                End If
                mlbnOrderEntered = False
                mobjOrderEntry = New CashOrderEntry(pobjCashOrderInfo)
                ' Removing before adding keeps OrderSentToServer from being attached twice.
                RemoveHandler mobjOrderEntry.OrderSent, AddressOf OrderSentToServer
                AddHandler mobjOrderEntry.OrderSent, AddressOf OrderSentToServer
                mobjOrderEntry.BusinessLogic = Me.mobjBusinessLogic
                ' The shared flag is copied on every add, so a change to it takes effect with the
                ' next order.
                CashOrderEntry.CONTROL_ON_ORDER_ENTRY = CONTROL_ON_ORDER_ENTRY
                Call PopulateControls(True, pblnPrcNQty)

                Return True
            End If
        Catch ex As Exception
            pstrErrorMessage = ex.Message
            Return False
        End Try

        Return False
    End Function

    '-----------------------------------------------------------------------------------------
    ' Procedure   :  AddArbitrageOrder
    ' Created     :  09/08/2006
    ' Parameters  : pobjCashOrderInfo As CashOrderInfo, pstrErrorMessage As String
    Public Overloads Function AddArbitrageOrder(ByVal pobjCashOrderInfo As CashOrderInfo, ByRef pstrErrorMessage As String) As Boolean
        Try
            If pobjCashOrderInfo Is Nothing = False Then
                Me.lblConfirm.Visible = False
                ' Mode 3 marks an arbitrage order, which retains the previous client like a new
                ' order.
                pobjCashOrderInfo.Mode = 3
                Me.ClearControls()
                mlbnOrderEntered = False

                mobjOrderEntry = New CashOrderEntry(pobjCashOrderInfo)
                mobjOrderEntry.BusinessLogic = Me.mobjBusinessLogic
                CashOrderEntry.CONTROL_ON_ORDER_ENTRY = CONTROL_ON_ORDER_ENTRY

                RemoveHandler mobjOrderEntry.OrderSent, AddressOf OrderSentToServer
                AddHandler mobjOrderEntry.OrderSent, AddressOf OrderSentToServer
                Call PopulateControls(True)
                EnableDisableControls(True)
                Return True
            End If
        Catch ex As Exception
            pstrErrorMessage = ex.Message
            Return False
        End Try

        Return False
    End Function

    Private Sub DisabledScripChangingControls()
        Me.cboExchange.Enabled = False
        Me.txtSymbol.Enabled = False
        Me.txtSymbolNse.Enabled = False
        Me.txtSeries.Enabled = False
    End Sub

    Private Sub BuySellCashControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mblnLoadingComplete = False
        Dim appSettingReader As New AppSettingsReader


        ' AppSettingsReader throws if the ISSOR key is missing or not a Boolean, which stops the
        ' rest of Load.
        gblnIsSOROrder = CType(appSettingReader.GetValue("ISSOR", GetType(Boolean)), Boolean)
        chkIsSOR.Checked = False
        If gblnIsSOROrder Then
            pnlISSOR.Visible = True
        Else
            pnlISSOR.Visible = False
        End If

        ' Retention values are filled only when no order has been loaded yet, so an existing
        ' selection is not rebuilt.
        If Me.mobjOrderEntry Is Nothing Then
            modMDI.FillEOD(Me.cboOrderRetentionStatus)
        End If
        Me.txtSeries.CharacterCasing = CharacterCasing.Upper

        ' Each handler is removed before it is added, so a repeated Load does not run it twice.
        RemoveHandler txtVolume.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        AddHandler txtVolume.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        RemoveHandler txtDisclosedVolume.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        AddHandler txtDisclosedVolume.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        RemoveHandler txtTriggerPrice.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        AddHandler txtTriggerPrice.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        RemoveHandler txtPrice.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress
        AddHandler txtPrice.KeyPress, AddressOf Utilities.UtilityKeyEvents.TextBox_Numeric_KeyPress

        'Handle change in price on every key press to populate protection price for TM order and TM screen
        RemoveHandler txtPrice.TextChanged, AddressOf HandlePriceChangeForProtectionPrice
        AddHandler txtPrice.TextChanged, AddressOf HandlePriceChangeForProtectionPrice
        RemoveHandler IVRS_UserChanged, AddressOf Me.IVRSUserChanged
        AddHandler IVRS_UserChanged, AddressOf Me.IVRSUserChanged


        Me.SetKeyDownControl(Me.Controls)

        Me.MapControlToProperties()

        ctlBackOfficeId.IS_INOrderEntryPanel = True

        'Setting this so high frequency trading client will know when order was last entered.
        mobjLastOrderTimeStamp.Start()

        mblnLoadingComplete = True
    End Sub
    Private Sub SetFocusOnPrice() Handles txtPrice.GotFocus
        txtPrice.SelectAll()
    End Sub

    Public Sub setFocusOnControl()
        If Not gblnIVRS_Configured Then

            'If 'Retain option is disabled then make form such that it doesn't show
            'the checkbox and requests focus on proper control from its specified location
            'irrespective of Retain option. If only retain Option is false not others,
            'this will be done only in the condition.
            Me.chkRetainClient.Visible = RETAIN_CLIENT

            ' The previous client is restored only outside modification, and only when one exists.
            If RETAIN_CLIENT AndAlso BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim().Length > 0 _
                   AndAlso mobjOrderEntry.Mode <> 2 Then

                'let the focus lie on pin password of the user set in the account text box
                If gstrAccountPrefix.Length > 0 Then

                    Me.ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
                Else

                    Me.chkRetainClient.Checked = True
                    Me.ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
                    Me.SetParticipantCodeOnBackOfficeIDChanged()
                End If
            End If
        End If

        ' The focus preference is matched without regard to case or surrounding spaces. Any other
        ' value leaves the focus where it is.
        If gstrSetFocusOnControl.Trim().ToUpper() = "Quantity".Trim().ToUpper() Then

            Me.txtVolume.Focus()

        ElseIf gstrSetFocusOnControl.Trim().ToUpper() = "Price".Trim().ToUpper() Then

            Me.txtPrice.Focus()

        ElseIf gstrSetFocusOnControl.Trim().ToUpper() = "LoginId".Trim().ToUpper() Then

            Me.ctlBackOfficeId.Focus()

        End If
    End Sub
#End Region



#End Region

End Class
