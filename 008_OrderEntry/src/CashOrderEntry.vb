' Builds, validates and sends a single cash-market order, extending CashOrderInfo with an entry
' workflow. SaveOrder drives it: it resolves the security through SetScriptInfoDetails, checks the
' fields with ValidateOrder, and then sends the order either as a delimited string over the
' interactive socket (sendOrderOverTCP) or as parallel name and value arrays over HTTP (GetNames
' and GetValues). The instance keeps its progress in mintOrderEntryState, so a first SaveOrder
' call can stop after validation and a second call sends. Results reach the caller through the
' OrderSent event, raised locally after a send and again from OrderResponseArrived when the HTTP
' reply is not a success.
Imports RecordSplitter
Imports Utilities
Imports System.Text
Imports Infrastructure
Imports System.Reflection
Imports CommonBack
Imports MultilegMW.BindingFiles
Imports KeyMaps
Imports NestedOrder
Imports Constants

Public Class CashOrderEntry : Inherits CashOrderInfo

#Region " Enum "

    ''' <summary>
    ''' Steps of SaveOrder: a new instance starts at ValidationRequired, moves to
    ''' SendForConfirmation once ValidateOrder passes, and reaches OrderEntered once the order is
    ''' handed to the socket or HTTP. A later non-auto-quote SaveOrder call on an instance in
    ''' OrderEntered sends nothing and returns False.
    ''' </summary>
    Public Enum ORDER_ENTRY_STATE
        ValidationRequired = 1
        SendForConfirmation = 2
        OrderEntered = 3
    End Enum

    ''' <summary>
    ''' Selects how the order is handled. Add looks the security up by symbol and series and sends a
    ''' new order. Edit looks it up by token and sends the amendment fields. Arbitrage is validated
    ''' like Add, but SaveOrder returns True without sending it. None passes through SaveOrder
    ''' without a send.
    ''' </summary>
    Public Enum MODES
        None = 0
        Add = 1
        Edit = 2
        Arbitrage = 3
    End Enum

    ''' <summary>
    ''' Positions in the arrays built by GetNames and GetValues, so the name and value at the same
    ''' index belong together. ValidateOrder also returns these members as the property id of the
    ''' failing field. Reordering members changes the index of every later field in both arrays.
    ''' </summary>
    Enum CMBuySellParameters
        Token
        NseToken
        BseToken
        Destination
        Market
        Symbol
        Series
        Volume
        Price
        TriggerPrice
        DisclosedVolume
        BackOfficeId
        Delivery
        BuySellIndicator
        AlphaChar
        ActualApproverId
        VolumeRemaining
        DisclosedVolumeRemaining
        AdminUsId
        UserId
        LoginId
        BatchOrder
        ProClientIndicator
        ParticipantCode
        IntuitionalClient
        GoodTillDate
        IOC
        TransactionCode
        OrderId
        OrderNumber
        Source
        BookType

        RowState
        Segment
        Group
        BlockDeal
        Reason
        ExcelFlag
        SolicitorPeriod

        ''' <summary>
        ''' Counts the members above it (39), because enum members are numbered from zero.
        ''' </summary>
        NO_OF_PARAMETERS
    End Enum
#End Region

#Region ""

    ''' <summary>
    ''' Equals CMBuySellParameters.NO_OF_PARAMETERS, the number of parameter slots.
    ''' </summary>
    Public Const NO_OF_PARAMETERS As Int32 = 39


#End Region


    ''' <summary>
    ''' Supplies exchange and market ids (EMS) and security lookups (ScriptDetails). ValidateOrder,
    ''' GetValues and sendOrderOverTCP dereference it without a check, so BusinessLogic must be set
    ''' before SaveOrder. Only SetScriptInfoDetails tolerates Nothing.
    ''' </summary>
    Private mobjBusinessLogic As Utilities.BusinessLogic
    ''' <summary>
    ''' Starts at ValidationRequired and is changed only inside SaveOrder, which never sets it back
    ''' to ValidationRequired.
    ''' </summary>
    Private mintOrderEntryState As Int32 = ORDER_ENTRY_STATE.ValidationRequired
    Public Property BusinessLogic() As Utilities.BusinessLogic
        Get
            Return mobjBusinessLogic
        End Get
        Set(ByVal value As Utilities.BusinessLogic)
            ' Assigning Nothing falls back to the shared gobjBusinessLogic, so after any
            ' assignment the field is non-Nothing as long as that global is set.
            If value Is Nothing Then
                mobjBusinessLogic = gobjBusinessLogic
            Else
                mobjBusinessLogic = value
            End If
        End Set
    End Property

    Public ReadOnly Property OrderEntryState() As Int32
        Get
            Return mintOrderEntryState
        End Get
    End Property

    ''' <summary>
    ''' Shared by every instance. When True, SaveOrder returns True right after a successful
    ''' validation, and the order is sent only by a second SaveOrder call.
    ''' </summary>
    Public Shared CONTROL_ON_ORDER_ENTRY As Boolean
    ''' <summary>
    ''' The second argument is "1" for a buy and "2" otherwise, both for the notice raised locally
    ''' in SaveOrder and for a failed HTTP reply in OrderResponseArrived.
    ''' </summary>
    Public Event OrderSent(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Makes an order-entry copy of existing order data. For each public property of the source
    ''' object it looks up a property of the same name on this type and, if that property is
    ''' writable, copies the value across by reflection. Property names must therefore match between
    ''' the two types.
    ''' </summary>
    Public Sub New(ByVal pobjCashOrderInfo As CashOrderInfo)
        Try
            If Not pobjCashOrderInfo Is Nothing Then
                Dim lstrProperties() As PropertyInfo = pobjCashOrderInfo.GetType.GetProperties()
                For Each lstrProperty As PropertyInfo In lstrProperties
                    Dim lpropertyproperty As PropertyInfo = Me.GetType().GetProperty(lstrProperty.Name)
                    'invoke this method only if the property is allowed to be written.
                    If lpropertyproperty.CanWrite = True AndAlso _
                       (lpropertyproperty.MemberType = MemberTypes.Field OrElse lpropertyproperty.MemberType = MemberTypes.Property) Then
                        If Not lpropertyproperty Is Nothing Then
                            lpropertyproperty.SetValue(Me, lstrProperty.GetValue(pobjCashOrderInfo, Nothing), Nothing)
                        End If
                    End If
                Next
            End If
            ' Wires the HTTP reply handler used by SaveOrder's GetDataFromServer calls. It sits
            ' inside the same Try as the copy loop, so an exception while copying any property is
            ' logged and leaves the delegate unset.
            mobjMessageArrivedDelegate = Nothing
            mobjMessageArrivedDelegate = AddressOf OrderResponseArrived
        Catch ex As Exception
            Logger.WriteLog(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves SecurityInfo for equity orders and copies the security's canonical symbol, series
    ''' and id, plus the first two characters of its token, back onto the order. Lookups go to
    ''' gobjUtilitySQLScript when either local-database flag is set and to ScriptDetails otherwise.
    ''' It does nothing for other markets or when BusinessLogic or its ScriptDetails is Nothing, and
    ''' it logs rather than throws on any error.
    ''' </summary>
    Public Sub SetScriptInfoDetails()
        Try
            If Not mobjBusinessLogic Is Nothing AndAlso Not mobjBusinessLogic.ScriptDetails Is Nothing _
                AndAlso Me.Market.ToUpper = Constants.General.MKT_EQUITY.ToUpper Then
                ' Cleared first so that a failed lookup leaves SecurityInfo as Nothing instead of
                ' keeping a security from an earlier call.
                Me.SecurityInfo = Nothing
                If Me.Symbol.Trim.Length > 0 Then
                    If gblnLDBAll OrElse gblnLDBSelf Then
                        Me.SecurityInfo = gobjUtilitySQLScript.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")), Me.Symbol, Me.Series)
                    Else
                        Me.SecurityInfo = mobjBusinessLogic.ScriptDetails.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")), Me.Symbol, Me.Series)
                    End If
                    ' A symbol that does not match falls back to a lookup by token, as long as a
                    ' positive token is present.
                    If SecurityInfo Is Nothing AndAlso Me.Token > 0 Then
                        If gblnLDBAll OrElse gblnLDBSelf Then
                            Me.SecurityInfo = gobjUtilitySQLScript.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Me.Token, Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")))
                        Else
                            Me.SecurityInfo = mobjBusinessLogic.ScriptDetails.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Me.Token, Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")))
                        End If
                    End If
                Else
                    ' With no symbol, the order is found by token alone, and only when the token
                    ' is positive. Otherwise SecurityInfo stays Nothing.
                    If Me.Token > 0 Then
                        If gblnLDBAll OrElse gblnLDBSelf Then
                            Me.SecurityInfo = gobjUtilitySQLScript.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Me.Token, Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")))
                        Else
                            Me.SecurityInfo = mobjBusinessLogic.ScriptDetails.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Me.Token, Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")))
                        End If
                        If SecurityInfo Is Nothing AndAlso Me.Symbol.Trim.Length > 0 Then
                            If gblnLDBAll OrElse gblnLDBSelf Then
                                Me.SecurityInfo = gobjUtilitySQLScript.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), CInt(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")), Me.Symbol, Me.Series)
                            Else
                                Me.SecurityInfo = mobjBusinessLogic.ScriptDetails.GetScript(CInt(mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), CInt(mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")), Me.Symbol, Me.Series)
                            End If
                        End If
                    End If
                End If
                ' On success the order takes the security's own symbol, series and id, so later
                ' validation and sending use the looked-up values rather than what was typed.
                If Not Me.SecurityInfo Is Nothing Then
                    Me.Symbol = Me.SecurityInfo.Symbol
                    Me.Series = Me.SecurityInfo.Series
                    Me.Token = Me.SecurityInfo.Id
                    ' Substring(0, 2) throws if the token's text is shorter than two characters.
                    ' The Catch below then logs the error, and Symbol, Series and Token keep the
                    ' values already set.
                    Me.AlphaChar = Me.SecurityInfo.Token.ToString.Substring(0, 2)
                    ' sendOrderOverTCP calls SecurityInfo.Name.Trim, so a missing name is replaced
                    ' with an empty string here.
                    If Me.SecurityInfo.Name Is Nothing Then
                        Me.SecurityInfo.Name = ""
                    End If

                End If
            End If
        Catch ex As Exception
            Logger.WriteLog("Error in SetScriptInfoDetails" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the order field by field and stops at the first failure. It puts the message in
    ''' pstrError and the CMBuySellParameters member of the offending field in pintPropertyId, so
    ''' the caller can focus that field. It returns True only if every check passes. Any exception
    ''' is logged and yields False, with pstrError and pintPropertyId left as they were.
    ''' </summary>
    Public Function ValidateOrder(ByRef pstrError As String, Optional ByRef pintPropertyId As Int32 = 0, Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False) As Boolean
        Try
            Dim lstrError As String
            Dim lobjSecurityInfo As Utilities.SecurityBase
            Dim lstrSymbol As String
            Dim lstrSeries As String
            Dim llngBoardLotQuantity As Long
            Dim llngQuantity As Long
            If Me.Exchange Is Nothing OrElse Me.Exchange.Length = 0 Then
                lstrError = "Please select a valid exchanage"
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.Destination
                Return False
            End If
            lstrSymbol = Me.Symbol
            lstrSeries = Me.Series
            ' Add and Arbitrage must resolve by symbol and series, or the order is rejected. Edit
            ' resolves by token and, when the security is found, refreshes Symbol and Series. A
            ' missing security is not an error for Edit, but the security-based checks further
            ' down are then skipped.
            If Not Me.Mode = MODES.Edit Then
                'it will come here for Add and Arbitrage mode.
                If gblnLDBSelf OrElse gblnLDBAll Then
                    lobjSecurityInfo = gobjUtilitySQLScript.GetScript(CInt(Me.mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), CInt(Me.mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")), lstrSymbol, lstrSeries)
                Else
                    lobjSecurityInfo = Me.mobjBusinessLogic.ScriptDetails.GetScript(CInt(Me.mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), CInt(Me.mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")), lstrSymbol, lstrSeries)
                End If
                If lobjSecurityInfo Is Nothing Then
                    lstrError = "Symbol not found"
                    pstrError = lstrError
                    pintPropertyId = CMBuySellParameters.Symbol
                    Return False
                End If
            Else
                If gblnLDBSelf OrElse gblnLDBAll Then
                    lobjSecurityInfo = gobjUtilitySQLScript.GetScript(CInt(Me.mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Me.Token, CInt(Me.mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")))
                Else
                    lobjSecurityInfo = Me.mobjBusinessLogic.ScriptDetails.GetScript(CInt(Me.mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)), Me.Token, CInt(Me.mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")))
                End If
                If Not lobjSecurityInfo Is Nothing Then
                    lstrSymbol = lobjSecurityInfo.Symbol
                    lstrSeries = lobjSecurityInfo.Series
                    Me.Symbol = lobjSecurityInfo.Symbol
                    Me.Series = lobjSecurityInfo.Series
                End If
            End If


            ' Volume must pass UtilityValidateChar.ValidateVolume. Its reply counts as a pass only
            ' when it reads "Success" after trimming, in any letter case; any other reply becomes
            ' the error text.
            lstrError = UtilityValidateChar.ValidateVolume(Me.Volume, 9999999999, 1, 0, False)
            If Not lstrError.Trim.ToUpper = "Success".ToUpper Then
                lstrError = "Volume : " & lstrError
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.Volume
                Return False
            End If
            ' The global maximum and minimum quantities apply only when they hold numeric text.
            ' pblnAllowQtyAboveMaxQty skips both limits, not just the maximum.
            If (IsNumeric(gstrMaxOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty) Then
                If CLng(gstrMaxOrderQuantity) < Long.Parse(Me.Volume) Then
                    lstrError = "The quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                    pstrError = lstrError
                    pintPropertyId = CMBuySellParameters.Volume
                    Return False
                End If
            End If
            If (IsNumeric(gstrMinOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty) Then
                If CLng(gstrMinOrderQuantity) > Long.Parse(Me.Volume) Then
                    lstrError = "The quantity entered is less than the Minimum Quantity " & gstrMinOrderQuantity & " set."
                    pstrError = lstrError
                    pintPropertyId = CMBuySellParameters.Volume
                    Return False
                End If
            End If

            ' Example: Volume "100" with DisclosedVolume "150" is rejected here, before the
            ' board-lot and 10% rules run.
            If Me.DisclosedVolume.Trim.Length > 0 AndAlso Me.Volume.Trim.Length > 0 Then
                If Long.Parse(Me.DisclosedVolume) > Long.Parse(Me.Volume) Then
                    pstrError = "The Disclosed quantity cannot be greater than the actual quantity."
                    pintPropertyId = CMBuySellParameters.DisclosedVolume
                    Return False
                End If
            End If

            ' Board-lot rule, checked only when a security was found and its lot is non-zero.
            ' Example: lot 50 and Volume 120 give 120 Mod 50 = 20, so the order is rejected, while
            ' 150 passes. An empty Volume leaves the quantity at 0, which passes.
            If Not lobjSecurityInfo Is Nothing Then
                llngBoardLotQuantity = lobjSecurityInfo.BoardLotQuantity
                If Me.Volume IsNot Nothing AndAlso Me.Volume.Trim.Length > 0 Then
                    llngQuantity = Me.Volume
                End If
                If (llngBoardLotQuantity <> 0 AndAlso llngQuantity Mod llngBoardLotQuantity <> 0) Then
                    lstrError = "Please enter a valid Qty which is multiple of " & llngBoardLotQuantity
                    pstrError = lstrError
                    pintPropertyId = CMBuySellParameters.Volume
                    Return False
                End If
                ' The disclosed quantity gets the same lot check. A DisclosedVolume of "-1" leaves
                ' the quantity at the already checked Volume, so that value passes here.
                If Me.DisclosedVolume.Length > 0 Then
                    If CLng(Me.DisclosedVolume) <> -1 AndAlso Me.DisclosedVolume.Trim.Length > 0 Then
                        llngQuantity = Me.DisclosedVolume
                    End If

                    If (llngBoardLotQuantity <> 0 AndAlso llngQuantity Mod llngBoardLotQuantity <> 0) Then
                        lstrError = "Please enter a valid Qty which is multiple of " & llngBoardLotQuantity
                        pstrError = lstrError
                        pintPropertyId = CMBuySellParameters.DisclosedVolume
                        Return False
                    End If
                End If
            End If
            ' Outside BSE, a non-empty, non-zero disclosed quantity must lie between 10% of Volume
            ' and Volume itself, as computed by ValidateDQ.
            If Not Me.mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange) = Constants.General.EX_BSE_VALUE Then
                If (Me.DisclosedVolume.Trim = "" OrElse Me.DisclosedVolume.Trim = "0") = False Then
                    lstrError = CashOrderEntry.ValidateDQ(Me.Volume, Me.DisclosedVolume)
                    If Not lstrError = "" Then
                        pstrError = lstrError
                        pintPropertyId = CMBuySellParameters.DisclosedVolume
                        Return False
                    End If
                End If
            End If
            ' Bulk orders call ValidatePrice without the trailing True argument that normal entry
            ' passes. The trigger price check below always passes that argument.
            If Me.UsedForBulkOrders Then
                lstrError = UtilityValidateChar.ValidatePrice(Me.Price, 9999999999, 0.0, 4)
            Else
                lstrError = UtilityValidateChar.ValidatePrice(Me.Price, 9999999999, 0.0, 4, True)
            End If
            If Not lstrError.Trim.ToUpper = "Success".ToUpper Then
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.Price
                Return False
            End If

            ' The order value is the price shifted two decimal places, multiplied by Volume, and
            ' compared with the global maximum in the same units. The message divides the limit by
            ' 100 for display; for example, a limit of 1000000 is shown as 10000.00.
            If IsNumeric(gstrMaxOrderValue) Then
                If CLng(gstrMaxOrderValue) < Long.Parse(UtilityValidateChar.ShiftDecimalInText(Me.Price, 2)) * Long.Parse(Me.Volume) Then
                    lstrError = "The Order value entered is more than the Maximum Order Value " & Format(CDbl(gstrMaxOrderValue) / 100, "###0.00") & " set."
                    pstrError = lstrError
                    pintPropertyId = CMBuySellParameters.Price
                    Return False
                End If
            End If
            lstrError = UtilityValidateChar.ValidatePrice(Me.TriggerPrice, 9999999999, 0.0, 4, True)
            If Not lstrError.Trim.ToUpper = "Success".ToUpper Then
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.TriggerPrice
                Return False
            End If
            lstrError = UtilityValidateChar.ValidateVolume(Me.DisclosedVolume, 9999999999, 0, 0, True)
            If Not lstrError.Trim.ToUpper = "Success".ToUpper Then
                lstrError = "Disclosed Volume : " & lstrError
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.DisclosedVolume
                Return False
            End If
            ' A stop-loss book type needs a non-zero trigger price, so "0" or an empty value is
            ' rejected.
            If Me.BookType = Constants.General.ORDER_TYPE_SL Then
                If Me.TriggerPrice.Length = 0 OrElse CDbl(Me.TriggerPrice.Trim) = 0 Then
                    lstrError = "Please enter TriggerPrice for StopLoss order."
                    pstrError = lstrError
                    pintPropertyId = CMBuySellParameters.TriggerPrice
                    Return False
                End If
            End If
            Dim llngTriggerPrice As Long
            Dim llngPrice As Long

            ' For non-BSE orders with both prices positive, a buy needs the trigger at or below
            ' the price, and a sell needs it at or above. Example: a buy at 100.00 with trigger
            ' 101.00 gives 10100 > 10000 and is rejected. A zero price skips the comparison.
            If Not gobjUtilityEMS.GetExchangeId(Me.Exchange) = Constants.General.EX_BSE_VALUE Then 'Condition is included to enable CO/OCO BookType for BSE.
                If Me.TriggerPrice.Length > 0 Then
                    llngTriggerPrice = CLng(CDbl(Me.TriggerPrice) * 100) ' multiplying by 100 to get values in Paise
                    If llngTriggerPrice > 0 Then
                        If Me.Price.Length > 0 Then
                            llngPrice = CLng(CDbl(Me.Price) * 100) ' multiplying by 100 to get values in Paise
                            If llngPrice <> 0 Then
                                If BuySellIndicator.ToUpper = Constants.General.BUY.ToUpper Then
                                    ' Trigger price should be less than Price for Buy trades
                                    If llngTriggerPrice > llngPrice Then
                                        lstrError = "The Trigger Price should be less than the Price."
                                        pstrError = lstrError
                                        pintPropertyId = CMBuySellParameters.TriggerPrice
                                        Return False
                                    End If
                                Else
                                    ' Trigger price should be greater than Price for Sell trades
                                    If llngTriggerPrice < llngPrice Then
                                        lstrError = "The Trigger Price should be greater than the Price."
                                        pstrError = lstrError
                                        pintPropertyId = CMBuySellParameters.TriggerPrice
                                        Return False
                                    End If
                                End If
                            End If
                        Else
                            ' Reached when a positive trigger is given with an empty price.
                            ' pintPropertyId is not set on this path.
                            lstrError = "Please enter a valid Price and Trigger Price"
                            pstrError = lstrError
                            Return False
                        End If
                    End If
                End If
            End If
            ' NSE only: the price and trigger, each shifted two decimal places, must be whole
            ' multiples of the security's tick size. Example: with tick size 5, a shifted price of
            ' 10005 passes and 10003 fails. A tick size of 0 makes Mod throw, and the Catch turns
            ' that into False.
            If Not lobjSecurityInfo Is Nothing Then
                If Me.mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange) = Constants.General.EX_NSE_VALUE Then
                    If Not Me.Price.Length <= 0 Then
                        If CLng(UtilityValidateChar.ShiftDecimalInText(Me.Price, 2)) Mod lobjSecurityInfo.TickSize <> 0 Then
                            lstrError = "Please enter Price in multiples of " & lobjSecurityInfo.TickSize & " paise"
                            pstrError = "Please enter Price in multiples of " + CStr(lobjSecurityInfo.TickSize) + " paise"
                            pintPropertyId = CMBuySellParameters.Price
                            Return False
                        End If
                    End If
                    If Not Me.TriggerPrice.Length <= 0 Then
                        If CLng(UtilityValidateChar.ShiftDecimalInText(Me.TriggerPrice, 2)) Mod lobjSecurityInfo.TickSize <> 0 Then
                            lstrError = "Please enter Price in multiples of " & lobjSecurityInfo.TickSize & " paise"
                            pstrError = lstrError
                            pintPropertyId = CMBuySellParameters.TriggerPrice
                            Return False
                        End If
                    End If
                End If
            End If
            ' A blank BackOfficeId fails even for pro orders, whose id is replaced with BROKER
            ' only when the order is sent.
            If Me.BackOfficeId.Trim.Length = 0 Then
                lstrError = "Please enter a BackOfficeId"
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.BackOfficeId
                Return False
            End If

            ' When gblnDisallowOrderEntryForSelfFOR_C_OR_T is set, a non-pro order whose
            ' BackOfficeId equals the logged-in login id is rejected. The comparison ignores case
            ' and surrounding spaces.
            If gblnDisallowOrderEntryForSelfFOR_C_OR_T AndAlso gobjUtilityLoginDetails.UserLoginId.Trim.ToUpper = Me.BackOfficeId.Trim.ToUpper AndAlso Me.ProClientIndicator = False Then
                lstrError = "Order entry for self not allowed."
                pstrError = lstrError
                pintPropertyId = CMBuySellParameters.BackOfficeId
                Return False
            End If
        Catch ex As Exception
            Logger.WriteLog("Error in CashOrderEntry ValidateOrder. " + ex.Message.ToString)
            Logger.WriteLog("Error in CashOrderEntry ValidateOrder. " + ex.StackTrace.ToString)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Runs the entry workflow for this instance and returns True when it validated or sent the
    ''' order. In ValidationRequired it resolves the security for Add, validates, and moves to
    ''' SendForConfirmation; it then either returns so the caller can confirm, or falls straight
    ''' through to sending. In SendForConfirmation it sends Add or Edit orders over the socket when
    ''' possible and over HTTP otherwise, raises OrderSent when gblnShowOrderSent is set, and
    ''' usually marks the state OrderEntered. Validation messages come back in pstrReturnMessage and
    ''' pintPropertyId.
    ''' </summary>
    Public Function SaveOrder(Optional ByRef pstrReturnMessage As String = "", Optional ByRef pintPropertyId As Int32 = 0, Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False, Optional ByVal pblnAutoQuoteOrder As Boolean = False, Optional ByVal pblnIsSOROrder As Boolean = False) As Boolean
        ' ValidateTransactionPwd is checked first on every call, including the confirming second
        ' call. A failure returns False without touching the state.
        If Me.ValidateTransactionPwd() = False Then
            Return False
        End If
        Dim lstrError As String = String.Empty
        Dim lblnValidateOrder As Boolean
        Dim lblnOrderSentOverTCP As Boolean = False
        ' Auto-quote orders skip validation and go straight to sending. For Add they stay in
        ' SendForConfirmation afterwards, so the same instance can send again.
        If pblnAutoQuoteOrder Then
            mintOrderEntryState = ORDER_ENTRY_STATE.SendForConfirmation
        Else
            If mintOrderEntryState = ORDER_ENTRY_STATE.ValidationRequired Then
                If Me.Mode = MODES.Add Then
                    SetScriptInfoDetails()
                End If
                lblnValidateOrder = ValidateOrder(lstrError, pintPropertyId, pblnAllowQtyAboveMaxQty)
                If Not lblnValidateOrder Then
                    pstrReturnMessage = lstrError
                    Return False
                End If
                mintOrderEntryState = ORDER_ENTRY_STATE.SendForConfirmation
                ' Stops after validation when a second order key is configured,
                ' CONTROL_ON_ORDER_ENTRY is set, or the order is part of a bulk entry. The state
                ' is already SendForConfirmation, so the caller's next SaveOrder call sends
                ' without validating again.
                If Not String.IsNullOrWhiteSpace(gstrOrderKey2) OrElse CONTROL_ON_ORDER_ENTRY OrElse Me.UsedForBulkOrders Then
                    Return True
                End If
            End If
        End If

        'after confirmation the order is being sent to the backend and the validation is ignored.
        If mintOrderEntryState = ORDER_ENTRY_STATE.SendForConfirmation Then
            If (Me.Mode = MODES.Add OrElse Me.Mode = MODES.Edit OrElse Me.Mode = MODES.Arbitrage) Then
                If Me.Mode = MODES.Add Then
                    ' The socket path needs a BSE equity order, gblnOrdOverTCP and a connected
                    ' socket. The state is set to OrderEntered before sendOrderOverTCP runs, so a
                    ' socket failure that falls back to HTTP still leaves the order entered.
                    If Me.Exchange = CStr(Constants.General.EX_BSE) AndAlso
                    Me.Market = CStr(Constants.General.MKT_EQUITY) AndAlso
                    Not modMDI.gobjInteractiveSocket Is Nothing AndAlso
                    gblnOrdOverTCP AndAlso modMDI.gobjInteractiveSocket.ConnectedToServer Then
                        If Not pblnAutoQuoteOrder Then
                            mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                        End If
                        lblnOrderSentOverTCP = Me.sendOrderOverTCP()
                    Else
                        If Not pblnAutoQuoteOrder Then
                            mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                        End If
                    End If
                    ' Everything the socket did not take goes over HTTP. The SOR address is used
                    ' only for new orders over HTTP; a SOR order routed over the socket uses the
                    ' normal TCP message.
                    If Not lblnOrderSentOverTCP Then
                        If pblnIsSOROrder Then
                            GetDataFromServer(Constants.OrderConstants.URL_ADD_SOR_ORDER, GetNames(), GetValues(), False, mobjMessageArrivedDelegate, False, "")
                        Else
                            GetDataFromServer(Constants.OrderConstants.URL_ADD_ORDER, GetNames(), GetValues(), False, mobjMessageArrivedDelegate, False, "")
                        End If
                    End If
                ElseIf Me.Mode = MODES.Edit Then
                    If Me.Exchange = CStr(Constants.General.EX_BSE) AndAlso
                    Me.Market = CStr(Constants.General.MKT_EQUITY) AndAlso
                    Not modMDI.gobjInteractiveSocket Is Nothing AndAlso
                    gblnOrdOverTCP AndAlso modMDI.gobjInteractiveSocket.ConnectedToServer Then
                        mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                        lblnOrderSentOverTCP = Me.sendOrderOverTCP()
                    Else
                        If Not pblnAutoQuoteOrder Then
                            mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                        End If
                    End If
                    ' Everything the socket did not take goes over HTTP.
                    If Not lblnOrderSentOverTCP Then
                        GetDataFromServer(Constants.OrderConstants.URL_EDIT_ORDER, GetNames(), GetValues(), False, mobjMessageArrivedDelegate, False, "")
                    End If
                Else
                    ' Arbitrage mode ends here with True. The order was validated, but no request
                    ' is made and OrderSent is not raised.
                    Return True
                End If
                'If Not TCP based order then do this
                If lblnOrderSentOverTCP = False AndAlso (Me.Mode = MODES.Add OrElse _
                        Me.Mode = MODES.Edit) Then
                    ' Reached for every HTTP send, including the one after a failed socket send.
                    ' OrderSent is raised at once with a locally built message, before any reply
                    ' from the server.
                    If gblnShowOrderSent Then
                        If Me.BuySellIndicator.Trim.ToUpper = "BUY" Then
                            RaiseEvent OrderSent(GetFakeMessage(), CStr(1))
                        Else
                            RaiseEvent OrderSent(GetFakeMessage(), CStr(2))
                        End If
                    End If
                    Return True
                ElseIf lblnOrderSentOverTCP AndAlso lblnOrderSentOverTCP Then
                    ' TCP Order Sent 
                    If gblnShowOrderSent Then
                        If Me.BuySellIndicator.Trim.ToUpper = "BUY" Then
                            RaiseEvent OrderSent(GetFakeMessage(), CStr(1))
                        Else
                            RaiseEvent OrderSent(GetFakeMessage(), CStr(2))
                        End If
                    End If
                    Return True
                End If
            End If
        End If
        ' Reached when nothing was sent, because the state was already OrderEntered or the mode is
        ' None. lblnValidateOrder is True only if validation ran and passed in this same call.
        Return lblnValidateOrder
    End Function

#Region "TCP Based New Order Entry Code"
    ''' <summary>
    ''' Callback handed to every HTTP send. It is assigned only by the constructor that takes a
    ''' CashOrderInfo; the parameterless constructor leaves it Nothing.
    ''' </summary>
    Private mobjMessageArrivedDelegate As HTTPRequestHelper.HTTPHelper.ResponseReturned = Nothing
    ''' <summary>
    ''' Fixed-width pieces of the socket message header, padded with spaces so each field keeps its
    ''' width. sendOrderOverTCP picks the add or edit code by mode, and the same two codes appear
    ''' again later in the pipe-separated part.
    ''' </summary>
    Private mstrMsgCode As String = "          "
    Private mstrTblName As String = "Orders                        "
    Private mstrAddOrdercd As String = "2000      "
    Private mstrEditOrdercd As String = "2040      "
    Private mstrDirection As String = "1"
    Private mstrIntToken As String = "0         "
    Private mstrISINNo As String = "                              "
    Private mstrInstName As String = "          "
    Private mstrExpDate As String = "0000000000"
    Private mstrStkPrc As String = "00000000000000000000"
    Private mstrOptType As String = "0         "
    Private mstrMsgType As String = " "
    Private mstrFiller As String = "  "
    Private mstrToken2 As String = "0         "
    Private mstrMsgOrgTime As String = "0         "
    Private mstrPurpose As String = "P"

    ''' <summary>
    ''' Handles the HTTP reply to an add or edit. Only a reply whose first field is not the success
    ''' flag raises OrderSent, carrying the reply's message text. The side is taken as buy when that
    ''' text contains "BUY" in any letter case. Successful replies raise nothing here; the local
    ''' notice in SaveOrder covers them.
    ''' </summary>
    Private Sub OrderResponseArrived(ByVal pstrResponse As String)
        Dim lobjRecordHelper As New RecordSplitter.RecordHelper(pstrResponse)
        If lobjRecordHelper.getField(0, 0) <> Constants.General.SUCCESS_FLAG Then
            If lobjRecordHelper.getField(0, 1).Trim.ToUpper.IndexOf("BUY") >= 0 Then
                RaiseEvent OrderSent(lobjRecordHelper.getField(0, 1), CStr(1))
            Else
                RaiseEvent OrderSent(lobjRecordHelper.getField(0, 1), CStr(2))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the socket form of the order and sends it. The message is a fixed-width header
    ''' (codes, security id, name, symbol, series, market, segment, exchange and tokens), followed
    ''' by pipe-separated fields and the login key value. Returns True only after send is called on
    ''' a connected socket with gblnOrdOverTCP on. A False result, including one from a logged
    ''' exception such as a missing SecurityInfo, makes SaveOrder send over HTTP instead.
    ''' </summary>
    Private Function sendOrderOverTCP() As Boolean
        Try
            Dim lstrOrderString As System.Text.StringBuilder
            Dim lstrAccountNo, lstrCourseOfSaleIndicator As String
            lstrOrderString = New System.Text.StringBuilder
            'add/edit
            lstrOrderString.Append(mstrMsgCode)
            lstrOrderString.Append(mstrTblName)
            If Me.Mode = MODES.Edit Then
                lstrOrderString.Append(mstrEditOrdercd)
            Else 'New Order
                lstrOrderString.Append(mstrAddOrdercd)
            End If
            'Direction
            lstrOrderString.Append(mstrDirection)

            ' SecurityInfo must already be resolved, because this is the first field that
            ' dereferences it.
            lstrOrderString.Append(appendBlankSpaces(Me.SecurityInfo.Id, 10))

            ' the ISIN is not sent. Hence sending blank spaces in this field.
            lstrOrderString.Append(mstrISINNo)
            'Instrument name
            lstrOrderString.Append(appendBlankSpaces(Me.SecurityInfo.Name.Trim, 10))
            'Symbol
            lstrOrderString.Append(appendBlankSpaces(Me.Symbol.Trim, 20))
            'Series
            lstrOrderString.Append(Me.Series)
            If gblnLDBAll OrElse gblnLDBSelf Then
                lstrAccountNo = ""
                lstrOrderString.Append(appendBlankSpaces(lstrAccountNo, 10))
                lstrCourseOfSaleIndicator = ""
            Else
                lstrAccountNo = ""
                lstrOrderString.Append(appendBlankSpaces(lstrAccountNo, 10))
                lstrCourseOfSaleIndicator = ""
            End If
            lstrOrderString.Append(appendBlankSpaces(lstrCourseOfSaleIndicator, 20))
            'Option Type
            lstrOrderString.Append(appendBlankSpaces("", 10))
            'Message Type
            lstrOrderString.Append(mstrMsgType)
            'Market Id 
            lstrOrderString.Append(Me.MarketID)
            'Segment
            lstrOrderString.Append(Me.SegmentValue)
            'Filler
            lstrOrderString.Append(mstrFiller)
            'Order Source Exchange Id
            If Me.Mode = MODES.Add Then
                ' Add sends the exchange id here, while Edit sends the order's Source alias. The
                ' exchange id follows in both cases.
                lstrOrderString.Append(Me.ExchangeID)
            Else
                'Alias name for this order
                lstrOrderString.Append(Me.Source.Trim())

            End If
            lstrOrderString.Append(Me.ExchangeID)

            ' Same token placement as GetValues. For BSE the first slot is "-1" and the security
            ' token goes second; for other exchanges the token comes first and "-1" second.
            If Me.ExchangeID = CDbl(Constants.General.EX_BSE_VALUE) Then
                lstrOrderString.Append(appendBlankSpaces("-1", 10))
                lstrOrderString.Append(appendBlankSpaces(Me.SecurityInfo.Token, 10))
            Else
                lstrOrderString.Append(appendBlankSpaces(Me.SecurityInfo.Token, 10))
                lstrOrderString.Append(appendBlankSpaces("-1", 10))
            End If
            'Original order time stamp
            lstrOrderString.Append(mstrMsgOrgTime)
            'Purpose
            lstrOrderString.Append(Me.mstrPurpose)
            'order id for edit only and blank for new order
            If Me.Mode = MODES.Edit Then
                ' From here on the message is pipe-separated. Each Append, even a constant one,
                ' takes one position, so adding or dropping one moves every later field.
                lstrOrderString.Append(Me.OrderId & "|")
            Else
                lstrOrderString.Append("|")
            End If
            'last activity date time
            lstrOrderString.Append("0|")
            'last activity remarks
            lstrOrderString.Append("0|")
            'last activity userId
            lstrOrderString.Append("|")
            'last activity id
            If Me.Mode = MODES.Add Then
                lstrOrderString.Append("2000|")
            Else
                lstrOrderString.Append("2040|")
            End If
            'Solicitor Period
            lstrOrderString.Append("0|0|0|")
            'User Id
            lstrOrderString.Append(Me.UserId & "|")
            'userType
            If (Me.ExchangeID = CDbl(Constants.General.EX_INDIAINX_VALUE)) OrElse (Me.ExchangeID = CDbl(Constants.General.EX_DGCX_VALUE)) Then
                ' INDIAINX and DGCX orders carry the participant code as the user type; all other
                ' exchanges send "S".
                lstrOrderString.Append(Me.ParticipantCode & "|")
            Else
                lstrOrderString.Append("S|")
            End If
            'Branch
            lstrOrderString.Append("1|")
            ' Order Number
            If Me.Mode = MODES.Add Then
                lstrOrderString.Append("0|")
            Else
                lstrOrderString.Append(Me.OrderNumber & "|")
            End If
            'We are sending the Order Type Id instead of the name. 
            'This makes maintenance easier in case of any change in the Static data

            lstrOrderString.Append(frmFastOrderEntryPanel.GetOrderTypeIdContract(Me.OrderType) & "|")

            'Buy/Sell
            If Me.BuySellIndicator.ToUpper = Constants.General.BUY.ToUpper Then
                lstrOrderString.Append(Constants.General.BUY_VALUE & "|")
            Else
                lstrOrderString.Append(Constants.General.SELL_VALUE & "|")
            End If
            ' Open Quantity
            lstrOrderString.Append(Me.Volume & "|")
            ' Renewal Quantity
            lstrOrderString.Append(Me.VolumeRemaining & "|")
            'Disclosed quantity
            lstrOrderString.Append(Me.DisclosedVolume & "|0|")
            'Temporary Quantity
            lstrOrderString.Append("0|0|")
            'Price
            lstrOrderString.Append(Me.Price & "|")
            'Triggered Price
            If Me.TriggerPrice.Length = 0 Then
                lstrOrderString.Append("0|")
            Else
                lstrOrderString.Append(Me.TriggerPrice & "|")
            End If
            'Average price
            lstrOrderString.Append("0|")
            'Last modified price
            lstrOrderString.Append("0|0|0|")
            If Me.Mode = MODES.Edit Then
                lstrOrderString.Append(Me.OrderRemarks & "|")
            Else
                ' if insert don't send any remarks
                lstrOrderString.Append("0|")
            End If
            'Lot Size
            lstrOrderString.Append("0|0|")
            'Account Number
            If Me.ProClientIndicator = True Then
                ' Pro orders send BROKER as the account. GetValues also does this for BSE orders
                ' whose institutional client is OWN.
                lstrOrderString.Append("BROKER")
            Else
                lstrOrderString.Append(Me.BackOfficeId)
            End If
            lstrOrderString.Append("|0|")

            ' Fills one slot only for BSE equity orders of type RL with an empty or zero price.
            ' The value is the trigger price times 100000000 if a trigger is given, else the
            ' security's positive default percentage, else the global default, else empty.
            ' Example: a trigger of "2" appends 200000000. GetValues applies the same rule to its
            ' SolicitorPeriod slot.
            If (Me.ExchangeID = CDbl(Constants.General.EX_BSE_VALUE) AndAlso Me.MarketID = CDbl(Constants.General.MKT_EQUITY_VALUE)) AndAlso _
                  (Me.Price.Trim.Length = 0 OrElse CDec(Me.Price) = 0) AndAlso Me.OrderType = Constants.General.ORDER_TYPE_RL Then
                If Not String.IsNullOrWhiteSpace(Me.TriggerPrice) Then
                    lstrOrderString.Append(CDbl(Me.TriggerPrice) * 100000000)
                Else 'Check and append default value if user has not entered any value
                    If Me.SecurityInfo.IsDefaultOrdSettings = True AndAlso IsNumeric(Me.SecurityInfo.defaultProtPer) AndAlso CDbl(Me.SecurityInfo.defaultProtPer) > 0 Then
                        lstrOrderString.Append(CDbl(Me.SecurityInfo.defaultProtPer) * 100000000)
                    Else
                        If glngDefaultProtectionPercentage > 0 Then
                            lstrOrderString.Append(glngDefaultProtectionPercentage * 100000000)
                        Else
                            lstrOrderString.Append("")
                        End If
                    End If
                End If
            Else
                lstrOrderString.Append("")
            End If
            lstrOrderString.Append("|T|")
            'MTM Value
            lstrOrderString.Append("0|0|||")

            'Validity 
            ' For NSE sending default value of 0 as Retention Type
            If mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange) = Constants.General.EX_NSE_VALUE Then
                lstrOrderString.Append("0|")
            Else
                lstrOrderString.Append(GetRetentionTypeId(Me.OrderRetentionStatus.ToUpper) & "|")
            End If
            ' Good Quantity for edit
            If Me.Mode = MODES.Add Then
                lstrOrderString.Append("0|")
            Else
                lstrOrderString.Append("|")
            End If
            'Trading Type
            If Me.ProClientIndicator = True Then
                ' Trading type follows the same pro/client split as the ProClientIndicator value
                ' in GetValues: "2" for pro, "1" otherwise.
                lstrOrderString.Append("2|")
            Else
                lstrOrderString.Append("1|")
            End If

            'SegrationType
            lstrOrderString.Append("0|")
            'insti
            If (Me.InstitutionalClient = Constants.General.INSTITUTION) Then
                ' INSTITUTION maps to 90, SPLCLI to 40, and any other value to 30.
                lstrOrderString.Append("90|")
            ElseIf (Me.InstitutionalClient = Constants.General.SPLCLI) Then
                lstrOrderString.Append("40|")
            Else
                lstrOrderString.Append("30|")
            End If
            'margin
            ' FTOrderEntryId

            lstrOrderString.Append("|||0|")

            lstrOrderString.Append(Me.AdminUsId & "|")

            'Remarks 
            If Me.Mode = MODES.Edit Then
                lstrOrderString.Append("|")
            Else 'In case of Add we need to set this.
                ' For Add, the remarks go here with a trailing ^, matching the Reason value that
                ' GetValues builds for HTTP. Edit sends its remarks in the earlier remarks slot
                ' and leaves this one blank.
                lstrOrderString.Append(Me.OrderRemarks & "^|")
            End If

            lstrOrderString.Append("0|0|||0|0|")

            ' DateTime.Now is appended in the current culture's default date format, so the text
            ' varies with the machine's regional settings.
            lstrOrderString.Append(gobjUtilityLoginDetails.UserId & "|" & DateTime.Now & "|||")

            'Rate Contract Type
            lstrOrderString.Append(frmFastOrderEntryPanel.GetOrderTypeIdContract(Me.OrderType) & "|")

            'Smpatic rate
            lstrOrderString.Append("|")
            'Delivery
            If Me.Delivery Then
                lstrOrderString.Append("Y|")
            Else
                lstrOrderString.Append("N|")
            End If
            'ContractType
            lstrOrderString.Append("|")
            'RowState
            If Me.Mode = MODES.Edit Then
                lstrOrderString.Append(Me.RowState & "|")
            Else
                ' if insert, send rowstate = 0
                lstrOrderString.Append("0|")
            End If
            Dim lstrImmediateOrCancel As String = "0"
            ' Default IOC flag: "1" when the order type is the IOC type, "0" otherwise. The
            ' exchange checks below can override it.
            If Me.OrderType.Trim.ToUpper = Constants.OrderConstants.PARAMORDERIOC Then
                lstrImmediateOrCancel = "1"
            End If

            ' DGCX inverts the order-type rule, sending "0" for the IOC order type and "1" for
            ' everything else. The BSE branch takes the ImmediateOrCancel property instead of the
            ' order type.
            If Me.ExchangeID = CDbl(Constants.General.EX_DGCX_VALUE) Then
                If Me.OrderType.Trim.ToUpper = Constants.OrderConstants.PARAMORDERIOC Then
                    lstrImmediateOrCancel = "0"
                Else
                    lstrImmediateOrCancel = "1"
                End If
            ElseIf Me.ExchangeID = CDbl(Constants.General.EX_BSE_VALUE) AndAlso _
             Not (Me.ExchangeID = CDbl(Constants.General.MKT_CURRENCY_VALUE)) Then
                If Me.ImmediateOrCancel Then
                    lstrImmediateOrCancel = "1"
                Else
                    lstrImmediateOrCancel = "0"
                End If
            End If
            lstrOrderString.Append(lstrImmediateOrCancel & "|")

            'TwsContractName
            lstrOrderString.Append("|")

            'Block Deal
            If Me.BlockDeal Then
                lstrOrderString.Append("Y|")
            Else
                lstrOrderString.Append("N|")
            End If

            'Sourceexchid
            lstrOrderString.Append("0|")

            'Last trasaction price
            lstrOrderString.Append(Me.LTP & "|")
            ' The login key value ends the message, with no trailing pipe.
            lstrOrderString.Append(modMDI.gobjUtilityLoginDetails.LoginKeyValue)

            '*** SENDING THE ORDER OVER THE TCP STREAM
            If Not modMDI.gobjInteractiveSocket Is Nothing AndAlso _
                 gblnOrdOverTCP AndAlso modMDI.gobjInteractiveSocket.ConnectedToServer Then
                ' The connection is checked again here even though SaveOrder already checked it. A
                ' socket lost in between gives False, and SaveOrder then sends over HTTP.
                modMDI.gobjInteractiveSocket.send(lstrOrderString.ToString, True)
                lstrOrderString.Length = 0
                Return True
            End If
            Return False
        Catch ex As Exception
            Logger.WriteLog("Error in CashOrderEntry sendOrderOverTCP. " + ex.Message)
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns the server field names for the HTTP request, indexed by CMBuySellParameters so they
    ''' line up with GetValues.
    ''' </summary>
    Public Function GetNames() As String()
        Dim lstrNames(41) As String
        lstrNames(CMBuySellParameters.Token) = OrderBean.f_Token
        lstrNames(CMBuySellParameters.NseToken) = OrderBean.f_NseToken
        lstrNames(CMBuySellParameters.BseToken) = OrderBean.f_BseToken
        lstrNames(CMBuySellParameters.Destination) = OrderBean.f_Destination
        lstrNames(CMBuySellParameters.Market) = OrderBean.f_Market
        lstrNames(CMBuySellParameters.Symbol) = OrderBean.f_Symbol
        lstrNames(CMBuySellParameters.Series) = OrderBean.f_Series
        lstrNames(CMBuySellParameters.Volume) = OrderBean.f_Volume
        lstrNames(CMBuySellParameters.Price) = OrderBean.f_Price
        lstrNames(CMBuySellParameters.TriggerPrice) = OrderBean.f_TriggerPrice
        lstrNames(CMBuySellParameters.DisclosedVolume) = OrderBean.f_DisclosedVolume
        lstrNames(CMBuySellParameters.BackOfficeId) = UserBean.f_BackOfficeId
        lstrNames(CMBuySellParameters.Delivery) = OrderBean.f_Field3
        lstrNames(CMBuySellParameters.BuySellIndicator) = OrderBean.f_BuySellIndicator
        lstrNames(CMBuySellParameters.AlphaChar) = OrderBean.f_AlphaChar
        lstrNames(CMBuySellParameters.ActualApproverId) = OrderBean.f_ActualApproverId
        lstrNames(CMBuySellParameters.VolumeRemaining) = OrderBean.f_VolumeRemaining
        lstrNames(CMBuySellParameters.DisclosedVolumeRemaining) = OrderBean.f_DisclosedVolumeRemaining
        lstrNames(CMBuySellParameters.AdminUsId) = OrderBean.f_AdminUsId

        lstrNames(CMBuySellParameters.BatchOrder) = OrderBean.f_Status

        lstrNames(CMBuySellParameters.ProClientIndicator) = OrderBean.f_ProClientIndicator
        lstrNames(CMBuySellParameters.ParticipantCode) = OrderBean.f_ParticipantType
        lstrNames(CMBuySellParameters.IntuitionalClient) = OrderBean.f_IntuitionalClient
        lstrNames(CMBuySellParameters.GoodTillDate) = OrderBean.f_GoodTillDate
        ' Edit mode names the order's id, number, row state, source and user fields. Add sets
        ' those names to empty strings. The IOC name is set the same way in both modes.
        If Me.Mode = MODES.Edit Then
            lstrNames(CMBuySellParameters.IOC) = Constants.OrderConstants.PARAMORDERIOC
            lstrNames(CMBuySellParameters.TransactionCode) = OrderBean.f_TransactionCode
            lstrNames(CMBuySellParameters.OrderId) = OrderBean.f_Id
            lstrNames(CMBuySellParameters.OrderNumber) = OrderBean.f_OrderNumber
            lstrNames(CMBuySellParameters.RowState) = OrderBean.f_RowState
            lstrNames(CMBuySellParameters.Source) = OrderBean.f_Source
            lstrNames(CMBuySellParameters.UserId) = UserBean.f_Id
            lstrNames(CMBuySellParameters.LoginId) = UserBean.f_LoginId
        Else
            lstrNames(CMBuySellParameters.IOC) = Constants.OrderConstants.PARAMORDERIOC
            lstrNames(CMBuySellParameters.TransactionCode) = ""
            lstrNames(CMBuySellParameters.OrderId) = ""
            lstrNames(CMBuySellParameters.OrderNumber) = ""
            lstrNames(CMBuySellParameters.RowState) = ""
            lstrNames(CMBuySellParameters.Source) = ""
            lstrNames(CMBuySellParameters.UserId) = ""
            lstrNames(CMBuySellParameters.LoginId) = ""
        End If

        lstrNames(CMBuySellParameters.BookType) = OrderBean.f_BookType
        lstrNames(CMBuySellParameters.Segment) = OrderBean.f_Segment
        lstrNames(CMBuySellParameters.Group) = OrderBean.f_Group

        lstrNames(CMBuySellParameters.BlockDeal) = OrderBean.f_BlockDeal
        lstrNames(CMBuySellParameters.Reason) = OrderBean.f_Reason
        lstrNames(CMBuySellParameters.ExcelFlag) = OrderBean.f_ApproverRemarks
        lstrNames(CMBuySellParameters.SolicitorPeriod) = OrderBean.f_SolicitorPeriod
        Return lstrNames
    End Function

    ''' <summary>
    ''' Builds the HTTP field values in the same slots as GetNames, converting display values into
    ''' ids: exchange and market ids, buy/sell codes, book type and retention ids, Y/N flags and the
    ''' pro/client code. It needs BusinessLogic set and, for BSE, a SecurityInfo that is a
    ''' BSESecurity. There is no handler here, so a failure propagates to SaveOrder's caller.
    ''' </summary>
    Public Function GetValues() As String()
        Dim lstrValues(41) As String
        Dim lintExchangeId As Int32
        Dim lintMarketId As Int32


        lintExchangeId = mobjBusinessLogic.EMS.GetExchangeId(Me.Exchange)
        lintMarketId = mobjBusinessLogic.EMS.GetMarketId(Me.Market, "")
        ' Without a resolved security, the three token slots stay Nothing.
        If Not Me.SecurityInfo Is Nothing Then
            lstrValues(CMBuySellParameters.Token) = CStr(Me.SecurityInfo.Id)
            If lintExchangeId = CDbl(Constants.General.EX_BSE_VALUE) Then
                lstrValues(CMBuySellParameters.NseToken) = "-1"
                lstrValues(CMBuySellParameters.BseToken) = CStr(Me.SecurityInfo.Token)
            Else
                lstrValues(CMBuySellParameters.NseToken) = CStr(Me.SecurityInfo.Token)
                lstrValues(CMBuySellParameters.BseToken) = "-1"
            End If
        End If
        lstrValues(CMBuySellParameters.Destination) = CStr(lintExchangeId)
        lstrValues(CMBuySellParameters.Market) = CStr(lintMarketId)
        ' A BuySellIndicator that is neither buy nor sell leaves its slot Nothing.
        If Me.BuySellIndicator.ToUpper = Constants.General.BUY.ToUpper Then
            lstrValues(CMBuySellParameters.BuySellIndicator) = Constants.General.BUY_VALUE
        ElseIf Me.BuySellIndicator.ToUpper = Constants.General.SELL.ToUpper Then
            lstrValues(CMBuySellParameters.BuySellIndicator) = Constants.General.SELL_VALUE
        End If
        lstrValues(CMBuySellParameters.Symbol) = Me.Symbol
        lstrValues(CMBuySellParameters.Series) = Me.Series
        lstrValues(CMBuySellParameters.Volume) = Me.Volume
        lstrValues(CMBuySellParameters.VolumeRemaining) = Me.VolumeRemaining
        lstrValues(CMBuySellParameters.DisclosedVolume) = Me.DisclosedVolume
        lstrValues(CMBuySellParameters.DisclosedVolumeRemaining) = Me.DisclosedVolumeRemaining
        lstrValues(CMBuySellParameters.Price) = Me.Price
        lstrValues(CMBuySellParameters.TriggerPrice) = Me.TriggerPrice
        lstrValues(CMBuySellParameters.BackOfficeId) = Me.BackOfficeId
        If Me.BlockDeal Then
            lstrValues(CMBuySellParameters.BlockDeal) = Constants.General.YESNO_Y
        Else
            lstrValues(CMBuySellParameters.BlockDeal) = Constants.General.YESNO_N
        End If

        ' Pro orders, and BSE orders whose institutional client is OWN, replace BackOfficeId with
        ' BROKER and send code "2". All other orders send "1".
        If (ProClientIndicator OrElse (lintExchangeId = CDbl(Constants.General.EX_BSE_VALUE) AndAlso Me.InstitutionalClient.ToUpper = Constants.General.OWN.ToUpper)) Then
            lstrValues(CMBuySellParameters.BackOfficeId) = "BROKER"
            lstrValues(CMBuySellParameters.ProClientIndicator) = "2"
        Else
            lstrValues(CMBuySellParameters.ProClientIndicator) = "1"
        End If
        lstrValues(CMBuySellParameters.IntuitionalClient) = Me.InstitutionalClient

        lstrValues(CMBuySellParameters.ParticipantCode) = Me.ParticipantCode

        If Me.Delivery Then
            lstrValues(CMBuySellParameters.Delivery) = Constants.General.YESNO_Y
        Else
            lstrValues(CMBuySellParameters.Delivery) = Constants.General.YESNO_N
        End If

        lstrValues(CMBuySellParameters.AlphaChar) = Me.AlphaChar
        lstrValues(CMBuySellParameters.ActualApproverId) = Me.ActualApproverId
        lstrValues(CMBuySellParameters.AdminUsId) = Me.AdminUsId
        If Me.BatchOrder Then
            lstrValues(CMBuySellParameters.BatchOrder) = "1"
        Else
            lstrValues(CMBuySellParameters.BatchOrder) = ""
        End If
        ' This slot carries "0" for NSE and the retention type id for other exchanges. The id is
        ' "" when OrderRetentionStatus matches no known type.
        If lintExchangeId = CDbl(Constants.General.EX_NSE_VALUE) Then
            lstrValues(CMBuySellParameters.GoodTillDate) = CStr(0)
        Else
            ' if BSE then send retention type value instead of the GTD date.
            lstrValues(CMBuySellParameters.GoodTillDate) = CashOrderEntry.GetRetentionTypeId(Me.OrderRetentionStatus.ToUpper)
        End If
        If Me.Mode = MODES.Edit Then
            lstrValues(CMBuySellParameters.Reason) = "" ' as edit order does not have reason entry
            If Me.ImmediateOrCancel Then
                lstrValues(CMBuySellParameters.IOC) = "1"
            Else
                lstrValues(CMBuySellParameters.IOC) = "0"
            End If
            lstrValues(CMBuySellParameters.TransactionCode) = Me.TransactionCode
            lstrValues(CMBuySellParameters.OrderId) = Me.OrderId
            lstrValues(CMBuySellParameters.OrderNumber) = Me.OrderNumber
            lstrValues(CMBuySellParameters.Source) = Me.Source
            lstrValues(CMBuySellParameters.RowState) = Me.RowState
            lstrValues(CMBuySellParameters.UserId) = Me.UserId
            lstrValues(CMBuySellParameters.LoginId) = Me.LoginId
        Else
            ' New orders get a trailing ^ after the reason, the same marker sendOrderOverTCP puts
            ' after the remarks.
            lstrValues(CMBuySellParameters.Reason) = Me.Reason & "^"
            If Me.ImmediateOrCancel Then
                lstrValues(CMBuySellParameters.IOC) = "1"
            Else
                lstrValues(CMBuySellParameters.IOC) = "0"
            End If
            lstrValues(CMBuySellParameters.TransactionCode) = ""
            lstrValues(CMBuySellParameters.OrderId) = ""
            lstrValues(CMBuySellParameters.OrderNumber) = ""
            lstrValues(CMBuySellParameters.Source) = ""
            lstrValues(CMBuySellParameters.RowState) = ""
            lstrValues(CMBuySellParameters.UserId) = ""
            lstrValues(CMBuySellParameters.LoginId) = ""
        End If
        lstrValues(CMBuySellParameters.BookType) = CashOrderEntry.GetBookTypeId(Me.BookType)

        lstrValues(CMBuySellParameters.Segment) = Me.SegmentValue
        If lintExchangeId = CDbl(Constants.General.EX_BSE_VALUE) Then
            lstrValues(CMBuySellParameters.Group) = CType(Me.SecurityInfo, Utilities.BSESecurity).Group
        Else
            lstrValues(CMBuySellParameters.Group) = ""
        End If
        lstrValues(CMBuySellParameters.ExcelFlag) = Me.ExcelFlag
        ' Same protection rule as in sendOrderOverTCP, here written to the SolicitorPeriod slot. A
        ' numeric result is converted to text on assignment. Example: a security default of 1.5
        ' gives 150000000.
        If (lintExchangeId = CDbl(Constants.General.EX_BSE_VALUE) AndAlso _
                 lintMarketId = CDbl(Constants.General.MKT_EQUITY_VALUE) AndAlso _
                 ((Me.Price.Trim.Length = 0 OrElse CDec(Me.Price) = 0) AndAlso _
                 Me.OrderType = Constants.General.ORDER_TYPE_RL)) Then
            'Append value from the Price Protection Percentage Text Box if there is a value in that control
            If Not String.IsNullOrWhiteSpace(Me.TriggerPrice) Then
                lstrValues(CMBuySellParameters.SolicitorPeriod) = CDbl(Me.TriggerPrice) * 100000000
            Else
                'Append default value if user has not entered any value
                If Me.SecurityInfo.IsDefaultOrdSettings = True AndAlso IsNumeric(Me.SecurityInfo.defaultProtPer) AndAlso CDbl(Me.SecurityInfo.defaultProtPer) > 0 Then
                    lstrValues(CMBuySellParameters.SolicitorPeriod) = CDbl(Me.SecurityInfo.defaultProtPer) * 100000000
                Else
                    If modMDI.glngDefaultProtectionPercentage > 0 Then
                        lstrValues(CMBuySellParameters.SolicitorPeriod) = modMDI.glngDefaultProtectionPercentage * 100000000
                    Else
                        lstrValues(CMBuySellParameters.SolicitorPeriod) = ""
                    End If
                End If
            End If
        Else
            lstrValues(CMBuySellParameters.SolicitorPeriod) = ""
        End If

        Return lstrValues

    End Function

    ''' <summary>
    ''' Maps a book type name to its id, ignoring case and surrounding spaces. Unknown names give
    ''' "", and a Nothing argument throws on Trim.
    ''' </summary>
    Public Shared Function GetBookTypeId(ByVal pstrBookType As String) As String
        Dim lstrBookTypeId As String
        Dim lstrBookType As String = pstrBookType.Trim.ToUpper
        If lstrBookType = Constants.General.ORDER_TYPE_RL.ToUpper Then
            lstrBookTypeId = Constants.General.ORDER_TYPE_RL_VALUE
        ElseIf lstrBookType = Constants.General.ORDER_TYPE_SL.ToUpper Then
            lstrBookTypeId = Constants.General.ORDER_TYPE_SL_VALUE
        ElseIf lstrBookType = Constants.General.ORDER_TYPE_RollOver.ToUpper Then
            lstrBookTypeId = Constants.General.ORDER_TYPE_RollOver_VALUE
        ElseIf lstrBookType = Constants.General.ORDER_TYPE_OCO.ToUpper Then
            lstrBookTypeId = Constants.General.ORDER_TYPE_OCO_VALUE
        Else
            lstrBookTypeId = ""
        End If
        Return lstrBookTypeId
    End Function

    ''' <summary>
    ''' Maps an id back to a name, returning "" for Nothing, blank or unknown ids. Ids are compared
    ''' exactly after trimming. The RL id yields ORDER_TYPE_LIMIT, and the block-deal id yields
    ''' ORDER_TYPE_RL.
    ''' </summary>
    Public Shared Function GetBookTypeString(ByVal pstrBookTypeId As String) As String
        Dim lstrBookType As String = ""
        If pstrBookTypeId Is Nothing OrElse pstrBookTypeId.Trim.Length = 0 Then
            Return ""
        Else
            Dim lstrBookTypeId As String = pstrBookTypeId.Trim
            If lstrBookTypeId = Constants.General.ORDER_TYPE_RL_VALUE Then
                lstrBookType = Constants.General.ORDER_TYPE_LIMIT
            ElseIf lstrBookTypeId = Constants.General.ORDER_TYPE_BlockDeal_VALUE Then
                lstrBookType = Constants.General.ORDER_TYPE_RL
            ElseIf lstrBookTypeId = Constants.General.ORDER_TYPE_SL_VALUE Then
                lstrBookType = Constants.General.ORDER_TYPE_SL
            ElseIf lstrBookTypeId = Constants.General.ORDER_TYPE_RollOver_VALUE Then
                lstrBookType = Constants.General.ORDER_TYPE_RollOver
            ElseIf lstrBookTypeId = Constants.General.ORDER_TYPE_OCO_VALUE Then
                lstrBookType = Constants.General.ORDER_TYPE_OCO
            Else
                lstrBookType = ""
            End If
            Return lstrBookType
        End If
    End Function

    ''' <summary>
    ''' Compares the trimmed id exactly against the three retention ids and returns "" for any other
    ''' id. A Nothing argument throws on Trim.
    ''' </summary>
    Public Shared Function GetRetentionTypeString(ByVal pstrRetentionTypeId As String) As String
        Dim lstrRetentionType As String
        Dim lstrRetentionTypeId As String = pstrRetentionTypeId.Trim
        If lstrRetentionTypeId = Constants.General.EOSESS_VALUE Then
            lstrRetentionType = Constants.General.EOSESS
        ElseIf lstrRetentionTypeId = Constants.General.EOSTLM_VALUE Then
            lstrRetentionType = Constants.General.EOSTLM
        ElseIf lstrRetentionTypeId = Constants.General.EOTODY_VALUE Then
            lstrRetentionType = Constants.General.EOTODY
        Else
            lstrRetentionType = ""
        End If
        Return lstrRetentionType
    End Function

    ''' <summary>
    ''' Reverse of GetRetentionTypeString, comparing names without regard to case. sendOrderOverTCP
    ''' and GetValues use it for non-NSE orders, and an unrecognised status becomes an empty field.
    ''' </summary>
    Public Shared Function GetRetentionTypeId(ByVal pstrRetentionTypeString As String) As String
        Dim lstrRetentionTypeId As String
        Dim lstrRetentionType As String = pstrRetentionTypeString.Trim.ToUpper
        If lstrRetentionType = Constants.General.EOSESS.ToUpper Then
            lstrRetentionTypeId = Constants.General.EOSESS_VALUE
        ElseIf lstrRetentionType = Constants.General.EOSTLM.ToUpper Then
            lstrRetentionTypeId = Constants.General.EOSTLM_VALUE
        ElseIf lstrRetentionType = Constants.General.EOTODY.ToUpper Then
            lstrRetentionTypeId = Constants.General.EOTODY_VALUE
        Else
            lstrRetentionTypeId = ""
        End If
        Return lstrRetentionTypeId
    End Function

    ''' <summary>
    ''' Returns "" when the disclosed quantity is at least 10% of the quantity and no more than the
    ''' quantity; otherwise it returns the error text. ValidateOrder passes its string fields, which
    ''' are converted to Long on the call.
    ''' </summary>
    Public Shared Function ValidateDQ(ByVal plngQuantity As Long, ByVal plngDisclosedVolume As Long) As String
        ' The limit is a Double, so fractions count. Example: quantity 105 gives a limit of 10.5,
        ' so a disclosed 10 fails and 11 passes; quantity 1000 needs at least 100.
        Dim ldblDQLimit As Double = (plngQuantity * 0.1)

        If ldblDQLimit <= plngDisclosedVolume AndAlso plngDisclosedVolume <= plngQuantity Then
            Return ""
        Else
            Return "DQ should be minimum 10%"
        End If
    End Function

End Class
