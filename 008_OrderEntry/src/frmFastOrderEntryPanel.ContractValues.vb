' Builds the contract-order data for the fast order-entry form from the shared order object
' mobjDerOrderInfo, the form fields mintExchangeId and mintMarketId, and Mode.
' SetOrderTypeContract fills the order-type combo when an existing order is edited, using
' GetOrderTypeContract to turn stored type codes into display text. GetNamesContract and
' GetValuesContract return two string arrays that pair up by index: slot n of the first names the
' field whose value is in slot n of the second. Both read the same exchange, market, mode and
' chkDelivery.Visible conditions, so a change to one slot's rule usually needs the matching change
' in the other method.
Imports Constants

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

#Region "Variable declarations"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Picks the order-type text for cboBookType from the loaded order and the exchange. The text
    ''' is written in the Finally block, so the combo is set on every call, even when an error
    ''' occurs.
    ''' </summary>
    Private Sub SetOrderTypeContract()
        Dim strOrderType As String = String.Empty
        Try
            ' A new order starts with a blank order type, and the user chooses it.
            If Mode = OrderEntry.BuySellCashControl.MODES.Add Then
                strOrderType = ""
            ElseIf Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                ' For these exchanges only the trigger price decides the type. For example, "12.5"
                ' gives SL, while "0" or a blank gives RL. The blank check before CDbl keeps an
                ' empty trigger from being converted.
                If mintExchangeId = General.EX_NSE_VALUE Or mintExchangeId = General.EX_NCDEX_VALUE Or mintExchangeId = General.EX_INDIAINX_VALUE Then
                    If mobjDerOrderInfo.TriggerPrice.Trim <> "" AndAlso CDbl(mobjDerOrderInfo.TriggerPrice.Trim) <> 0 Then
                        strOrderType = General.ORDER_TYPE_SL
                    Else
                        strOrderType = General.ORDER_TYPE_RL
                    End If
                ElseIf mintExchangeId = General.EX_NMCE_VALUE OrElse mintExchangeId = General.EX_BSE_VALUE OrElse mintExchangeId = gobjUtilityEMS.GetExchangeId(General.EX_USE) Then
                    ' Known stored codes become display names. Any other code comes back
                    ' unchanged, which is how a raw "IOC" reaches the BSE check below.
                    strOrderType = GetOrderTypeContract(mobjDerOrderInfo.OrderType)

                    If mintExchangeId = General.EX_BSE_VALUE Then
                        If strOrderType = "IOC" Then
                            strOrderType = General.ORDER_TYPE_SL

                        End If

                    End If
                    ' On BSE an SL type stays SL, including one that came from IOC. On NMCE and
                    ' USE it is shown as the non-convertible stop-loss entry.
                    If strOrderType = General.ORDER_TYPE_SL Then
                        If mintExchangeId <> General.EX_BSE_VALUE Then
                            strOrderType = General.ORDER_TYPE_STOPLOSS_NONCONV
                        End If
                    End If
                    If strOrderType = General.ORDER_TYPE_RL Then
                        strOrderType = General.ORDER_TYPE_LIMIT
                    End If
                ElseIf mintExchangeId = General.EX_DGCX_VALUE Then
                    ' In this branch strOrderType is still the empty string from its declaration.
                    ' So a zero or blank trigger price gives LIMIT, and a non-zero trigger gives
                    ' SL.
                    If mobjDerOrderInfo.TriggerPrice.Trim <> "" AndAlso CDbl(mobjDerOrderInfo.TriggerPrice.Trim) <> 0 Then
                        strOrderType = General.ORDER_TYPE_SL
                    Else
                        If strOrderType = "" Then
                            strOrderType = General.ORDER_TYPE_LIMIT
                        Else
                            strOrderType = General.ORDER_TYPE_RL
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' If CDbl fails, for example on a non-numeric trigger price such as "abc", the combo
            ' is left blank instead of the error being raised.
            strOrderType = ""
        Finally
            cboBookType.Text = strOrderType
        End Try
    End Sub

    ''' <summary>
    ''' Maps the stored order-type value codes to their display names. Codes it does not list are
    ''' returned as they are, so the caller can still test them.
    ''' </summary>
    Private Shared Function GetOrderTypeContract(ByVal pstrOrderType As String) As String
        Select Case pstrOrderType
            Case General.ORDER_TYPE_LIMIT_VALUE
                Return General.ORDER_TYPE_LIMIT
            Case General.ORDER_TYPE_PF_CONV_VALUE
                Return General.ORDER_TYPE_PF_CONV
            Case General.ORDER_TYPE_PF_KILL_VALUE
                Return General.ORDER_TYPE_PF_KILL
            Case General.ORDER_TYPE_STOPLOSS_CON_VALUE
                Return General.ORDER_TYPE_STOPLOSS_CONV
            Case General.ORDER_TYPE_STOPLOSS_NONCONV_VALUE
                Return General.ORDER_TYPE_STOPLOSS_NONCONV
            Case Else
                Return pstrOrderType
        End Select
    End Function

    ''' <summary>
    ''' Returns the field names for GetValuesContract, index for index. Slots that no rule assigns
    ''' stay Nothing, while Add mode writes "" into the edit-only slots.
    ''' </summary>
    Public Function GetNamesContract() As String()
        ' The upper bound is NO_OF_PARAMETERS + 7, so the array holds NO_OF_PARAMETERS + 8
        ' entries. Fixed indices up to 38 are used, plus slot NO_OF_PARAMETERS.
        Dim strParameters(NO_OF_PARAMETERS + 7) As String
        strParameters(0) = Constants.OrderBean.f_Token
        strParameters(1) = Constants.OrderBean.f_NseToken
        strParameters(2) = Constants.OrderBean.f_Destination
        strParameters(3) = Constants.OrderBean.f_Market
        ' Slots are assigned out of numeric order. Only the index number ties a name to its value,
        ' not the order of the statements.
        strParameters(5) = Constants.OrderBean.f_Symbol
        strParameters(32) = Constants.OrderBean.f_Name
        strParameters(4) = Constants.OrderBean.f_InstrumentType
        strParameters(6) = Constants.OrderBean.f_ExpiryDate
        strParameters(7) = Constants.OrderBean.f_StrikePrice
        strParameters(8) = Constants.OrderBean.f_OptionType
        strParameters(9) = Constants.OrderBean.f_Volume
        strParameters(10) = Constants.OrderBean.f_Price
        strParameters(11) = Constants.OrderBean.f_TriggerPrice
        strParameters(13) = Constants.OrderBean.f_VolumeRemaining
        strParameters(14) = Constants.OrderBean.f_BuySellIndicator
        strParameters(17) = Constants.UserBean.f_BackOfficeId
        strParameters(33) = Constants.OrderBean.f_Reason
        strParameters(30) = Constants.OrderBean.f_DisclosedVolume

        ' NSE gets the good-till-date and IOC slots but no GTC slot 18. The other listed exchanges
        ' also get slot 18.
        If mintExchangeId = Constants.General.EX_NSE_VALUE Then
            strParameters(12) = Constants.OrderBean.f_GoodTillDate
            strParameters(19) = Constants.OrderConstants.PARAMORDERIOC
        ElseIf mintExchangeId = Constants.General.EX_NCDEX_VALUE Or mintExchangeId = Constants.General.EX_NMCE_VALUE Or mintExchangeId = Constants.General.EX_DGCX_VALUE Or mintExchangeId = Constants.General.EX_INDIAINX_VALUE Or _
       mintExchangeId = Constants.General.EX_BSE_VALUE Or mintExchangeId = Constants.General.EX_USE_VALUE Then
            strParameters(12) = Constants.OrderBean.f_GoodTillDate
            strParameters(18) = Constants.OrderConstants.PARAMORDERGTC
            strParameters(19) = Constants.OrderConstants.PARAMORDERIOC
        End If

        strParameters(20) = Constants.OrderBean.f_ProClientIndicator
        strParameters(21) = Constants.OrderBean.f_Settlor

        ' Slots 27 (Field1) and 28 (client type) are named for NMCE, BSE, USE, INDIAINX and DGCX.
        ' Only INDIAINX and DGCX also name the remarks slot 31.
        If mintExchangeId = Constants.General.EX_NMCE_VALUE Or mintExchangeId = Constants.General.EX_BSE_VALUE Or mintExchangeId = Constants.General.EX_USE_VALUE Then
            strParameters(28) = Constants.OrderBean.f_IntuitionalClient
            strParameters(27) = Constants.OrderBean.f_Field1
        ElseIf mintExchangeId = Constants.General.EX_INDIAINX_VALUE Or mintExchangeId = Constants.General.EX_DGCX_VALUE Then
            strParameters(28) = Constants.OrderBean.f_IntuitionalClient
            strParameters(27) = Constants.OrderBean.f_Field1
            strParameters(31) = Constants.OrderBean.f_Remarks
        End If

        ' The identifying fields of an existing order are named only when editing, and
        ' GetValuesContract fills the same slots only in Edit mode.
        If Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
            strParameters(22) = Constants.OrderBean.f_TransactionCode
            strParameters(23) = Constants.OrderBean.f_Id
            strParameters(24) = Constants.OrderBean.f_OrderNumber
            strParameters(26) = Constants.OrderBean.f_RowState
            strParameters(25) = Constants.OrderBean.f_Source
            strParameters(29) = Constants.OrderBean.f_Settlor
            strParameters(15) = Constants.UserBean.f_Id
            strParameters(16) = Constants.UserBean.f_LoginId
        Else
            strParameters(22) = ""
            strParameters(23) = ""
            ' The order-number name is kept in Add mode as well, because GetValuesContract may
            ' carry an order number on a new order.
            strParameters(24) = Constants.OrderBean.f_OrderNumber
            strParameters(26) = ""
            strParameters(25) = ""
            strParameters(29) = ""
            strParameters(15) = ""
            strParameters(16) = ""
        End If
        strParameters(NO_OF_PARAMETERS) = Constants.OrderBean.f_ApproverRemarks
        strParameters(36) = Constants.OrderBean.f_SolicitorPeriod
        ' Slot 38 is named only while the delivery checkbox is shown, which is the same condition
        ' under which GetValuesContract writes "Y" or "N" there.
        If chkDelivery.Visible Then
            strParameters(38) = Constants.OrderBean.f_Field3
        End If

        ' The series slot exists only for DGCX commodities, and GetValuesContract fills it with
        ' "*D".
        If mintExchangeId = Constants.General.EX_DGCX_VALUE AndAlso mintMarketId = Constants.General.MKT_COMMODITIES_VALUE Then
            strParameters(34) = Constants.OrderBean.f_Series
        End If
        Return strParameters

    End Function

    ''' <summary>
    ''' Fills the values that go with GetNamesContract. Later steps overwrite earlier ones, so the
    ''' order of the blocks decides slots 12, 17, 18 and 19.
    ''' </summary>
    Public Function GetValuesContract() As String()
        ' If an exception is raised, it is logged and raised again, so no partly filled array is
        ' returned.
        Dim parameterValues(NO_OF_PARAMETERS + 7) As String
        Try
            ' Slot 0 (named Token) gets the contract Id, and slot 1 (named NseToken) gets the
            ' contract Token.
            parameterValues(0) = CStr(mobjDerOrderInfo.ContractInfo.Id)
            parameterValues(1) = CStr(mobjDerOrderInfo.ContractInfo.Token)
            parameterValues(2) = CStr(mintExchangeId)
            parameterValues(3) = CStr(mintMarketId)
            ' For DGCX the symbol slot carries the contract token instead of the symbol text.
            If mintExchangeId = Constants.General.EX_DGCX_VALUE Then
                parameterValues(5) = CStr(mobjDerOrderInfo.ContractInfo.Token)
            Else
                parameterValues(5) = mobjDerOrderInfo.Symbol
            End If
            parameterValues(32) = mobjDerOrderInfo.Name
            parameterValues(4) = mobjDerOrderInfo.InstrumentName

            parameterValues(30) = mobjDerOrderInfo.DisclosedVolume
            If gblnLDBAll Or gblnLDBSelf Then
                If Not mobjDerOrderInfo.UsedForBulkOrders Then
                    parameterValues(6) = CStr(mobjDerOrderInfo.ContractInfo.ExpiryDate)
                Else
                    parameterValues(6) = CStr(mobjDerOrderInfo.ContractInfo.ExpiryDate)
                End If
                parameterValues(7) = CStr(mobjDerOrderInfo.ContractInfo.StrikePrice)
            Else
                If Not mobjDerOrderInfo.UsedForBulkOrders Then
                    parameterValues(6) = CStr(mobjDerOrderInfo.ContractInfo.ExpiryDate)
                Else
                    parameterValues(6) = CStr(mobjDerOrderInfo.ContractInfo.ExpiryDate)
                End If
                parameterValues(7) = CStr(mobjDerOrderInfo.ContractInfo.StrikePrice)
            End If

            parameterValues(8) = mobjDerOrderInfo.OptionType
            parameterValues(9) = mobjDerOrderInfo.Volume
            parameterValues(13) = mobjDerOrderInfo.VolumeRemaining
            parameterValues(10) = mobjDerOrderInfo.Price
            parameterValues(11) = mobjDerOrderInfo.TriggerPrice
            ' These raw validity values survive only for exchanges outside the list in the next
            ' block, because that block resets slots 12 and 18 for every exchange it lists.
            If mintExchangeId <> General.EX_NSE_VALUE Then
                parameterValues(12) = mobjDerOrderInfo.OrderRetentionStatus
                parameterValues(18) = mobjDerOrderInfo.GoodTillCancel
            End If
            ' The buy check ignores case, but the sell check needs an exact match. Any other
            ' indicator leaves slot 14 as Nothing.
            If mobjDerOrderInfo.BuySellIndicator.ToUpper = General.BUY.ToUpper Then
                parameterValues(14) = General.BUY_VALUE
            ElseIf mobjDerOrderInfo.BuySellIndicator = General.SELL Then
                parameterValues(14) = General.SELL_VALUE
            End If
            parameterValues(17) = mobjDerOrderInfo.BackOfficeId
            ' Turns the GoodTillCancel text into codes for slot 12 (good-till-date) and slot 18
            ' (GTC flag). Both start at "0", and each matching validity then overwrites them with
            ' fixed codes written as they are.
            If mintExchangeId = General.EX_NCDEX_VALUE OrElse _
                                mintExchangeId = Constants.General.EX_NMCE_VALUE Or mintExchangeId = Constants.General.EX_INDIAINX_VALUE Or _
                                  mintExchangeId = Constants.General.EX_DGCX_VALUE Or mintExchangeId = Constants.General.EX_BSE_VALUE Or mintExchangeId = Constants.General.EX_USE_VALUE Then
                parameterValues(12) = CStr(0)
                ' In the currency market, slot 18 keeps the GoodTillCancel text from above unless
                ' a later branch overwrites it. A blank validity there leaves slot 18 blank, not
                ' "0".
                If mintMarketId <> Constants.General.MKT_CURRENCY_VALUE Then
                    parameterValues(18) = CStr(0)
                End If
                ' A blank validity keeps the defaults just set.
                If mobjDerOrderInfo.GoodTillCancel.Trim = "" Then
                ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = General.GOOD_TILL_DAYS.ToUpper Then
                    parameterValues(12) = mobjDerOrderInfo.GoodTillDate.Trim
                    parameterValues(18) = CStr(0)
                ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = General.GOOD_TILL_DATE.ToUpper Then
                    parameterValues(12) = mobjDerOrderInfo.GoodTillDate.Trim
                    parameterValues(18) = CStr(0)
                ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = General.GOOD_TILL_CANCEL.ToUpper Then
                    ' GTC writes -1 as the date for these exchanges. NCDEX, the only other
                    ' exchange that reaches this branch, gets 0. Slot 18 becomes "1" in both
                    ' cases.
                    If mintExchangeId = Constants.General.EX_NMCE_VALUE Or mintExchangeId = Constants.General.EX_INDIAINX_VALUE Or _
                    mintExchangeId = Constants.General.EX_DGCX_VALUE Or mintExchangeId = Constants.General.EX_BSE_VALUE Or mintExchangeId = Constants.General.EX_USE_VALUE Then
                        parameterValues(12) = CStr(-1)
                        parameterValues(18) = "1"
                    Else
                        parameterValues(12) = CStr(0)
                        parameterValues(18) = "1"
                    End If
                ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = General.GOOD_FOR_A_DAY.ToUpper Then
                    ' DGCX writes the fixed code 2 for good-for-a-day. Other exchanges pass the
                    ' order's GoodTillDate text.
                    If mintExchangeId = Constants.General.EX_DGCX_VALUE Then
                        parameterValues(12) = CStr(2)
                    Else
                        parameterValues(12) = mobjDerOrderInfo.GoodTillDate.Trim
                    End If
                    parameterValues(18) = "0"
                ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = General.EOSESS.ToUpper Then
                    parameterValues(12) = "1"
                    parameterValues(18) = "0"
                ElseIf mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = General.CANCEL_ON_LOGOUT.ToUpper Then
                    parameterValues(12) = "-9"
                    parameterValues(18) = "0"
                End If
            End If
            ' The IOC flag defaults to 0 and becomes 1 when the validity text equals the IOC
            ' parameter name. The two exchange checks below can then override it.
            parameterValues(19) = CStr(0)
            If mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = Constants.OrderConstants.PARAMORDERIOC Then
                parameterValues(19) = CStr(1)
            End If
            ' For DGCX the flag is reversed: an IOC validity gives 0 and any other validity gives
            ' 1. This check compares the Exchange text, not mintExchangeId.
            If mobjDerOrderInfo.Exchange = General.EX_DGCX Then
                If mobjDerOrderInfo.GoodTillCancel.Trim.ToUpper = Constants.OrderConstants.PARAMORDERIOC Then
                    parameterValues(19) = CStr(0)
                Else
                    parameterValues(19) = CStr(1)
                End If
            End If
            ' For BSE outside the currency market, the ImmediateOrCancel boolean decides the flag,
            ' whatever the validity text says.
            If mobjDerOrderInfo.Exchange = General.EX_BSE AndAlso mobjDerOrderInfo.Market <> General.MKT_CURRENCY Then
                If mobjDerOrderInfo.ImmediateOrCancel Then
                    parameterValues(19) = CStr(1)
                Else
                    parameterValues(19) = CStr(0)
                End If
            End If
            ' This runs after slot 17 was set. A pro order therefore replaces the back-office id
            ' with "BROKER" and uses "PRO" as the client type.
            If (mobjDerOrderInfo.ProClientIndicator = True) Then
                parameterValues(20) = "2"
                parameterValues(17) = "BROKER"
                parameterValues(28) = "PRO"
            Else
                parameterValues(20) = "1"
                parameterValues(28) = mobjDerOrderInfo.ClientType
            End If
            ' The raw order-type code goes into Field1. For INDIAINX and DGCX, the participant
            ' code also fills the settlor slot 21, which is otherwise left unset.
            If mintExchangeId = Constants.General.EX_NMCE_VALUE Or mintExchangeId = Constants.General.EX_BSE_VALUE Or mintExchangeId = Constants.General.EX_USE_VALUE Then
                parameterValues(27) = mobjDerOrderInfo.OrderType
            ElseIf mintExchangeId = Constants.General.EX_INDIAINX_VALUE Or mintExchangeId = Constants.General.EX_DGCX_VALUE Then
                parameterValues(27) = mobjDerOrderInfo.OrderType
                parameterValues(31) = mobjDerOrderInfo.UserRemarks
                parameterValues(21) = mobjDerOrderInfo.ParticipantCode
            End If
            If chkDelivery.Visible Then
                If chkDelivery.Checked Then
                    parameterValues(38) = "Y"
                Else
                    parameterValues(38) = "N"
                End If
            End If
            'must be done depend upon mode
            If Mode = OrderEntry.BuySellCashControl.MODES.Edit Then
                ' When editing, the reason slot is sent empty, and the stored identifiers of the
                ' order fill the edit-only slots named by GetNamesContract.
                parameterValues(33) = ""
                parameterValues(22) = mobjDerOrderInfo.TransactionCode
                parameterValues(23) = mobjDerOrderInfo.OrderId
                parameterValues(24) = mobjDerOrderInfo.OrderNumber
                parameterValues(25) = mobjDerOrderInfo.Source
                parameterValues(26) = mobjDerOrderInfo.RowState
                parameterValues(29) = mobjDerOrderInfo.Settlor
                parameterValues(15) = mobjDerOrderInfo.UserId
                parameterValues(16) = mobjDerOrderInfo.LoginId
            Else
                ' A new order carries the user remarks with "^" appended as its reason. For
                ' example, "hedge" becomes "hedge^", and a blank remark becomes "^".
                parameterValues(33) = mobjDerOrderInfo.UserRemarks & "^"
                parameterValues(22) = ""
                parameterValues(23) = ""
                ' A null or empty order number is sent as "", so slot 24 is never Nothing in Add
                ' mode.
                If mobjDerOrderInfo.OrderNumber <> "" AndAlso Not String.IsNullOrEmpty(mobjDerOrderInfo.OrderNumber) Then
                    parameterValues(24) = mobjDerOrderInfo.OrderNumber
                Else
                    parameterValues(24) = ""
                End If
                parameterValues(25) = ""
                parameterValues(26) = ""
                parameterValues(29) = ""
                parameterValues(15) = ""
                parameterValues(16) = ""
            End If
            ' The Excel flag fills the slot that GetNamesContract names as approver remarks.
            parameterValues(NO_OF_PARAMETERS) = mobjDerOrderInfo.ExcelFlag
            If mintExchangeId = General.EX_BSE_VALUE AndAlso _
                (mintMarketId = General.MKT_DERIVATIVE_VALUE OrElse mintMarketId = General.MKT_CURRENCY_VALUE) AndAlso _
                mobjDerOrderInfo.OrderType = General.ORDER_TYPE_PF_CONV_VALUE Then

                ' For BSE derivative or currency PF_CONV orders, the protection percentage comes
                ' from the contract when its default settings apply and the value is numeric and
                ' positive. Otherwise it comes from the global default, and if neither applies the
                ' slot is blank.
                If mobjDerOrderInfo.ContractInfo.IsDefaultOrdSettings AndAlso IsNumeric(mobjDerOrderInfo.ContractInfo.defaultProtPer) _
                    AndAlso CDbl(mobjDerOrderInfo.ContractInfo.defaultProtPer) > 0 Then
                    ' The percentage is scaled by 10^8. For example, "2.5" gives 250000000.
                    ' IsNumeric keeps CDbl from failing on non-numeric text.
                    parameterValues(36) = CStr(CDbl(mobjDerOrderInfo.ContractInfo.defaultProtPer) * (10 ^ 8))
                ElseIf glngDefaultProtectionPercentage > 0 Then
                    ' The global fallback is scaled the same way. For example, 3 gives 300000000.
                    parameterValues(36) = CStr(glngDefaultProtectionPercentage * (10 ^ 8))
                Else
                    parameterValues(36) = ""
                End If
            Else
                parameterValues(36) = ""
            End If

            If mintExchangeId = General.EX_DGCX_VALUE AndAlso mintMarketId = General.MKT_COMMODITIES_VALUE Then
                parameterValues(34) = "*D"
            End If

            ' This is called only after every slot is filled. Any exception it raises is also
            ' logged and rethrown by the handler below.
            SetRetainClient()
        Catch ex As Exception
            ' The message is appended directly to the prefix text. Throw then rethrows the same
            ' exception with its original stack trace.
            Infrastructure.Logger.WriteLog("Fast OrderEntry GetValuesDerivative" & ex.Message)
            Throw
        End Try
        Return parameterValues
    End Function

#End Region
End Class
