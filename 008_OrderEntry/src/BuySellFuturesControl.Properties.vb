' Binds the futures buy/sell form to its order-entry object, mobjOrderEntry. OrderInfo replaces
' that object, and PopulateOrderEntrObjWithStaticData fills it with contract data. setPriceNQty
' then pushes price, quantity and client settings into the controls, calling SetRemainingControls
' for per-market and per-exchange defaults. BusinessLogic and PopulateExchange both fall back to
' the global business logic, then call SetLoginRelatedInfo so the order object uses the same login
' context. RETAIN_CLIENT and IVRS_UserLoginId are Shared, so their values apply to every instance
' of the control.
Option Explicit On

Imports System.Xml.XPath
Imports System.Type
Imports Utilities
Imports ContractSelector
Imports LoginBackOfficeIdControl
Imports Constants.General


Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

    ' Property which will DELETED if the IVRS functionality is successful in Trading

    ReadOnly Property CurrentKey() As String
        Get
            ' The key is token, exchange id and market id joined by "^", rebuilt on every read and
            ' cached in mstrCurrentKey. For example, token "123", exchange id "1" and market id
            ' "2" give "123^1^2".
            mstrCurrentKey = ctlContractSelector.CurrentToken & "^" & gobjUtilityEMS.GetExchangeId(cboExchange.Text) & "^" & gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "")
            Return mstrCurrentKey
        End Get
    End Property

    ''' <summary>
    ''' Has no getter; it only shows or hides the block-deal checkbox.
    ''' </summary>
    WriteOnly Property VisibleNLT() As Boolean
        Set(ByVal value As Boolean)
            chkBlockDeal.Visible = value
        End Set
    End Property
    Public Shared Property RETAIN_CLIENT() As Boolean
        Set(ByVal value As Boolean)
            ' While gblnIVRS_Configured is set, any assigned value is stored as False, so client
            ' retention can only be switched on without IVRS.
            If Not gblnIVRS_Configured Then
                lblnRetainClient = value
            Else
                lblnRetainClient = False
            End If


        End Set
        Get
            Return lblnRetainClient
        End Get
    End Property


    Public Shared Property IVRS_UserLoginId() As String
        Set(ByVal value As String)
            lstrIVRS_UserLoginId = value
            ' The event is raised on every assignment, even when the login id has not changed.
            RaiseEvent IVRS_UserChanged(value)
        End Set
        Get
            Return lstrIVRS_UserLoginId
        End Get
    End Property


    Public Sub ForcefullySetOrderModeToEdit()
        ' Mode is switched first, and the snapshot is then taken from the same object.
        mobjOrderEntry.Mode = OrderMode.Edit
        ' What the order holds before the change, for the order-details window to show what changed.
        mobjOldOrderEntry = New ChangedOrderDetails(mobjOrderEntry)
    End Sub

    ''' <summary>
    ''' Copies price, volume and side into the order, then picks the text-box values. For contracts
    ''' without default settings, the global defaults win when their flags are set; otherwise the
    ''' order's own values are used. For contracts with default settings, the contract's
    ''' defaultPrice, defaultQTY and defaultDQ are used, but only when numeric. For example, with
    ''' gblnUseDefaultPrice off, Price "12.5" shows "12.5000" and an empty Price shows "0.0000".
    ''' </summary>
    Public Sub setPriceNQty(ByVal pobjOrderInfo As OrderInfo)


        ' Resets the book type to the first entry, which SetRemainingControls may then override
        ' for the current market and exchange.
        cboBookType.SelectedIndex = 0
        mobjOrderEntry.Price = pobjOrderInfo.Price
        mobjOrderEntry.Volume = pobjOrderInfo.Volume
        mobjOrderEntry.BuySellIndicator = pobjOrderInfo.BuySellIndicator

        If Not mobjOrderEntry.ContractInfo.IsDefaultOrdSettings Then
            If gblnUseDefaultPrice Then
                txtPrice.Text = glngDefaultPrice.ToString("0.0000")
            Else
                txtPrice.Text = If(String.IsNullOrEmpty(mobjOrderEntry.Price), "0.0000", CDbl(mobjOrderEntry.Price).ToString("0.0000"))
            End If
        ElseIf IsNumeric(mobjOrderEntry.ContractInfo.defaultPrice) Then
            txtPrice.Text = CType(IIf(String.IsNullOrEmpty(mobjOrderEntry.ContractInfo.defaultPrice), "0.0000", CDbl(mobjOrderEntry.ContractInfo.defaultPrice).ToString("0.0000")), String)
        End If

        ' Must run after txtPrice is set, because the USE branch reads it to choose the book type.
        ' It must also run before the quantity defaults below, because it clears
        ' txtDisclosedVolume and would wipe them.
        SetRemainingControls()

        If Not mobjOrderEntry.ContractInfo.IsDefaultOrdSettings Then
            If gblnUseDefaultQuantity Then
                txtVolume.Text = CType(glngDefaultQuantity, String)
            Else
                txtVolume.Text = mobjOrderEntry.Volume
            End If
            '*** Automatic population of Default disclosed Qty or the database set default disclosde qty for FNO
            If gblnUseDefaultDQ Then
                txtDisclosedVolume.Text = CType(glngDefaultDisclosedQuantity, String)
            End If
        Else
            If IsNumeric(mobjOrderEntry.ContractInfo.defaultDQ) Then
                txtDisclosedVolume.Text = mobjOrderEntry.ContractInfo.defaultDQ
            End If
            If IsNumeric(mobjOrderEntry.ContractInfo.defaultQTY) Then
                txtVolume.Text = mobjOrderEntry.ContractInfo.defaultQTY
            End If
        End If

        '*** Automatic population of Default Protection percentage 
        If (Not gblnUseDefaultProtectionPercentage) Then
            If Not mobjOrderEntry.ContractInfo Is Nothing Then
                ' The protection percentage is filled only when the global default-protection flag
                ' is off, the trigger label reads "Prot %", and the contract's value is non-empty.
                If (lblTriggerPrice.Text = "Prot %" AndAlso Not mobjOrderEntry.ContractInfo.defaultProtPer Is Nothing) Then
                    If mobjOrderEntry.ContractInfo.defaultProtPer.Length > 0 Then
                        txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                    End If
                End If
            End If
        End If

        ' Client fields are touched only when IVRS is not configured. Unless RETAIN_CLIENT is set,
        ' the back-office id is reset to the account prefix, or to empty when the prefix is blank.
        If Not gblnIVRS_Configured Then
            If Not RETAIN_CLIENT Then
                If gstrAccountPrefix.Trim.Length = 0 Then
                    ctlBackOfficeId.SetTxtBackOfficeId = ""
                Else
                    ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
                End If
            End If
            ' Add condition for default pro client setting
            If pnlProClient.Enabled AndAlso gblnDefaultSettingOfProClientIfApplicable Then
                chkProClient.Checked = True
                ' The handler is called directly because assigning Checked its current value does
                ' not raise CheckedChanged. This way the dependent controls are refreshed in both
                ' branches.
                chkProClient_CheckedChanged(Nothing, Nothing)
            Else
                chkProClient.Checked = False
                chkProClient_CheckedChanged(Nothing, Nothing)
            End If
        End If

        ' Runs last so the colour reflects the BuySellIndicator copied at the top.
        SetBuySellIndicatorColor()
    End Sub

    ''' <summary>
    ''' Clears disclosed volume, remarks and the block-deal flag. It then refills the retention
    ''' combo through FillGoodTillCancel and sets book type, client type and retention by market id
    ''' and exchange id. Exchanges not matched in a branch keep the book type chosen by the caller.
    ''' </summary>
    Private Sub SetRemainingControls()
        txtDisclosedVolume.Text = ""
        txtUserRemarks.Text = ""

        If chkBlockDeal.Checked Then chkBlockDeal.Checked = False

        ' For Derivative and currency in commodities 
        If gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_CURRENCY_VALUE OrElse (gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_COMMODITIES_VALUE AndAlso gstrFNOInstrumentName = INSTRUMENT_TYPE_FUTURE_CURRENCY) Then
            FillGoodTillCancel(mobjOrderEntry.Exchange, mobjOrderEntry.Market)

            If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_USE_VALUE Then
                If cboClientType.Text <> CLIENT Then
                    ' Any client type other than CLIENT is replaced with
                    ' CLIENT_TYPE_OF_PREVIOUS_ORDER.
                    cboClientType.Text = CLIENT_TYPE_OF_PREVIOUS_ORDER
                End If
                 ' For symbols under six characters, the price decides the book type. A blank or
                 ' zero price such as "0" gives ORDER_TYPE_PF_CONV, while "74.25" gives
                 ' ORDER_TYPE_LIMIT.
                 If ctlContractSelector.Symbol.Length < 6 Then
                            If (txtPrice.Text.Trim.Length = 0 OrElse (IsNumeric(txtPrice.Text) AndAlso CDbl(txtPrice.Text) = 0)) Then
                                cboBookType.Text = ORDER_TYPE_PF_CONV
                            Else
                                cboBookType.Text = ORDER_TYPE_LIMIT
                            End If
                End If

            ElseIf gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_NSE_VALUE Then

                cboBookType.Text = ORDER_TYPE_RL
            ElseIf gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_INDIAINX_VALUE Then

                cboBookType.Text = ORDER_TYPE_RL
                If cboClientType.Text <> CLIENT Then
                    cboClientType.Text = CLIENT
                End If

                If txtUserRemarks.Text.Trim.Length <> 0 Then
                    txtUserRemarks.Text = ""
                End If

                ' A non-blank gstrOrdRetentionStatus overrides the GFD retention; the combo is
                ' only written when its text differs.
                If gstrOrdRetentionStatus.Trim.Length > 0 Then

                    If cboGoodTillCancel.Text <> gstrOrdRetentionStatus Then
                        cboGoodTillCancel.Text = gstrOrdRetentionStatus
                    End If

                Else
                    If cboGoodTillCancel.Text <> RETENTION_GFD Then
                        cboGoodTillCancel.Text = RETENTION_GFD
                    End If

                End If

            End If

        ElseIf gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_DERIVATIVE_VALUE Then

            FillGoodTillCancel(mobjOrderEntry.Exchange, mobjOrderEntry.Market)

        
            If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_NSE_VALUE Then
                cboBookType.Text = ORDER_TYPE_RL
                If cboClientType.Text <> CLIENT Then
                    cboClientType.Text = CLIENT
                End If
            ElseIf gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE Then
                txtParticipantCode.Text = ""
                cboBookType.Text = ORDER_TYPE_LIMIT
            End If


        ElseIf gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_COMMODITIES_VALUE Then
            FillGoodTillCancel(mobjOrderEntry.Exchange, mobjOrderEntry.Market)

            If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_INDIAINX_VALUE Then
                cboBookType.Text = ORDER_TYPE_RL
                txtUserRemarks.Text = ""
                cboGoodTillCancel.Text = RETENTION_GFD
            ElseIf gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_NCDEX_VALUE Then
                txtParticipantCode.Text = ""
                cboBookType.Text = ORDER_TYPE_LIMIT
            End If

        End If

    End Sub

    Public Property BusinessLogic() As BusinessLogic
        Get
            Return mobjBusinessLogic
        End Get
        Set(ByVal Value As BusinessLogic)
            ' Assigning Nothing falls back to the global business logic. Either way,
            ' SetLoginRelatedInfo runs so the institutional flag and the order object follow the
            ' new value.
            If Value Is Nothing Then
                mobjBusinessLogic = gobjBusinessLogic
            Else
                mobjBusinessLogic = Value
            End If
            SetLoginRelatedInfo()
        End Set
    End Property

    Private Sub SetLoginRelatedInfo()
        mblnInstitutionalClient = mobjBusinessLogic.LoginDetails.InstitutionalClient
        ' The order object may not exist yet when BusinessLogic is assigned before OrderInfo.
        If Not mobjOrderEntry Is Nothing Then
            mobjOrderEntry.BusinessLogic = mobjBusinessLogic
        End If
    End Sub

    Public Property OrderInfo() As DerivativesOrderInfo
        Get
            Return mobjOrderEntry
        End Get

        Set(ByVal Value As DerivativesOrderInfo)
            ' The assigned value is wrapped in a new DerivativesOrderEntry, and the getter returns
            ' that wrapper rather than the object that was assigned.
            mobjOrderEntry = New DerivativesOrderEntry(Value)
        End Set
    End Property

    Private Sub PopulateExchange()

        If mobjBusinessLogic Is Nothing Then
            mobjBusinessLogic = gobjBusinessLogic
            SetLoginRelatedInfo()
        End If
        If Not mobjBusinessLogic Is Nothing Then
            If Not mobjBusinessLogic.EMS Is Nothing Then
                ' The exchange combo is filled only when both the business logic and its EMS
                ' exist; otherwise it is left as it is.
                mobjBusinessLogic.EMS.FillExchangeCombo(cboExchange, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the contract by exchange id, token and market id, trying the local database first
    ''' when gblnLDBSelf is set and then the service. Returns True only when a contract is found and
    ''' copied into the order; a missing contract or any exception returns False.
    ''' </summary>
    Private Function PopulateOrderEntrObjWithStaticData() As Boolean
        Try

            Dim Info As ContractBase = Nothing

            ' Try First to get static data from the SQLITE DB. If not available, then get it through service

            If gblnLDBSelf OrElse gblnLDBSelf Then
                ' When gblnLDBSelf is set, the script comes from the local database; otherwise, or
                ' when the local database does not have it, it comes from the service.
                Info = CType(gobjUtilitySQLScript.GetScript(gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange), mobjOrderEntry.Token, gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "")), ContractBase)
            End If
            ' Covers both a disabled local lookup and a script the local database did not return.
            If Info Is Nothing Then
                Info = CType(gobjBusinessLogic.ScriptDetails.GetScript(gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange), mobjOrderEntry.Token, gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "")), ContractBase)
            End If

            ' Assigned before the null check, so a failed lookup leaves ContractInfo as Nothing
            ' instead of the previous contract.
            mobjOrderEntry.ContractInfo = Info

            If Not mobjOrderEntry.ContractInfo Is Nothing Then
                mobjOrderEntry.InstrumentName = mobjOrderEntry.ContractInfo.InstrumentName
                mobjOrderEntry.Symbol = mobjOrderEntry.ContractInfo.Symbol
                mobjOrderEntry.Name = mobjOrderEntry.ContractInfo.Name
                mobjOrderEntry.ExpiryDate = mobjOrderEntry.ContractInfo.DisplayExpiryDate
                mobjOrderEntry.StrikePrice = CType(mobjOrderEntry.ContractInfo.DisplayStrikePrice, String)
                mobjOrderEntry.OptionType = mobjOrderEntry.ContractInfo.OptionType

                If gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_INDIAINX_VALUE OrElse gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_DGCX_VALUE OrElse (gobjUtilityEMS.GetExchangeId(mobjOrderEntry.Exchange) = gobjUtilityEMS.GetExchangeId(EX_USE) AndAlso gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_CURRENCY_VALUE) Then
                    ' INDIAINX, DGCX and USE currency orders default to a volume of 1; all others
                    ' default to the contract's board lot quantity.
                    mobjOrderEntry.Volume = CType(1, String)
                Else
                    mobjOrderEntry.Volume = CType(mobjOrderEntry.ContractInfo.BoardLotQuantity, String)
                End If

            Else
                Return False
            End If
        Catch ex As Exception
            ' Fields already copied before the exception stay on the order object.
            Return False
        End Try
        Return True
    End Function

End Class
