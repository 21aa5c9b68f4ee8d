' Handles the field-level reactions of the cash buy/sell order entry control: account and
' participant code changes, quantity echoes, immediate-or-cancel and block-deal locks, client type
' lists, pro-client toggling, trigger price limits and token lookup. Several handlers check
' mobjOrderEntry.Mode and raise events outward only in Arbitrage mode, so the paired control can
' follow quantity and account changes. Pro-client checking stores the real back office id in
' mstrTempBackOfficeId, and unchecking restores it from there. Symbol and series edits rebuild
' mintToken through PopulateCurrentToken, which does nothing until mblnLoadingComplete is set.
Imports Constants.ApplicationConstants
Imports Infrastructure.Validator
Imports ApplicationConstants = Constants.ApplicationConstants
Imports Constants
Imports Constants.UserBean
Imports Constants.General


Partial Public Class BuySellCashControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region "Variable and Constructor"
#End Region

#Region "Public Enumeration variables"

    ''' <summary>
    ''' ValidationRequired starts at 1, so SendForConfirmation becomes 2 and neither state equals 0,
    ''' the default value of an unassigned enum variable.
    ''' </summary>
    Public Enum ORDER_ENTRY_STATE
        ''' <summary>
        ''' If order validation is in progress. Required to take determine whether order is the
        ''' result of an arbitrage operation or not.
        ''' </summary>
        ''' <remarks></remarks>
        ValidationRequired = 1
        ''' <summary>
        ''' If user clicks the confirm button or when it is clicked on the server.
        ''' </summary>
        ''' <remarks></remarks>
        SendForConfirmation
    End Enum

    ''' <summary>
    ''' None is 0 and is the default. Several handlers below raise events to the paired side only
    ''' when the mode is Arbitrage.
    ''' </summary>
    Public Enum MODES
        None
        Add
        Edit
        Arbitrage
    End Enum

    ''' <summary>
    ''' OrderSentToServer matches this signature and forwards its two strings to the
    ''' ForceFullOrderSent event.
    ''' </summary>
    Public Delegate Sub ForceFullOrderSentEventHandler(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)

#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Read-only string snapshot of the editable order fields, built from a CashOrderEntry. If the
    ''' entry passed in is Nothing, every field keeps the default Nothing.
    ''' </summary>
    Public Structure ChangedOrderDetails
        Private lstrVolume As String
        Private lstrPrice As String
        Private lstrBookType As String
        Private lstrDisclosedVolume As String
        Private lstrTriggerPrice As String
        Private lstrDelivery As String

        Public ReadOnly Property Volume() As String
            Get
                Return lstrVolume
            End Get
        End Property
        Public ReadOnly Property Price() As String
            Get
                Return lstrPrice
            End Get
        End Property
        ''' <summary>
        ''' Returns the stored book type, so OrderType and BookType name the same value.
        ''' </summary>
        Public ReadOnly Property OrderType() As String
            Get
                Return lstrBookType
            End Get
        End Property
        Public ReadOnly Property DisclosedVolume() As String
            Get
                Return lstrDisclosedVolume
            End Get
        End Property
        Public ReadOnly Property TriggerPrice() As String
            Get
                Return lstrTriggerPrice
            End Get
        End Property
        Public ReadOnly Property Delivery() As String
            Get
                Return lstrDelivery
            End Get
        End Property

        Public Sub New(ByVal pobjOrderEntry As CashOrderEntry)
            If (Not pobjOrderEntry Is Nothing) Then
                lstrVolume = pobjOrderEntry.Volume
                lstrPrice = pobjOrderEntry.Price
                lstrBookType = pobjOrderEntry.BookType
                lstrDisclosedVolume = pobjOrderEntry.DisclosedVolume
                lstrTriggerPrice = pobjOrderEntry.TriggerPrice
                ' Delivery is converted with CStr so that all six snapshot fields are strings.
                lstrDelivery = CStr(pobjOrderEntry.Delivery)
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' Combo box item whose ToString returns mstrDisplay, so the list shows the display text while
    ''' ItemValue carries the underlying value.
    ''' </summary>
    Public Class ClsSegment
        Private mstrValue As String = ""
        Public mstrDisplay As String = ""

        Public Overrides Function ToString() As String
            Return mstrDisplay
        End Function

        Public Property ItemValue() As String
            Get
                Return mstrValue
            End Get
            Set(ByVal value As String)
                mstrValue = value
            End Set
        End Property
    End Class

#End Region

#Region " Local Constants "

    ''' <summary>
    ''' Members are numbered from 0 in declaration order, from BuySellIndicator to Size.
    ''' </summary>
    Private Enum Parameters
        BuySellIndicator
        Exchange
        Symbol
        Series
        Volume
        DisclosedVolume
        Price
        TriggerPrice
        BackOfficeId
        OrderRetentionStatus
        BookType
        InstitutionalClient
        Delivery
        ImmediateOrCancel
        BlockDeal
        Size
    End Enum

#End Region

#Region "Declaration"
    ''' <summary>
    ''' IVRSUserChanged has this signature and writes the given login id into the back office
    ''' control.
    ''' </summary>
    Public Delegate Sub IVRS_UserChangedEventHandler(ByVal pstrUserLoginID As String)
#End Region

#Region "Handling the back office id changed event"

    ''' <summary>
    ''' The stack trace test skips the whole handler when the change comes through a call path
    ''' containing SetAccount. Account changes made in code therefore raise no event and do not
    ''' touch the participant code. In Arbitrage mode, mblnBackOfficeIDChanged is true only while
    ''' BackOfficeIdChanged is being raised, so code reached from that event can tell it is running
    ''' inside the echo.
    ''' </summary>
    Private Sub ctlBackOfficeId_BackOfficeIdChanged() Handles ctlBackOfficeId.BackOfficeIdChanged
        Dim lobjStkTrace As StackTrace = New StackTrace
        If lobjStkTrace.ToString.IndexOf("SetAccount") = -1 Then
            If mobjOrderEntry.Mode = MODES.Arbitrage Then
                mblnBackOfficeIDChanged = True
                RaiseEvent BackOfficeIdChanged(Me, ctlBackOfficeId.SubUserBackOfficeId)
                mblnBackOfficeIDChanged = False

            End If
            Me.SetParticipantCodeOnBackOfficeIDChanged()
            ' With retain-client on and checked, a non-blank sub user detail is remembered as the
            ' back office id of the previous order. A blank detail leaves the earlier value in
            ' place.
            If RETAIN_CLIENT AndAlso chkRetainClient.Checked Then
                If Not String.IsNullOrWhiteSpace(ctlBackOfficeId.SubUserDetail) Then
                    BACKOFFICE_ID_OF_PREVIOUS_ORDER = ctlBackOfficeId.SubUserDetail
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the participant code when the account has none, so a code from an earlier account is
    ''' not carried into the new order.
    ''' </summary>
    Private Sub SetParticipantCodeOnBackOfficeIDChanged()
        If Not ctlBackOfficeId.SubUserParticipantCode Is Nothing AndAlso ctlBackOfficeId.SubUserParticipantCode.Trim.Length > 0 Then
            txtParticipantCode.Text = ctlBackOfficeId.SubUserParticipantCode
        Else
            txtParticipantCode.Text = ""
        End If
    End Sub

#End Region

#Region "Quantity Changed Handling"
    ''' <summary>
    ''' Setting the text fires txtVolume_TextChanged, which in Arbitrage mode raises QuantityChanged
    ''' with the new value.
    ''' </summary>
    Public Sub ReceiveQuantityChange(ByVal pstrQuantity As String) Implements IBuySellControl.ReceiveQuantityChange
        txtVolume.Text = pstrQuantity
    End Sub

    Private Sub txtVolume_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVolume.TextChanged
        If mobjOrderEntry.Mode = MODES.Arbitrage Then
            RaiseEvent QuantityChanged(Me, Me.txtVolume.Text)
        End If
    End Sub
#End Region

#Region "variable declaration"

#End Region

#Region "Save Order with keyboard mapping"

    Private Sub btnSaveOrder_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveOrder.LostFocus
    End Sub

#End Region

#Region "chkImmediateOrCancel Events"

    ''' <summary>
    ''' Checking immediate-or-cancel disables disclosed volume, blanks disclosed volume and trigger
    ''' price, and locks the book type on index 0. Unchecking re-enables the book type, and the
    ''' first line re-enables disclosed volume.
    ''' </summary>
    Private Sub chkImmediateOrCancel_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkImmediateOrCancel.CheckStateChanged
        txtDisclosedVolume.Enabled = Not chkImmediateOrCancel.Checked
        If chkImmediateOrCancel.Checked = True Then
            txtDisclosedVolume.Text = ""
            txtTriggerPrice.Text = ""
            cboBookType.SelectedIndex = 0
            cboBookType.Enabled = False
        Else
            cboBookType.Enabled = True
        End If
    End Sub
#End Region

#Region "Setting Delivery Button on institutional client change event"
    ''' <summary>
    ''' An NRI client type forces delivery on and locks it. Users who are not administrators or
    ''' employees and have no sub-users may change delivery only when SpeculativeUser is true.
    ''' </summary>
    Private Sub cboInstitutionalClient_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboInstitutionalClient.SelectedValueChanged
        If cboInstitutionalClient.Text.Trim.ToUpper = NRI.ToUpper Then
            chkDelivery.Checked = True
            chkDelivery.Enabled = False
        ElseIf mobjBusinessLogic.LoginDetails.UserType <> USER_TYPE_ADMINISTRATOR AndAlso mobjBusinessLogic.LoginDetails.UserType <> USER_TYPE_EMPLOYEE AndAlso mobjBusinessLogic.LoginDetails.HasSubUsers = False Then
            chkDelivery.Enabled = SpeculativeUser
        Else
            ' Other users get delivery back unless the chosen segment locks it.
            chkDelivery.Enabled = SEGMENT_VALUES.Trim = "" OrElse CmbSegment.SelectedValue = 1 OrElse CmbSegment.SelectedValue = 9
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the client type list for the chosen exchange, with a blank entry first. For BSE it
    ''' holds 4 items: blank, CLIENT, SPLCLI, INSTITUTION. For other exchanges it holds 12. Index 1
    ''' is then selected, so CLIENT is preselected either way.
    ''' </summary>
    Public Sub FillClientType(ByRef pcboClientType As System.Windows.Forms.ComboBox)
        pcboClientType.Items.Clear()
        pcboClientType.Items.Add("")
        pcboClientType.Items.Add(CLIENT)
        pcboClientType.Items.Add(SPLCLI)
        If mobjBusinessLogic.EMS.GetExchangeId(cboExchange.Text) <> EX_BSE_VALUE Then
            pcboClientType.Items.Add(QFI)
            pcboClientType.Items.Add(DFI)
            pcboClientType.Items.Add(FII)
            pcboClientType.Items.Add(MF)
            pcboClientType.Items.Add(BANK)
        End If
        pcboClientType.Items.Add(INSTITUTION)
        If mobjBusinessLogic.EMS.GetExchangeId(cboExchange.Text) <> EX_BSE_VALUE Then
            pcboClientType.Items.Add(NRI)
            pcboClientType.Items.Add(HNI)
            pcboClientType.Items.Add(BCO)
        End If
        pcboClientType.SelectedIndex = 1
    End Sub

#End Region

#Region "Read Write Control on Op Event of chkProClient"

    ''' <summary>
    ''' Checking pro-client saves the current sub user detail in mstrTempBackOfficeId, shows
    ''' BROKER_ID in its place, and locks the account and the institutional client type. Unchecking
    ''' restores the saved id and empties the temporary store, so the same id is not restored a
    ''' second time.
    ''' </summary>
    Private Sub chkProClient_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProClient.CheckedChanged
        If chkProClient.Checked Then
            chkRetainClient.Checked = False
            ''' Set the beckoffice of the owner company as user is doing pro order now
            mstrTempBackOfficeId = ctlBackOfficeId.SubUserDetail
            ctlBackOfficeId.SetBackOfficeText = modMDI.BROKER_ID
            ctlBackOfficeId.Enabled = False
            cboInstitutionalClient.Text = ""
            cboInstitutionalClient.Enabled = False

            ' On NSE the participant code stays locked for pro orders. Other exchanges leave it
            ' editable.
            If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_NSE_VALUE Then
                txtParticipantCode.Enabled = False
            Else
                txtParticipantCode.Enabled = True
            End If
        Else
            ''' Set the beckoffice id of thr broker 
            ''' In nsedp as we do not have a broker back office Id, we are keeping single login
            ''' and setting up backoffice id depending upon the gridview determined
            ''' to save time.
            ''' Prior to that it was done by a combobox which was used to set 
            ''' the selected backoffice id of user's named user

            ''' Setting previous value of backoffice for that script
            If Not mstrTempBackOfficeId Is Nothing AndAlso mstrTempBackOfficeId.Trim.Length > 0 Then
                ctlBackOfficeId.SetTxtBackOfficeId = mstrTempBackOfficeId
                mstrTempBackOfficeId = ""
            End If

            ''' If the subuserbackoffice id is equal to BROKER_ID 
            ''' In arbitrage the subuser back office id is set to BROKER_ID
            ''' Therefore when the pro client check box is checked , the 
            ''' id of the owner IN Account Control is set to Broker ID
            If ctlBackOfficeId.SubUserBackOfficeId.Trim.ToUpper = modMDI.BROKER_ID Then
                ctlBackOfficeId.SetTxtBackOfficeId = ""
            End If

            ' ctlBackOfficeId_EnabledChanged disables the account control again right away when
            ' IVRS is configured.
            ctlBackOfficeId.Enabled = True
            ctlBackOfficeId.ResetControlDisplay = True
            txtParticipantCode.Enabled = True
            cboInstitutionalClient.Enabled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sends focus back to the volume box when focus leaves the save-modified-order button.
    ''' </summary>
    Private Sub btnSaveModifiedOrder_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveModifiedOrder.LostFocus
        txtVolume.Focus()
    End Sub

#Region "Trigger Price Key Press Event"

    ''' <summary>
    ''' For BSE orders whose book type is blank or RL, a digit is rejected when appending it to the
    ''' current trigger price would exceed 100. For example, "10" followed by "5" gives 105 and is
    ''' blocked, while "10" followed by "0" gives 100 and is allowed. The check only runs when the
    ''' box already holds a numeric value and the pressed key is numeric, so the first character is
    ''' never blocked here.
    ''' </summary>
    Private Sub txtTriggerPrice_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTriggerPrice.KeyPress

        If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE Then
            If cboBookType.Text.Trim.Length = 0 OrElse cboBookType.Text = ORDER_TYPE_RL Then
                If txtTriggerPrice.Text.Trim.Length > 0 AndAlso IsNumeric(txtTriggerPrice.Text) AndAlso IsNumeric(e.KeyChar) Then
                    If CLng(txtTriggerPrice.Text) < 0 OrElse CLng(txtTriggerPrice.Text & CStr(e.KeyChar)) > 100 Then
                        e.Handled = True
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Delegates"
    ''' <summary>
    ''' Lets an internal callback surface as the public ForceFullOrderSent event.
    ''' </summary>
    Private Sub OrderSentToServer(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)
        RaiseEvent ForceFullOrderSent(pstrMessage, pstrBuySellIndicator)
    End Sub
#End Region

#Region "Populate Current Token Numbwer"
    ''' <summary>
    ''' A security id above zero on the order entry is used as the token directly. Otherwise the
    ''' security is looked up by exchange, equity market, symbol and series. BSE reads txtSymbol,
    ''' and any other exchange reads txtSymbolNse. An empty or failed lookup gives a token of 0. If
    ''' an exception is thrown, it is logged and mintToken keeps its previous value.
    ''' </summary>
    Private Sub PopulateCurrentToken()
        If mblnLoadingComplete Then
            Dim lintExchangeId As Integer
            Dim lstrSymbol As String
            lintExchangeId = CInt(gobjUtilityEMS.GetExchangeId(cboExchange.Text))
            Try
                If Not mobjOrderEntry Is Nothing AndAlso mobjOrderEntry.SecurityInfo.Id <= 0 Then
                    If CheckParameters(lintExchangeId, CStr(IIf(lintExchangeId = EX_BSE_VALUE, txtSymbol.Text, txtSymbolNse.Text)), txtSeries.Text) Then
                        Dim lobjSecurity As Utilities.SecurityBase
                        ' Either flag sends the lookup to the SQL-backed script utility. Otherwise
                        ' the plain script utility is used.
                        If gblnLDBAll OrElse gblnLDBSelf Then
                            lobjSecurity = gobjUtilitySQLScript.GetScript(lintExchangeId, CInt(MKT_EQUITY_VALUE), CStr(IIf(lintExchangeId = EX_BSE_VALUE, txtSymbol.Text, txtSymbolNse.Text)), txtSeries.Text)
                        Else
                            lobjSecurity = gobjUtilityScript.GetScript(lintExchangeId, CInt(MKT_EQUITY_VALUE), CStr(IIf(lintExchangeId = EX_BSE_VALUE, txtSymbol.Text, txtSymbolNse.Text)), txtSeries.Text)
                        End If
                        If Not lobjSecurity Is Nothing Then
                            mintToken = CInt(lobjSecurity.Id)
                        Else
                            mintToken = 0
                        End If
                    Else
                        mintToken = 0
                    End If
                Else
                    mintToken = CInt(mobjOrderEntry.SecurityInfo.Id)
                End If
            Catch ex As Exception
                Infrastructure.Logger.WriteLog("Error in Current Token" & ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns False for an exchange id of 0 or less, or for a symbol or series that is blank after
    ''' trimming. For example, exchange 0 with symbol "ABC" and series "EQ" returns False.
    ''' </summary>
    Private Function CheckParameters(ByVal pintExchangeId As Integer, ByVal pstrSymbol As String, _
                ByVal pstrSeries As String) As Boolean
        If pintExchangeId <= 0 Then
            Return False
        ElseIf pstrSymbol.Trim.Length = 0 OrElse pstrSeries.Trim.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Both symbol boxes share this handler, so an edit in either one recomputes the token.
    ''' </summary>
    Private Sub txtSymbol_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbol.TextChanged, txtSymbolNse.TextChanged
        PopulateCurrentToken()
    End Sub
    Private Sub txtSeries_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSeries.TextChanged
        PopulateCurrentToken()
    End Sub
#End Region

#Region "IVRS Related Events"
    Private Sub IVRSUserChanged(ByVal pstrUserLoginID As String)
        ctlBackOfficeId.SetTxtBackOfficeId = pstrUserLoginID
    End Sub

    ''' <summary>
    ''' When IVRS is configured, any attempt to enable the account control is reversed straight
    ''' away, so the account can only be set in code, as IVRSUserChanged does.
    ''' </summary>
    Private Sub ctlBackOfficeId_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlBackOfficeId.EnabledChanged
        If gblnIVRS_Configured AndAlso ctlBackOfficeId.Enabled Then
            ctlBackOfficeId.Enabled = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Setting Handled stops the typed character from reaching the text box.
    ''' </summary>
    Private Sub txtUserReason_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserReason.KeyPress
        ''' for the validation of pipe, tilde and caret
        ''' these are keys which are used in the server code as delimiters
        If CStr(e.KeyChar) = "|" OrElse CStr(e.KeyChar) = "~" OrElse CStr(e.KeyChar) = "^" Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Unlike immediate-or-cancel, a block deal leaves disclosed volume and trigger price as they
    ''' are and disables the whole book type panel.
    ''' </summary>
    Private Sub ChkBlockDeal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkBlockDeal.CheckedChanged
        'clears the booktype value if block deal is checked 
        If ChkBlockDeal.Checked Then
            cboBookType.SelectedIndex = 0
            pnlBookType.Enabled = False
        Else
            pnlBookType.Enabled = True
        End If
    End Sub
End Class
