' Moves data between the cash buy/sell form's controls and its order object, mobjOrderEntry, and
' resets the form when a new security or price arrives. PopulateControls fills the combos and then
' calls SetValuesToControl to show the order. SetValuesFromControl copies control values back onto
' the order in a way that depends on the order's Mode. setPriceNQty clears the secondary fields
' through SetRemainingControls and then applies price, quantity and client defaults. RETAIN_CLIENT
' and IVRS_UserLoginId are shared properties, so every instance of the control reads and writes
' the same two values.
Imports GUI
Imports System.ComponentModel
Imports Constants.UserBean
Imports Constants.General
Imports System.Collections.Generic
Imports System.Linq
Partial Public Class BuySellCashControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region "Member Variables"

#End Region


#Region "Properties"
    ''' <summary>
    ''' To enable retain client for different permissions
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property RETAIN_CLIENT() As Boolean
        Get
            ' Because the property is Shared, its backing field is shared too, so the setting is
            ' common to every open form rather than held per control.
            Return lblnRetainClient
        End Get

        Set(ByVal pblnvalue As Boolean) 'Capture IVRS user against NEAT value
            ' While IVRS is configured, the setter ignores the value and stores False, so client
            ' retention can only be turned on when IVRS is off; setting True with
            ' gblnIVRS_Configured True still reads back False.
            If gblnIVRS_Configured = False Then
                lblnRetainClient = pblnvalue
            Else
                lblnRetainClient = False
            End If

        End Set
    End Property
    ''' <summary>
    ''' To set the IVRS user login id.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property IVRS_UserLoginId() As String
        Get
            Return lstrIVRS_UserLoginId
        End Get

        Set(ByVal pblnvalue As String)
            lstrIVRS_UserLoginId = pblnvalue

            ' The event is raised after the field is stored, so handlers that read
            ' IVRS_UserLoginId see the new id; it fires on every assignment, even when the same id
            ' is set again.
            RaiseEvent IVRS_UserChanged(pblnvalue)
        End Set
    End Property

    Public ReadOnly Property CurrentKey() As String
        Get
            ' Joins the token, the exchange id looked up from the exchange combo's text and the
            ' equity market constant with "^", e.g. token T on exchange id E gives "T^E^" followed
            ' by MKT_EQUITY_VALUE; every read also stores the result in mstrCurrentKey.
            mstrCurrentKey = mintToken & "^" & gobjUtilityEMS.GetExchangeId(cboExchange.Text) & "^" & MKT_EQUITY_VALUE
            Return mstrCurrentKey
        End Get
    End Property
    Public Sub ForcefullySetOrderModeToEdit()
        ' Mode 2 is the branch in SetValuesFromControl that refreshes only quantity, price, client
        ' and flag fields, leaving exchange, symbol and series untouched.
        mobjOrderEntry.Mode = 2
        ' What the order holds before the change, for the order-details window to show what changed.
        mobjOldOrderEntry = New ChangedOrderDetails(mobjOrderEntry)
    End Sub
    ''' <summary>
    ''' Copies price, volume and side from pobjOrderInfo, then lets SetRemainingControls reset the
    ''' secondary fields before the price and quantity boxes are refilled; that order matters
    ''' because the reset clears disclosed quantity, which the steps below may fill again.
    ''' </summary>
    Public Sub setPriceNQty(pobjOrderInfo As OrderInfo)
        cboBookType.SelectedIndex = 0
        mobjOrderEntry.Price = pobjOrderInfo.Price
        mobjOrderEntry.Volume = pobjOrderInfo.Volume
        mobjOrderEntry.BuySellIndicator = pobjOrderInfo.BuySellIndicator
        SetRemainingControls()
        Dim blnOldValue As Boolean
        Dim blnOldCheckedValue As Boolean
        ' When the security has no defaults of its own, each global flag chooses between the
        ' global default and the value just copied from pobjOrderInfo; disclosed quantity has no
        ' fallback and stays empty when its flag is off.
        If mobjOrderEntry.SecurityInfo.IsDefaultOrdSettings = False Then
            If gblnUseDefaultPrice = True Then
                txtPrice.Text = glngDefaultPrice
            Else
                txtPrice.Text = mobjOrderEntry.Price
            End If

            If gblnUseDefaultQuantity = True Then
                txtVolume.Text = glngDefaultQuantity
            Else
                txtVolume.Text = mobjOrderEntry.Volume
            End If

            If gblnUseDefaultDQ = True Then
                txtDisclosedVolume.Text = glngDefaultDisclosedQuantity
            End If
        Else
            ' A security default is used only if it is non-blank, numeric and non-zero, e.g. "0"
            ' or "abc" leaves the box with its current text; quantities are tested with CInt and
            ' price with CDec, so a fractional price still passes.
            If Not String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultDQ) AndAlso (IsNumeric(mobjOrderEntry.SecurityInfo.defaultDQ) AndAlso CInt(mobjOrderEntry.SecurityInfo.defaultDQ) <> 0) Then
                txtDisclosedVolume.Text = mobjOrderEntry.SecurityInfo.defaultDQ
            End If

            If Not String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultQTY) AndAlso (IsNumeric(mobjOrderEntry.SecurityInfo.defaultQTY) AndAlso CInt(mobjOrderEntry.SecurityInfo.defaultQTY) <> 0) Then
                txtVolume.Text = mobjOrderEntry.SecurityInfo.defaultQTY
            End If

            If Not String.IsNullOrWhiteSpace(mobjOrderEntry.SecurityInfo.defaultPrice) AndAlso (IsNumeric(mobjOrderEntry.SecurityInfo.defaultPrice) AndAlso CDec(mobjOrderEntry.SecurityInfo.defaultPrice) <> 0) Then
                txtPrice.Text = mobjOrderEntry.SecurityInfo.defaultPrice
            End If
        End If

        ' Client and pro-client defaults apply only when IVRS is off; with IVRS on,
        ' PopulateControls can fill the back-office id from IVRS_UserLoginId instead.
        If gblnIVRS_Configured = False Then
            If RETAIN_CLIENT = False Then
                ' When the client is not retained, the back-office id box is cleared, or
                ' pre-filled with the account prefix; a prefix made only of spaces counts as
                ' empty.
                If gstrAccountPrefix.Trim.Length = 0 Then
                    ctlBackOfficeId.SetTxtBackOfficeId = ""
                Else
                    ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
                End If

            End If
            ' Assigning Checked the value it already holds does not raise CheckedChanged, so the
            ' handler is called directly in that case; this way the pro-client handler runs
            ' whether or not the state changes.
            If pnlProClient.Enabled AndAlso gblnDefaultSettingOfProClientIfApplicable = True Then
                If chkProClient.Checked = True Then
                    blnOldCheckedValue = True
                End If
                chkProClient.Checked = True
                If blnOldCheckedValue Then chkProClient_CheckedChanged(Nothing, Nothing)
            Else
                'Set the value to default on selection of script
                If chkProClient.Checked = False Then
                    blnOldValue = True
                End If
                chkProClient.Checked = False
                If blnOldValue Then chkProClient_CheckedChanged(Nothing, Nothing)
            End If
        End If
        SetBuySellIndicatorColor()
        ' Users of type USER_TYPE_NRI get delivery forced on and locked. Other users who are
        ' neither administrators nor employees and have no sub-users get delivery locked on unless
        ' SpeculativeUser is True, in which case the box stays editable and keeps its state.
        If (Not mobjBusinessLogic Is Nothing) AndAlso (Not mobjBusinessLogic.LoginDetails Is Nothing) Then
            If mobjBusinessLogic.LoginDetails.UserType = USER_TYPE_NRI Then
                chkDelivery.Checked = True
                chkDelivery.Enabled = False
            ElseIf mobjBusinessLogic.LoginDetails.UserType <> USER_TYPE_ADMINISTRATOR AndAlso mobjBusinessLogic.LoginDetails.UserType <> USER_TYPE_EMPLOYEE AndAlso mobjBusinessLogic.LoginDetails.HasSubUsers = False Then
                If SpeculativeUser = False Then
                    chkDelivery.Checked = True
                End If
                chkDelivery.Enabled = SpeculativeUser
            End If
        End If
    End Sub

    ''' <summary>
    ''' Most controls are written only when their value differs from the target; delivery is the
    ''' exception and is always assigned from gblnDefaultSettingOfDelivery, so it must run after
    ''' anything that should not be overridden by that default.
    ''' </summary>
    Private Sub SetRemainingControls()
        txtDisclosedVolume.Text = ""
        txtTriggerPrice.Text = ""
        txtUserReason.Text = ""
        If cboBookType.Text <> ORDER_TYPE_RL Then
            cboBookType.Text = ORDER_TYPE_RL
        End If
        If chkImmediateOrCancel.Checked = True Then
            chkImmediateOrCancel.Checked = False
        End If
        If ChkBlockDeal.Checked = True Then
            ChkBlockDeal.Checked = False
        End If
        ' Retention status defaults to gstrOrdRetentionStatus when that is non-blank, and to
        ' EOTODY otherwise.
        If gstrOrdRetentionStatus.Trim.Length > 0 Then
            If cboOrderRetentionStatus.Text <> gstrOrdRetentionStatus Then
                cboOrderRetentionStatus.Text = gstrOrdRetentionStatus
            End If
        Else
            If cboOrderRetentionStatus.Text <> EOTODY Then
                cboOrderRetentionStatus.Text = EOTODY
            End If
        End If
        If cboInstitutionalClient.Text <> "Constants.General.CLIENT" Then
            cboInstitutionalClient.Text = CLIENT_TYPE_OF_PREVIOUS_ORDER
        End If
        If CmbSegment.Text <> "" Then
            CmbSegment.Text = ""
        End If
        chkDelivery.Checked = gblnDefaultSettingOfDelivery

    End Sub
    ''' <summary>
    ''' property to store bussiness logic object
    ''' </summary>
    ''' <remarks></remarks>
    Public Property BusinessLogic() As Utilities.BusinessLogic
        Get
            Return mobjBusinessLogic

        End Get
        Set(ByVal value As Utilities.BusinessLogic)
            ' A Nothing value falls back to the global gobjBusinessLogic; user id and
            ' DefaultInstitutionalOrders are then read from its LoginDetails, which must not be
            ' Nothing at this point.
            If value Is Nothing Then
                mobjBusinessLogic = gobjBusinessLogic
            Else
                mobjBusinessLogic = value
            End If
            mlngUserId = mobjBusinessLogic.LoginDetails.UserId
            DefaultInstitutionalOrders = mobjBusinessLogic.LoginDetails.InstitutionalClient

            ' An order that already exists is given the same business object so both refer to one
            ' login context.
            If Not mobjOrderEntry Is Nothing Then
                mobjOrderEntry.BusinessLogic = mobjBusinessLogic
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property having order entry object
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OrderInfo() As CashOrderInfo
        Get
            Return mobjOrderEntry
        End Get
        Set(ByVal value As CashOrderInfo)
            ' After this, mobjOrderEntry refers to a new CashOrderEntry built from value rather
            ' than to value itself, and the getter returns that new object.
            mobjOrderEntry = New CashOrderEntry(value)
        End Set
    End Property

#End Region

#Region "Procedures"
    ''' <summary>
    ''' procedure to populate exchange drop down
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateExchange()
        ' Falls back to the global business object when none is set, and leaves the combo as it is
        ' if that is also Nothing or has no EMS.
        If (mobjBusinessLogic Is Nothing) Then
            mobjBusinessLogic = gobjBusinessLogic
        End If

        If (Not mobjBusinessLogic Is Nothing) Then
            If (Not mobjBusinessLogic.EMS Is Nothing) Then
                ' The removals below match entries by the display string from GetExchangeString,
                ' so they only take effect if FillExchangeCombo adds those same strings; each
                ' removal is guarded by Contains, so a missing entry is skipped.
                mobjBusinessLogic.EMS.FillExchangeCombo(cboExchange, False)

                'Removes the NCDEX from the ComboBox
                If (cboExchange.Items.Contains(gobjUtilityEMS.GetExchangeString(EX_NCDEX_VALUE))) Then
                    cboExchange.Items.Remove(gobjUtilityEMS.GetExchangeString(EX_NCDEX_VALUE))
                End If
                'Removes the NMCE from the ComboBox
                If (cboExchange.Items.Contains(gobjUtilityEMS.GetExchangeString(EX_NMCE_VALUE))) Then
                    cboExchange.Items.Remove(gobjUtilityEMS.GetExchangeString(EX_NMCE_VALUE))
                End If
                'Removes the INDIAINX from the ComboBox
                If (cboExchange.Items.Contains(gobjUtilityEMS.GetExchangeString(EX_INDIAINX_VALUE))) Then
                    cboExchange.Items.Remove(gobjUtilityEMS.GetExchangeString(EX_INDIAINX_VALUE))
                End If
                'Removes the DGCX from the ComboBox
                If (cboExchange.Items.Contains(gobjUtilityEMS.GetExchangeString(EX_DGCX_VALUE))) Then
                    cboExchange.Items.Remove(gobjUtilityEMS.GetExchangeString(EX_DGCX_VALUE))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procedure to populate Order Entry object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PopulateOrderEntrObjWithStaticData() As Boolean
        ' Returns True only when a security is found for the order's exchange, token and market
        ' and its symbol is copied onto the order. A failed lookup sets SecurityInfo to Nothing
        ' and returns False; if the lookup throws, False is returned and SecurityInfo keeps its
        ' earlier value.
        Try
            'Here get the SecurityInfo object by using the details present in the Order object.
            Dim objScriptSqlDetails As Utilities.SecurityBase
            ' With either local-database flag on, the script comes from gobjUtilitySQLScript;
            ' otherwise it comes from the global gobjBusinessLogic's ScriptDetails, not this
            ' control's mobjBusinessLogic.
            If _
                gblnLDBAll _
                OrElse gblnLDBSelf _
                Then
                objScriptSqlDetails = gobjUtilitySQLScript.GetScript(gobjUtilityEMS.GetExchangeId( _
                    mobjOrderEntry.Exchange), mobjOrderEntry.Token, gobjUtilityEMS.GetMarketId( _
                    mobjOrderEntry.Market, ""))
            Else
                objScriptSqlDetails = _
                    gobjBusinessLogic.ScriptDetails.GetScript(gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange), _
                mobjOrderEntry.Token, gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, ""))
            End If
            mobjOrderEntry.SecurityInfo = objScriptSqlDetails
            If Not mobjOrderEntry.SecurityInfo Is Nothing Then
                mobjOrderEntry.Symbol = mobjOrderEntry.SecurityInfo.Symbol
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' procedure to populate cotnrols
    ''' </summary>
    ''' <param name="pblnAddOrderEntry"></param>
    ''' <remarks></remarks>
    Private Sub PopulateControls(ByVal pblnAddOrderEntry As Boolean, Optional ByVal pbnUpdateOnlyPrcNQty As Boolean = False)
        ' A full populate fills the exchange, book type and retention combos, hands login details
        ' to the back-office control, loads DMA brokers and then shows the order via
        ' SetValuesToControl. With pbnUpdateOnlyPrcNQty True, only the IVRS back-office id is
        ' applied, and only when IVRS is configured.
        If pbnUpdateOnlyPrcNQty = False Then
            PopulateExchange()
            FillBookType()
            FillEOD(cboOrderRetentionStatus)

            If Not mobjBusinessLogic Is Nothing Then
                If Not mobjBusinessLogic.LoginDetails Is Nothing Then
                    ctlBackOfficeId.LoginDetails = mobjBusinessLogic.LoginDetails
                    If LoginBackOfficeIdControl.BackOffice.IS_DMA = True Then
                        If Not (mobjBusinessLogic.LoginDetails.DMA_Brokers Is Nothing) AndAlso (mobjBusinessLogic.LoginDetails.DMA_Brokers.Length > 0) Then
                            ' Brokers are added only on the first populate; later calls keep the
                            ' list and clear its selection, so repeated populates do not duplicate
                            ' entries.
                            If cboDMABrokers.Items.Count = 0 Then
                                cboDMABrokers.Items.AddRange(mobjBusinessLogic.LoginDetails.DMA_Brokers)
                            Else
                                cboDMABrokers.SelectedIndex = -1
                            End If
                        End If
                    End If
                End If
            End If
            SetValuesToControl(pblnAddOrderEntry)
            ' Bulk-order entries have the exchange locked after the controls are filled.
            If mobjOrderEntry.UsedForBulkOrders = True Then
                cboExchange.Enabled = False
            End If
        Else
            If gblnIVRS_Configured = True Then
                ctlBackOfficeId.SetTxtBackOfficeId = IVRS_UserLoginId
                ' The id box is disabled so the IVRS user cannot be changed from this form.
                ctlBackOfficeId.Enabled = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' procedure to set values from controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValuesFromControl()
        'This flag is set so that the Order entry object when sent to the server gets parsed correctly.
        If mobjOrderEntry.Mode = 1 OrElse mobjOrderEntry.Mode = 3 Then
            'Setting the mode of the order object.
            'Mode will be added for new orders and modified for already placed orders
            mobjOrderEntry.Mode = 1
            'Options are added for ViewQuoteFromBuySell Screen
            'The combo box visible property is set to false and the saved value will be used
            'This is resaved here if something is changed.

            mobjOrderEntry.Exchange = cboExchange.Text
            ' Symbol is read from txtSymbol when the exchange id equals EX_BSE_VALUE and from
            ' txtSymbolNse otherwise, so Exchange must be stored first.
            If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE Then
                mobjOrderEntry.Symbol = txtSymbol.Text.Trim
            Else
                mobjOrderEntry.Symbol = txtSymbolNse.Text.Trim
            End If
            mobjOrderEntry.Series = txtSeries.Text.Trim

            mobjOrderEntry.Volume = txtVolume.Text.Trim
            mobjOrderEntry.DisclosedVolume = txtDisclosedVolume.Text.Trim
            mobjOrderEntry.Price = txtPrice.Text.Trim
            mobjOrderEntry.TriggerPrice = txtTriggerPrice.Text.Trim

            ' The LTP cache is keyed with "-" where the order key uses "^", e.g. key A^B^C is
            ' looked up as A-B-C; with no cache or no entry, LTP keeps its earlier value.
            If Not LDB.CurrentMarketByPrice.mobjLTPDataHash Is Nothing Then
                If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjOrderEntry.Key.Replace("^", "-")) Then
                    mobjOrderEntry.LTP = LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjOrderEntry.Key.Replace("^", "-")).LTP
                End If
            End If

            ' When the back-office text equals the sub-user detail, the sub-user's back-office id
            ' is stored; otherwise the typed text itself is taken as the id.
            If ctlBackOfficeId.SubUserDetail = ctlBackOfficeId.MyTextData Then
                mobjOrderEntry.BackOfficeId = ctlBackOfficeId.SubUserBackOfficeId
            Else
                mobjOrderEntry.BackOfficeId = ctlBackOfficeId.MyTextData
            End If
            mobjOrderEntry.ProClientIndicator = chkProClient.Checked
            mobjOrderEntry.OrderRetentionStatus = cboOrderRetentionStatus.Text
            mobjOrderEntry.InstitutionalClient = cboInstitutionalClient.Text
            mobjOrderEntry.ParticipantCode = txtParticipantCode.Text.Trim
            mobjOrderEntry.Delivery = chkDelivery.Checked
            mobjOrderEntry.ActualApproverId = mlngUserId
            ' Remaining volume is cleared, while remaining disclosed volume is set to the full
            ' disclosed volume from the box.
            mobjOrderEntry.VolumeRemaining = ""
            mobjOrderEntry.DisclosedVolumeRemaining = txtDisclosedVolume.Text.Trim

            ' UserId is the sub-user selected in the back-office control, while AdminUsId is the
            ' globally logged-in user, so the two differ when ordering for a sub-user;
            ' ActualApproverId comes from the BusinessLogic setter.
            mobjOrderEntry.UserId = ctlBackOfficeId.SubSelectedUserID
            mobjOrderEntry.AdminUsId = gobjUtilityLoginDetails.UserId

            mobjOrderEntry.BatchOrder = False

            ' A block deal counts only when the box is ticked and its panel is visible, so a
            ' ticked box on a hidden panel gives False.
            If ChkBlockDeal.Checked = True AndAlso pnlBlockDeal.Visible = True Then
                mobjOrderEntry.BlockDeal = True
            Else
                mobjOrderEntry.BlockDeal = False
            End If
            mobjOrderEntry.Reason = txtUserReason.Text.Trim
            mobjOrderEntry.ImmediateOrCancel = chkImmediateOrCancel.Checked
            ' OrderType and BookType both take the book type combo's text.
            mobjOrderEntry.OrderType = cboBookType.Text.Trim
            mobjOrderEntry.BookType = cboBookType.Text.Trim

        ElseIf mobjOrderEntry.Mode = 2 Then
            ' In mode 2, exchange, symbol, series, user ids, reason and batch flag keep their
            ' earlier values, and the back-office id always comes from the sub-user value,
            ' whatever is typed in the box.
            mobjOrderEntry.Volume = txtVolume.Text.Trim
            mobjOrderEntry.DisclosedVolume = txtDisclosedVolume.Text.Trim
            mobjOrderEntry.Price = txtPrice.Text.Trim
            mobjOrderEntry.TriggerPrice = txtTriggerPrice.Text.Trim

            If Not LDB.CurrentMarketByPrice.mobjLTPDataHash Is Nothing Then
                If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjOrderEntry.Key.Replace("^", "-")) Then
                    mobjOrderEntry.LTP = LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjOrderEntry.Key.Replace("^", "-")).LTP
                End If
            End If
            mobjOrderEntry.BackOfficeId = ctlBackOfficeId.SubUserBackOfficeId
            mobjOrderEntry.ProClientIndicator = chkProClient.Checked
            mobjOrderEntry.OrderRetentionStatus = cboOrderRetentionStatus.Text
            mobjOrderEntry.InstitutionalClient = cboInstitutionalClient.Text
            mobjOrderEntry.ParticipantCode = txtParticipantCode.Text.Trim
            mobjOrderEntry.Delivery = chkDelivery.Checked
            If ChkBlockDeal.Checked = True AndAlso pnlBlockDeal.Visible = True Then
                mobjOrderEntry.BlockDeal = True
            Else
                mobjOrderEntry.BlockDeal = False
            End If
            ' The security is looked up only when missing (or the empty one a new order starts
            ' with), and by symbol and series rather than token.
            If mobjOrderEntry.SecurityInfo Is Nothing OrElse mobjOrderEntry.SecurityInfo.Id <= 0 Then
                Dim objScriptSqlDetails As Utilities.SecurityBase
                If _
                    gblnLDBAll _
                    OrElse gblnLDBSelf _
                    Then
                    ' This lookup passes exchange id, market id, symbol and series, taking
                    ' exchange and market ids from this control's EMS.
                    objScriptSqlDetails = gobjUtilitySQLScript.GetScript(mobjBusinessLogic.EMS.GetExchangeId( _
                        mobjOrderEntry.Exchange), mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, ""), _
                            mobjOrderEntry.Symbol, mobjOrderEntry.Series)
                Else
                    objScriptSqlDetails = _
                        mobjBusinessLogic.ScriptDetails.GetScript(mobjBusinessLogic.EMS.GetExchangeId( _
                            mobjOrderEntry.Exchange), mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, ""), _
                        mobjOrderEntry.Symbol, mobjOrderEntry.Series)
                End If
                mobjOrderEntry.SecurityInfo = objScriptSqlDetails
            End If
            mobjOrderEntry.ImmediateOrCancel = chkImmediateOrCancel.Checked
            mobjOrderEntry.OrderType = cboBookType.Text.Trim
            mobjOrderEntry.BookType = cboBookType.Text.Trim
        End If
        ' Segment is copied only while its combo is visible, otherwise SegmentValue keeps its
        ' earlier value; this step runs for every mode, including modes other than 1, 2 and 3,
        ' which skip both branches above.
        If CmbSegment.Visible Then mobjOrderEntry.SegmentValue = CmbSegment.SelectedValue
    End Sub

#End Region
End Class
