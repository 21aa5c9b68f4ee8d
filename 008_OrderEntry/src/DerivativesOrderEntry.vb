' Captures, validates and sends derivatives orders (futures, options, currency, commodities and
' similar markets) built on the fields inherited from DerivativesOrderInfo. A caller sets the
' order fields and may call SetScriptInfoDetails to resolve the contract. It then calls SaveOrder,
' which runs ValidateOrder, checks the transaction password and sends the order. Sending goes
' through SetValuesForOrderDtls over the interactive TCP socket where that path applies; otherwise
' GetNames and GetValues are posted over HTTP. The instance keeps its own entry state across
' calls, so SaveOrder can first validate and later send on a second call. Server replies come back
' through OrderResponseArrived, and both the send path and the reply path raise OrderSent for
' listeners.
#Region "Imports"
Imports System
Imports System.Text
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Data
Imports Utilities
Imports Constants
Imports RecordSplitter
Imports Microsoft.VisualBasic
Imports KeyMaps
Imports Infrastructure
#End Region

Public Class DerivativesOrderEntry
    Inherits DerivativesOrderInfo

#Region "Variables"

    ''' <summary>
    ''' Index of the last named parameter slot; GetNames writes the competitor-period name at this
    ''' index, which matches FNOBuySellParameters.CompititorPeriod (40).
    ''' </summary>
    Public Const NO_OF_PARAMETERS As Integer = 40

    ''' <summary>
    ''' Business logic that supplies exchange and market id lookups, script details and login
    ''' details; most methods below dereference it without a null check, so it must be set before
    ''' they run.
    ''' </summary>
    Private mobjBusinessLogic As BusinessLogic
    ''' <summary>
    ''' Drives SaveOrder: ValidationRequired means ValidateOrder must run next, SendForConfirmation
    ''' means validation passed and the next call may send, and OrderEntered means the order has
    ''' already gone out.
    ''' </summary>
    Private mintOrderEntryState As Integer = ORDER_ENTRY_STATE.ValidationRequired

    ''' <summary>
    ''' Shared across all instances; when True, a successful first SaveOrder stops after validation
    ''' and returns True, so the caller must call SaveOrder again to send.
    ''' </summary>
    Public Shared CONTROL_ON_ORDER_ENTRY As Boolean

    ''' <summary>
    ''' Raised with a message and "1" for buy or "2" for sell, both when an order is sent (if
    ''' gblnShowOrderSent) and when the server answers with a non-success reply.
    ''' </summary>
    Public Event OrderSent(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)

    ''' <summary>
    ''' Callback handed to the HTTP helpers so that replies to add and edit requests are routed to
    ''' OrderResponseArrived.
    ''' </summary>
    Private mobjMessageArrivedDelegate As HTTPRequestHelper.HTTPHelper.ResponseReturned

    ''' <summary>
    ''' The padded fields below are fixed-width segments of the header that SetValuesForOrderDtls
    ''' writes at the start of the socket message; their exact widths are part of the layout, so
    ''' trimming or resizing them shifts every later field.
    ''' </summary>
    Private mstrMsgCode As String = "          "
    Private mstrTblName As String = "Orders                        "
    Private mstrAddOrdercd As String = "2000      "
    ''' <summary>
    ''' Edit counterpart of mstrAddOrdercd; SetValuesForOrderDtls picks one of the two by Mode,
    ''' which matches the 2000/2040 opcodes it also writes later in the pipe-delimited part.
    ''' </summary>
    Private mstrEditOrdercd As String = "2040      "
    Private mstrDirection As String = "1"
    Private mstrIntToken As String = "0         "
    Private mstrISINNo As String = "                              "
    ''' <summary>
    ''' Left as two spaces unless SetValuesForOrderDtls sets it to "*D" for the DGCX commodities
    ''' case; that change stays for the life of the instance.
    ''' </summary>
    Private mstrSeries As String = "  "
    Private mstrMsgType As String = " "
    Private mstrFiller As String = "  "
    Private mstrToken2 As String = "0         "
    Private mstrMsgOrgTime As String = "0         "
    Private mstrPurpose As String = "P"

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Builds an empty order and wires the response callback; the order fields must be filled in
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        mobjMessageArrivedDelegate = New HTTPRequestHelper.HTTPHelper.ResponseReturned(AddressOf OrderResponseArrived)
    End Sub
    ''' <summary>
    ''' Builds an order from an existing DerivativesOrderInfo by copying every public property whose
    ''' name also exists on this type and can be written. Each value goes through reflection with
    ''' GetValue and SetValue, so values the properties hold are shared as they are. A failure while
    ''' copying is logged and not rethrown.
    ''' </summary>
    Public Sub New(ByVal pobjDerivativesOrderInfo As DerivativesOrderInfo)
        Try
            If pobjDerivativesOrderInfo IsNot Nothing Then
                ' The loop walks the source object's runtime type, so properties of a derived
                ' source type are also tried against this type by name.
                For Each objTargetProperty As PropertyInfo In pobjDerivativesOrderInfo.GetType().GetProperties()
                    Dim objWriter As PropertyInfo = Me.GetType().GetProperty(objTargetProperty.Name)
                    If objWriter.CanWrite AndAlso (objWriter.MemberType = MemberTypes.Field OrElse objWriter.MemberType = MemberTypes.Property) Then
                        If objWriter IsNot Nothing Then
                            objWriter.SetValue(Me, objTargetProperty.GetValue(pobjDerivativesOrderInfo, Nothing), Nothing)
                        End If
                    End If
                Next
            End If
            mobjMessageArrivedDelegate = Nothing
            ' Wired again after the copy so that the callback targets this instance regardless of
            ' what the copy loop touched.
            mobjMessageArrivedDelegate = New HTTPRequestHelper.HTTPHelper.ResponseReturned(AddressOf OrderResponseArrived)

        Catch ex As Exception
            ' Swallows the exception, so the caller gets an object back even when the copy failed
            ' partway through.
            Logger.WriteLog(ex.Message)
        End Try
    End Sub
#End Region

#Region "Proeprties"
    ''' <summary>
    ''' Assigning Nothing does not clear the field; it falls back to the global gobjBusinessLogic,
    ''' so after any assignment the getter returns a non-null value whenever that global is set.
    ''' </summary>
    Public Property BusinessLogic() As BusinessLogic
        Get
            Return mobjBusinessLogic
        End Get
        Set(ByVal value As BusinessLogic)
            If value Is Nothing Then
                mobjBusinessLogic = gobjBusinessLogic
            Else
                mobjBusinessLogic = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only for callers; only SaveOrder changes this state.
    ''' </summary>
    Public ReadOnly Property OrderEntryState() As Integer
        Get
            Return mintOrderEntryState
        End Get
    End Property
#End Region

#Region "MethodS"
    ''' <summary>
    ''' States that SaveOrder moves through. Normal flow goes 1 to 2 to 3, while an auto-quote call
    ''' jumps straight to 2 and stays there.
    ''' </summary>
    Public Enum ORDER_ENTRY_STATE
        ValidationRequired = 1
        SendForConfirmation = 2
        OrderEntered = 3
    End Enum
    ''' <summary>
    ''' Selects add or edit handling in SaveOrder, SetValuesForOrderDtls, GetNames and GetValues;
    ''' None makes SaveOrder skip sending entirely.
    ''' </summary>
    Public Enum MODES
        None = 0
        Add = 1
        Edit = 2
        Arbitrage = 3
    End Enum
    ''' <summary>
    ''' Resolves ContractInfo for the order and then overwrites the order's contract fields with the
    ''' contract's own values. If instrument, symbol or expiry is blank, the lookup is by Token, and
    ''' then only when Token is positive. Otherwise the lookup is by exchange, market, symbol,
    ''' instrument, expiry, strike and option type. Lookups use the local SQL script store when
    ''' gblnLDBSelf or gblnLDBAll is set, and ScriptDetails otherwise.
    ''' </summary>
    Public Sub SetScriptInfoDetails()
        Dim lblnRetrieveScript As Boolean = False
        If InstrumentName.Trim.Length = 0 OrElse Symbol.Trim.Length = 0 OrElse ExpiryDate.Trim.Length = 0 Then
            lblnRetrieveScript = True
        End If
        ' And binds tighter than OrElse, so this passes when business logic and its ScriptDetails
        ' both exist, or when gobjUtilitySQLScript alone exists; in the second case a Nothing
        ' business logic would still fail on the EMS calls below.
        If (mobjBusinessLogic IsNot Nothing AndAlso mobjBusinessLogic.ScriptDetails IsNot Nothing OrElse gobjUtilitySQLScript IsNot Nothing) Then
            If Market.ToUpper = MKT_DERIVATIVE.ToUpper OrElse Market.ToUpper = MKT_CURRENCY.ToUpper OrElse _
                Market.ToUpper = MKT_COMMODITIES.ToUpper OrElse _
                Market.ToUpper = MKT_ITP.ToUpper OrElse _
                Market.ToUpper = MKT_SLB.ToUpper Then
                ' Cleared first so that a previous lookup is not reused when the new one finds
                ' nothing or Token is not positive; for markets outside the list ContractInfo is
                ' left as it was.
                ContractInfo = Nothing
                If Market.ToUpper = MKT_COMMODITIES.ToUpper OrElse Market.ToUpper = MKT_CURRENCY.ToUpper OrElse _
                    Market.ToUpper = MKT_DERIVATIVE.ToUpper OrElse Market.ToUpper = MKT_SLB.ToUpper OrElse _
                    Market.ToUpper = MKT_ITP.ToUpper Then
                    If lblnRetrieveScript Then
                        ' With a blank key field and Token 0 or less, no lookup happens and
                        ' ContractInfo stays Nothing, so the fields below keep their entered
                        ' values.
                        If Token > 0 Then
                            If gblnLDBSelf OrElse gblnLDBAll Then
                                ContractInfo = gobjUtilitySQLScript.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Exchange)), Token, Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Market.Trim)))
                            Else
                                ContractInfo = mobjBusinessLogic.ScriptDetails.GetScript(Integer.Parse(mobjBusinessLogic.EMS.GetExchangeId(Exchange)), Token, Integer.Parse(mobjBusinessLogic.EMS.GetMarketId(Market.Trim)))
                            End If
                        End If
                    Else
                        If gblnLDBSelf OrElse gblnLDBAll Then
                            ' Expiry is converted to its long form and strike to its actual value
                            ' for the market before the lookup, because the store is keyed on
                            ' those forms, not on the display strings the user typed.
                            ContractInfo = gobjUtilitySQLScript.GetScript(CInt(mobjBusinessLogic.EMS.GetExchangeId(Exchange)), CInt(mobjBusinessLogic.EMS.GetMarketId(Market.Trim)), Symbol, InstrumentName, gobjUtilitySQLScript.GetLongExpiryDateForScript(CInt(mobjBusinessLogic.EMS.GetExchangeId(Exchange)), ExpiryDate, mobjBusinessLogic.EMS.GetMarketId(Market)), UtilitiesHelper.UtilityScript.GetActualStrikePrice(StrikePrice, mobjBusinessLogic.EMS.GetMarketId(Market)), OptionType)
                        Else
                            ContractInfo = mobjBusinessLogic.ScriptDetails.GetScript(CInt(mobjBusinessLogic.EMS.GetExchangeId(Exchange)), CInt(mobjBusinessLogic.EMS.GetMarketId(Market.Trim)), Symbol, InstrumentName, mobjBusinessLogic.ScriptDetails.GetLongExpiryDateForScript(CInt(mobjBusinessLogic.EMS.GetExchangeId(Exchange)), ExpiryDate, mobjBusinessLogic.EMS.GetMarketId(Market)), UtilitiesHelper.UtilityScript.GetActualStrikePrice(StrikePrice, mobjBusinessLogic.EMS.GetMarketId(Market)), OptionType)
                        End If
                    End If
                End If
            End If
        End If
        ' Copies the display forms of expiry and strike back so that the order shows the
        ' contract's canonical values, and replaces Token with the contract Id.
        If ContractInfo IsNot Nothing Then
            InstrumentName = ContractInfo.InstrumentName
            Symbol = ContractInfo.Symbol
            Name = ContractInfo.Name
            ExpiryDate = ContractInfo.DisplayExpiryDate
            StrikePrice = ContractInfo.DisplayStrikePrice
            OptionType = ContractInfo.OptionType
            Token = ContractInfo.Id
            DecimalLocator = ContractInfo.DecimalLocator
        End If
    End Sub

    ''' <summary>
    ''' Slot indexes shared by GetNames and GetValues, so each name and its value sit at the same
    ''' position in the two arrays. ValidateOrder also returns these numbers to say which input
    ''' failed. FillOrKill (41) lies beyond NO_OF_PARAMETERS.
    ''' </summary>
    Public Enum FNOBuySellParameters
        Token = 0
        NseToken = 1
        Destination = 2
        Market = 3
        InstrumentType = 4
        Symbol = 5
        ExpiryDate = 6
        StrikePrice = 7
        OptionType = 8
        Volume = 9
        Price = 10
        TriggerPrice = 11
        GoodTillDate = 12
        VolumeRemaining = 13
        BuySellIndicator = 14
        UserId = 15
        LoginId = 16
        BackOfficeId = 17
        GoodTillCancel = 18
        IOC = 19
        ProClientIndicator = 20
        ParticipantCode = 21
        TransactionCode = 22
        OrderId = 23
        OrderNumber = 24
        Source = 25
        RowState = 26
        OrderType = 27
        ClientType = 28
        Settlor = 29
        DisclosedVolume = 30
        UserRemarks = 31
        Name = 32
        Reason = 33
        Series = 34
        ExcelFlag = 35
        SolicitorPeriod = 36
        BseToken = 37
        Delivery = 38
        BlockDeal = 39
        CompititorPeriod = 40
        FillOrKill = 41
    End Enum

    ''' <summary>
    ''' Checks the order field by field and stops at the first failure, setting pstrError to a
    ''' message and pintPropertyId to the FNOBuySellParameters slot of the offending field (90 for
    ''' the order-value limit). Any exception inside the checks is logged and yields False. In that
    ''' case pstrError and pintPropertyId may be left unchanged. Some checks write back normalized
    ''' values, so the order can change even when validation fails later.
    ''' </summary>
    Public Function ValidateOrder(ByRef pstrError As String, _
                                  Optional ByRef pintPropertyId As Integer = 0, _
                                  Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False, _
                                  Optional ByVal pblnAllowValueAboveMaxValue As Boolean = False, _
                                  Optional ByVal pblncheckProtPercn As Boolean = True) As Boolean

        Dim objContract As ContractBase = Nothing
        ' Minimum disclosed-quantity percentage; reassigned further down per exchange and market
        ' before it is used.
        Dim dblRoundLot As Double = 10.0
        Dim objLotQty, objRoundLoyQty As Decimal
        Dim objQty As Long
        Dim lngMKTVAL As Long
        Dim lngDaysToExpiry As Long
        Dim lstrResult As String
        ' The exchange and market ids are computed before the Try block, so a failure in these
        ' lookups reaches the caller instead of being logged.
        Dim intExchange As Integer = CInt(gobjUtilityEMS.GetExchangeId(Exchange))
        Dim intMarket As Integer = CInt(gobjUtilityEMS.GetMarketId(Market))

        Try
            If Exchange = "" Then
                lstrResult = "Please select a valid Exchange"
                pstrError = lstrResult
                pintPropertyId = FNOBuySellParameters.Destination
                Return False
            End If

            ' The contract lookup runs only for these markets; for others objContract stays
            ' Nothing, and every later check that needs the contract is skipped.
            If intMarket = MKT_DERIVATIVE_VALUE OrElse intMarket = MKT_CURRENCY_VALUE OrElse intMarket = MKT_COMMODITIES_VALUE OrElse _
                intMarket = MKT_ITP_VALUE OrElse intMarket = MKT_SLB_VALUE Then
                If gblnLDBSelf OrElse gblnLDBAll Then
                    objContract = gobjUtilitySQLScript.GetScript(intExchange, intMarket, Symbol, InstrumentName, gobjUtilitySQLScript.GetLongExpiryDateForScript(intExchange, ExpiryDate, CStr(intMarket)), UtilitiesHelper.UtilityScript.GetActualStrikePrice(StrikePrice, intMarket), OptionType)
                Else
                    objContract = gobjUtilityScript.GetScript(intExchange, intMarket, Symbol, InstrumentName, mobjBusinessLogic.ScriptDetails.GetLongExpiryDateForScript(intExchange, ExpiryDate, CStr(intMarket)), UtilitiesHelper.UtilityScript.GetActualStrikePrice(StrikePrice, intMarket), OptionType)
                End If
                ' Logs each lookup key separately so that a failed match can be traced to the
                ' field that did not resolve.
                If objContract Is Nothing Then
                    lstrResult = "Contract not found"
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.Symbol
                    Logger.WriteLog("Error :" & lstrResult)
                    Logger.WriteLog("Exchange : -" & intExchange)
                    Logger.WriteLog("Market : -" & mobjBusinessLogic.EMS.GetMarketId(Market.Trim))
                    Logger.WriteLog("Symbol : -" & Symbol)
                    Logger.WriteLog("InstrumentName : -" & InstrumentName)
                    Logger.WriteLog("Expiry Date : -" & ExpiryDate)
                    Logger.WriteLog("Strike Price : -" & StrikePrice)
                    Logger.WriteLog("Option Type  : -" & OptionType)
                    Return False
                End If
                ' For the USE and BSE exchanges outside currency, contracts whose token is
                ' 10000000 or higher are refused outright.
                If intMarket <> MKT_CURRENCY_VALUE AndAlso (intExchange = EX_USE_VALUE OrElse intExchange = EX_BSE_VALUE) Then
                    If objContract.Token >= 10000000 Then
                        lstrResult = "Order Entry Not Allowed For The Scrip"
                        pstrError = lstrResult
                        pintPropertyId = FNOBuySellParameters.Symbol
                        Return False
                    End If
                End If
            End If
            ' For non-NSE good-till-days orders, the day count is checked by ValidateVolume with
            ' an upper bound of 100 and a lower bound of -1; anything other than "Success" is
            ' returned as the error.
            If intExchange <> EX_NSE_VALUE AndAlso GoodTillCancel.Trim.ToUpper = GOOD_TILL_DAYS.ToUpper Then
                lstrResult = ValidateVolume(GoodTillDate, 100, -1, , True)
                If lstrResult.Trim.ToUpper <> "Success".ToUpper Then
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.GoodTillDate
                    Return False
                End If
            End If
            ' For these exchanges, a blank retention or good-till-cancel needs no further input.
            ' Good-till-days must pass ValidateGTD (at most 7 days), and good-till-date needs a
            ' positive GoodTillDate.
            If intExchange = EX_NCDEX_VALUE OrElse intExchange = EX_NMCE_VALUE OrElse _
                intExchange = EX_BSE_VALUE OrElse intExchange = EX_USE_VALUE Then
                If GoodTillCancel.Trim.ToUpper = "" Then
                Else
                    If GoodTillCancel.Trim.ToUpper = GOOD_TILL_CANCEL.ToUpper Then
                    ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_DAYS.ToUpper Then
                        lstrResult = ValidateGTD(GoodTillDate)
                        If lstrResult.Trim <> "" Then
                            pstrError = lstrResult
                            pintPropertyId = FNOBuySellParameters.GoodTillDate
                            Return False
                        End If
                    ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_DATE.ToUpper Then
                        If GoodTillDate > 0 Then
                        Else
                            lstrResult = " Validate Good Till Date"
                            pstrError = lstrResult
                            pintPropertyId = FNOBuySellParameters.GoodTillDate
                            Return False
                        End If
                    End If
                End If
            End If
            'Contract Expiry Validation
            If objContract IsNot Nothing Then
                ' Epoch used to turn today into seconds so it can be compared with the contract
                ' expiry; INDIAINX and DGCX contracts count from a different epoch than the
                ' others.
                Dim strCurrentDate As String = "1980-01-01"
                If intExchange = EX_INDIAINX_VALUE OrElse intExchange = EX_DGCX_VALUE Then
                    strCurrentDate = "1970-01-01"
                End If
                lngMKTVAL = DateDiff(DateInterval.Second, CDate(strCurrentDate), Today)
                Dim objFinalExpiry As Long
                ' Rounds expiry seconds to a whole day and steps back one day if rounding went up.
                ' For example, 150000 gives 150000/86400 = 1.74, which rounds to 2, so 172800 is
                ' larger than 150000 and becomes 86400. Likewise 100000 rounds to 1 and stays at
                ' 86400. The result is the start of the expiry day.
                objFinalExpiry = CLng(objContract.ExpiryDate / 86400)
                objFinalExpiry = objFinalExpiry * 86400
                If objFinalExpiry > objContract.ExpiryDate Then
                    objFinalExpiry = objFinalExpiry - 86400
                End If
                If objFinalExpiry - lngMKTVAL < 0 Then
                Else
                    If intExchange <> EX_NSE_VALUE AndAlso GoodTillCancel.Trim.ToUpper = GOOD_TILL_DAYS.ToUpper Then
                        If GoodTillDate.Trim.Length > 0 Then
                            objFinalExpiry = objFinalExpiry + 86400
                            If CLng(GoodTillDate.Trim) > 0 Then
                                If (CLng(GoodTillDate.Trim) * 86400 + lngMKTVAL) > objFinalExpiry Then
                                End If
                                lngDaysToExpiry = CLng((objFinalExpiry - lngMKTVAL) / 86400)
                                If lngDaysToExpiry <= 7 Then
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Quantity must be a whole number between 1 and 9999999999 by ValidateVolume; its
            ' message is prefixed with "Quantity : " so the user sees which field failed.
            lstrResult = ValidateVolume(Volume, 9999999999, 1, , False)
            If lstrResult.Trim.ToUpper <> "Success".ToUpper Then
                pstrError = "Quantity : " & lstrResult
                pintPropertyId = FNOBuySellParameters.Volume
                Return False
            End If
            ' Global maximum and minimum order quantities apply only when they hold numbers.
            ' pblnAllowQtyAboveMaxQty lifts both the maximum and the minimum check.
            If IsNumeric(gstrMaxOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty Then
                If CLng(gstrMaxOrderQuantity) < Long.Parse(Volume) Then
                    lstrResult = "The quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.Volume
                    Return False
                End If
            End If
            If IsNumeric(gstrMinOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty Then
                If CLng(gstrMinOrderQuantity) > Long.Parse(Volume) Then
                    lstrResult = "The quantity entered is less than the Minimum Quantity " & gstrMinOrderQuantity & " set."
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.Volume
                    Return False
                End If
            End If
            'Changes for disclosed qty
            If IsNumeric(gstrMaxOrderQuantity) AndAlso Not pblnAllowQtyAboveMaxQty Then
                ' Writes 0 into a blank disclosed quantity so that the Long.Parse calls below and
                ' in later checks do not fail; this assignment stays on the order.
                If DisclosedVolume.Trim.Length = 0 Then
                    DisclosedVolume = 0
                End If
                If CLng(gstrMaxOrderQuantity) < Long.Parse(DisclosedVolume) Then
                    lstrResult = "The Disclosed quantity entered is more than the Maximum Quantity " & gstrMaxOrderQuantity & " set."
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.DisclosedVolume
                    Return False
                End If
            End If
            ' Disclosed quantity may equal but not exceed the order quantity, e.g. 600 disclosed
            ' against 500 ordered fails.
            If DisclosedVolume.Trim.Length > 0 AndAlso Volume.Trim.Length > 0 Then
                If Long.Parse(DisclosedVolume) > Long.Parse(Volume) Then
                    pstrError = "The Disclosed quantity cannot be greater than the actual quantity."
                    pintPropertyId = FNOBuySellParameters.DisclosedVolume
                    Return False
                End If
            End If
            ' Outside INDIAINX, DGCX, USE and the currency market, a positive disclosed quantity
            ' must be a whole number of board lots. For example, 75 against a lot of 50 leaves 25
            ' and fails, while 100 passes.
            If intExchange <> EX_INDIAINX_VALUE AndAlso intExchange <> EX_DGCX_VALUE AndAlso intExchange <> EX_USE_VALUE AndAlso intMarket <> MKT_CURRENCY_VALUE Then
                If DisclosedVolume.Trim.Length > 0 AndAlso Long.Parse(DisclosedVolume) > 0 Then
                    If objContract IsNot Nothing Then
                        If Long.Parse(DisclosedVolume) Mod Long.Parse(CStr(objContract.BoardLotQuantity)) <> 0 Then
                            lstrResult = "Please enter a valid Disclosed Qty which is multiple of " & objContract.BoardLotQuantity
                            pstrError = lstrResult
                            pintPropertyId = FNOBuySellParameters.DisclosedVolume
                            Return False
                        End If
                    End If
                End If
            End If
            ' Sets the minimum disclosed share: 25% for DGCX commodities, 20% for INDIAINX
            ' currency and 10% elsewhere.
            If intMarket = MKT_COMMODITIES_VALUE AndAlso intExchange = EX_DGCX_VALUE Then
                dblRoundLot = 25
            ElseIf intMarket = MKT_CURRENCY_VALUE AndAlso intExchange = EX_INDIAINX_VALUE Then
                dblRoundLot = 20
            Else
                dblRoundLot = 10
            End If
            ' Outside BSE, a positive disclosed quantity must be at least that share of the order
            ' quantity. With Volume 500 and 10%, the floor is 50, so 40 fails and 50 passes.
            If intExchange <> EX_BSE_VALUE Then
                If (DisclosedVolume.Trim.Length > 0 AndAlso Long.Parse(DisclosedVolume) > 0) Then
                    If Double.Parse(DisclosedVolume) < (Double.Parse(Volume) * (dblRoundLot / 100)) Then
                        lstrResult = "Please enter a valid Disclosed Qty which is atleast " & dblRoundLot & "% of Qty " & Volume & ". "
                        pstrError = lstrResult
                        pintPropertyId = FNOBuySellParameters.DisclosedVolume
                        Return False
                    End If
                End If
            End If

            ' Currency, ITP and commodities with a DecimalLocator above MKT_DERIVATIVE_VALUE allow
            ' four decimals in the price; other markets use ValidatePrice's default precision.
            If intMarket = MKT_CURRENCY_VALUE OrElse (intMarket = MKT_COMMODITIES_VALUE AndAlso DecimalLocator > MKT_DERIVATIVE_VALUE) OrElse intMarket = MKT_ITP_VALUE Then
                lstrResult = ValidatePrice(Price, 9999999999.0, -9999999999.0, 4, False)
            Else
                lstrResult = ValidatePrice(Price, 9999999999.0, -9999999999.0)
            End If
            If lstrResult.Trim.ToUpper <> "Success".ToUpper Then
                pstrError = lstrResult
                pintPropertyId = FNOBuySellParameters.Price
                Return False
            End If
            ' Truncate the Price if Exchange BSE
            Dim lstrTemp As String = Price
            Dim ldblTemp As Double = 0
            If intExchange = EX_BSE_VALUE.ToUpper Then
                If IsNumeric(lstrTemp) Then
                    ldblTemp = Convert.ToDouble(lstrTemp)
                    ' Cuts BSE prices to four decimals and stores the result back into Price, so
                    ' later checks and the sent order use the truncated value.
                    lstrTemp = frmMDI.TruncateNumber(CDbl(lstrTemp), 4)
                End If
                Price = lstrTemp
            End If
            ' Protection-percentage check for exchanges other than INDIAINX and markets other than
            ' derivative and currency, and only for positive prices. The contract's own default
            ' percentage is used when the contract carries default settings; otherwise the global
            ' default is used only when gblnUseDefaultProtectionPercentage is set.
            If pblncheckProtPercn Then
                If ExchangeID <> EX_INDIAINX_VALUE AndAlso MarketID <> MKT_DERIVATIVE_VALUE _
                    AndAlso MarketID <> MKT_CURRENCY_VALUE Then
                    If IsNumeric(Price) AndAlso CDbl(Price) > 0 Then
                        If objContract.IsDefaultOrdSettings Then
                            If IsNumeric(objContract.defaultProtPer) Then
                                If Not validateForProtPercentage(CDbl(objContract.defaultProtPer), pstrError) Then
                                    pintPropertyId = FNOBuySellParameters.Price
                                    Return False
                                End If
                            End If
                        Else
                            If gblnUseDefaultProtectionPercentage Then
                                If Not validateForProtPercentage(glngDefaultProtectionPercentage, pstrError) Then
                                    pintPropertyId = FNOBuySellParameters.Price
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Order value is compared with gstrMaxOrderValue, which the message shows divided by
            ' 100. The price is scaled by ShiftDecimalInText with 2 places (4 for commodities) and
            ' then multiplied by Volume; INDIAINX commodities also multiply by the board lot and
            ' divide by 100.
            If IsNumeric(gstrMaxOrderValue) Then
                If intMarket = MKT_COMMODITIES_VALUE Then
                    If intExchange = EX_INDIAINX_VALUE Then
                        objQty = CLng((Long.Parse(ShiftDecimalInText(Price, 4)) * Long.Parse(Volume) * objContract.BoardLotQuantity) / 100)
                    Else
                        objQty = Long.Parse(ShiftDecimalInText(Price, 4)) * Long.Parse(Volume)
                    End If
                Else
                    objQty = Long.Parse(ShiftDecimalInText(Price, 2)) * Long.Parse(Volume)
                End If

                ' The limit only blocks when pblnAllowValueAboveMaxValue is False. 90 is reported
                ' as the property id because order value has no slot of its own.
                If CLng(gstrMaxOrderValue) < objQty Then
                    If Not pblnAllowValueAboveMaxValue Then
                        lstrResult = "The value entered is more than the Maximum Value " & Format(CLng(gstrMaxOrderValue) / 100, "###0.00") & " set."
                        pstrError = lstrResult
                        pintPropertyId = 90
                        Return False
                    End If
                End If
            End If

            ' For these exchanges, a positive price must sit on the contract's tick grid. Currency
            ' prices are scaled with 7 places and other prices with 4 before the Mod against
            ' TickSize, which is why the messages divide TickSize by 10000000 or 10000.
            If objContract IsNot Nothing Then
                If intExchange = EX_NSE_VALUE OrElse intExchange = EX_NCDEX_VALUE OrElse _
                    intExchange = EX_NMCE_VALUE OrElse intExchange = EX_USE_VALUE OrElse _
                    intExchange = EX_BSE_VALUE Then
                    If Price.Length > 0 AndAlso CDbl(Price.Trim) > 0 Then
                        If intMarket = MKT_CURRENCY_VALUE Then
                            If CLng(ShiftDecimalInText(Price, 7)) Mod objContract.TickSize <> 0 Then
                                lstrResult = "Please enter a valid Price which is a multiple of " & objContract.TickSize / 10000000 & " Rupees "
                                pstrError = lstrResult
                                pintPropertyId = FNOBuySellParameters.Price
                                Return False
                            End If
                        Else
                            If (CLng(ShiftDecimalInText(Price, 4)) Mod objContract.TickSize) / (10000) <> 0 Then
                                lstrResult = "Please enter a valid Price which is a multiple of " & objContract.TickSize / 10000 & " Cents"
                                pstrError = lstrResult
                                pintPropertyId = FNOBuySellParameters.Price
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
            ' Trigger price for NMCE is limited to the range 0 to 99.9 with four decimals; other
            ' exchanges accept the wide range with four decimals.
            If intExchange = EX_NMCE_VALUE Then
                lstrResult = ValidatePrice(TriggerPrice, 99.9, 0, 4)
            ElseIf intMarket = MKT_CURRENCY_VALUE OrElse DecimalLocator > MKT_DERIVATIVE_VALUE Then
                lstrResult = ValidatePrice(TriggerPrice, 9999999999.0, -9999999999.0, 4)
            Else
                lstrResult = ValidatePrice(TriggerPrice, 9999999999.0, -9999999999.0, 4)
            End If
            If lstrResult.Trim.ToUpper <> "Success".ToUpper Then
                pstrError = lstrResult
                pintPropertyId = FNOBuySellParameters.TriggerPrice
                Return False
            End If

            ' Truncate the Price if Exchange BSE
            lstrTemp = TriggerPrice
            ldblTemp = 0
            If intExchange = EX_BSE_VALUE.ToUpper Then
                If IsNumeric(lstrTemp) Then
                    ldblTemp = Convert.ToDouble(lstrTemp)
                    lstrTemp = frmMDI.TruncateNumber(CDbl(lstrTemp), 4)
                End If
                TriggerPrice = lstrTemp
            End If

            ' Both stop-loss order types need a non-zero trigger price.
            If OrderType = ORDER_TYPE_STOPLOSS_NONCONV_VALUE OrElse OrderType = ORDER_TYPE_SL_VALUE Then
                If TriggerPrice.Length = 0 OrElse CDbl(TriggerPrice.Trim) = 0 Then
                    lstrResult = "Please enter TriggerPrice for StopLoss order."
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.TriggerPrice
                    Return False
                End If
            End If
            ' For non-stop-loss orders with price 0, the trigger field is read as a protection
            ' percentage, so values above 100 are rejected; for example, a trigger of 150 fails.
            If OrderType <> ORDER_TYPE_SL_VALUE AndAlso CDbl(Price) = 0 Then
                If (TriggerPrice.Length > 0 AndAlso CDbl(TriggerPrice) > 100) Then
                    lstrResult = "Please enter valid Protection percentage."
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.TriggerPrice
                    Return False
                End If
            End If
            ' Both prices are scaled by 100 into Long before comparing. A buy trigger must not
            ' exceed the price and a sell trigger must not be below it. For example, a buy at
            ' 100.00 with trigger 101.00 gives 10100 > 10000 and fails. A positive trigger with an
            ' empty price is also rejected.
            If intExchange <> EX_NMCE_VALUE AndAlso intExchange <> EX_INDIAINX_VALUE AndAlso intExchange <> EX_USE_VALUE Then
                If TriggerPrice.Length > 0 Then
                    Dim lngTriProtPer As Long = CDbl(TriggerPrice) * 100
                    If lngTriProtPer > 0 Then
                        If Price.Length > 0 Then
                            Dim lngPriProtPer As Long = CDbl(Price) * 100
                            If lngPriProtPer <> 0 Then
                                If BuySellIndicator.ToUpper = BUY.ToUpper Then
                                    If lngTriProtPer > lngPriProtPer Then
                                        lstrResult = "The Trigger Price should be less than the Price."
                                        pstrError = lstrResult
                                        pintPropertyId = FNOBuySellParameters.TriggerPrice
                                        Return False
                                    End If
                                Else
                                    If lngTriProtPer < lngPriProtPer Then
                                        lstrResult = "The Trigger Price should be greater than the Price."
                                        pstrError = lstrResult
                                        pintPropertyId = FNOBuySellParameters.TriggerPrice
                                        Return False
                                    End If
                                End If
                            End If
                        Else
                            lstrResult = "Please enter a valid Price and Trigger Price"
                            pstrError = lstrResult
                            pintPropertyId = FNOBuySellParameters.Price
                            Return False
                        End If
                    End If
                End If
            End If
            ' Trigger tick check; its exchange list differs from the price tick check above
            ' (INDIAINX here, BSE not), and currency again scales with 7 places.
            If objContract IsNot Nothing Then
                If intExchange = EX_NSE_VALUE OrElse intExchange = EX_NCDEX_VALUE OrElse _
                    intExchange = EX_NMCE_VALUE OrElse intExchange = EX_INDIAINX_VALUE OrElse _
                    intExchange = EX_USE_VALUE Then
                    If TriggerPrice.Length > 0 Then
                        If intMarket = MKT_CURRENCY_VALUE Then
                            If CLng(ShiftDecimalInText(TriggerPrice, 7)) Mod objContract.TickSize <> 0 Then
                                lstrResult = "Please enter a valid Trigger Price which is a multiple of " & objContract.TickSize / 10000000 & " Rupees "
                                pstrError = lstrResult
                                pintPropertyId = FNOBuySellParameters.TriggerPrice
                                Return False
                            End If
                        Else
                            If CLng(ShiftDecimalInText(TriggerPrice, 4)) Mod objContract.TickSize <> 0 Then
                                lstrResult = "Please enter a valid Trigger Price which is a multiple of " & objContract.TickSize / 100 & " paise"
                                pstrError = lstrResult
                                pintPropertyId = FNOBuySellParameters.TriggerPrice
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
            ' Order quantity must be a whole number of board lots outside INDIAINX, DGCX, USE and
            ' currency; with lot 25, 130 leaves 5 and fails. Decimal is used so fractional input
            ' is caught by Mod as well.
            If intExchange <> EX_INDIAINX_VALUE AndAlso intExchange <> EX_DGCX_VALUE AndAlso intExchange <> EX_USE_VALUE AndAlso intMarket <> MKT_CURRENCY_VALUE Then
                If objContract IsNot Nothing Then
                    objRoundLoyQty = CDec(Volume)
                    objLotQty = CDec(objContract.BoardLotQuantity)
                    If (objRoundLoyQty Mod objLotQty <> 0) Then
                        lstrResult = "Please enter a valid Qty which is multiple of " & objLotQty
                        pstrError = lstrResult
                        pintPropertyId = FNOBuySellParameters.Volume
                        Return False
                    End If

                End If
            End If
            'Added BackOfficeId Validation
            If BackOfficeId.Trim.Length = 0 Then
                lstrResult = "Please enter a BackOfficeId"
                pstrError = lstrResult
                pintPropertyId = FNOBuySellParameters.BackOfficeId
                Return False
            End If

            ' When gblnDisallowOrderEntryForSelfFOR_C_OR_T is set, a non-pro order whose back
            ' office id equals the logged-in user id (case-insensitive) is refused.
            If gblnDisallowOrderEntryForSelfFOR_C_OR_T AndAlso gobjUtilityLoginDetails.UserLoginId.Trim.ToUpper = BackOfficeId.Trim.ToUpper AndAlso ProClientIndicator <> True Then
                lstrResult = "Order entry for self not allowed."
                pstrError = lstrResult
                pintPropertyId = FNOBuySellParameters.BackOfficeId
                Return False
            End If

            ' Block deals must name the NLT broker.
            If BlockDeal = True Then
                If String.IsNullOrEmpty(NLTBrokerID) Then
                    lstrResult = "Please enter Broker id for NLT"
                    pstrError = lstrResult
                    pintPropertyId = FNOBuySellParameters.BlockDeal
                    Return False
                End If
            End If

        Catch ex As Exception
            Logger.WriteLog("Error in Derivative Validate Order." & ex.Message.ToString())
            Logger.WriteLog("Error in Derivative Validate Order." & ex.StackTrace.ToString())
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Checks the entered price against the live last traded price widened by plngProtper percent.
    ''' With an LTP of 200 and 5%, the band is 10: a buy at 210 or more fails and a sell at 190 or
    ''' less fails. The message is written to pstrError only on failure.
    ''' </summary>
    Public Function validateForProtPercentage(ByVal plngProtper As Double, ByRef pstrError As String) As Boolean
        Dim lblnValidStatus As Boolean = True
        ' The LTP is read from the main form for this token, exchange, market and leg, so the
        ' result depends on live market data at call time.
        Dim dblLiveLTP As Double = gfrmMDIMain.getLTPForProtectionPercn(Token, Exchange, Market, MWLegID)
        Dim lngTotalPcnValue As Double = 0
        ' With no LTP available (0), there is no reference price, so the order passes.
        If dblLiveLTP > 0 Then
            lngTotalPcnValue = (dblLiveLTP / 100) * plngProtper
        Else
            Return lblnValidStatus
        End If
        If BuySellIndicator = BUY Then
            If Price >= dblLiveLTP + lngTotalPcnValue Then
                pstrError = "Buy Price is greater than set limit of prot %"
                lblnValidStatus = False
            End If
        Else
            If Price <= dblLiveLTP - lngTotalPcnValue Then
                pstrError = "Sell Price is less than set limit of prot %"
                lblnValidStatus = False
            End If
        End If
        Return lblnValidStatus
    End Function

    ''' <summary>
    ''' Runs one step of the order entry state machine per call and returns whether that step
    ''' succeeded. The first call validates and may stop there (see CONTROL_ON_ORDER_ENTRY). A later
    ''' call checks the transaction password and sends by add or edit. pblnAutoQuoteOrder skips
    ''' validation and leaves the state at SendForConfirmation so that the same instance can send
    ''' again.
    ''' </summary>
    Public Function SaveOrder(Optional ByRef pstrReturnMessage As String = "", _
                              Optional ByRef pintPropertyId As Integer = 0, _
                              Optional ByVal pblnAllowQtyAboveMaxQty As Boolean = False, _
                              Optional ByVal pblnAllowValueAboveMaxValue As Boolean = False, _
                              Optional ByVal pblnCheckProtPer As Boolean = True, _
                              Optional ByVal pblnAutoQuoteOrder As Boolean = False) As Boolean

        Dim lblnValidateOrder As Boolean
        Dim lblnAddOrEditOrder As Boolean = False
        Dim lstrError As String = Nothing

        ' Auto-quote orders bypass validation entirely by starting from the send state.
        If (pblnAutoQuoteOrder) Then
            mintOrderEntryState = ORDER_ENTRY_STATE.SendForConfirmation
        End If

        If mintOrderEntryState = ORDER_ENTRY_STATE.ValidationRequired Then
            lblnValidateOrder = ValidateOrder(lstrError, pintPropertyId, pblnAllowQtyAboveMaxQty, pblnAllowValueAboveMaxValue, pblnCheckProtPer)
            If Not lblnValidateOrder Then
                pstrReturnMessage = lstrError
                Return False
            Else
                If Not pblnAutoQuoteOrder Then
                    mintOrderEntryState = ORDER_ENTRY_STATE.SendForConfirmation
                    ' Returns after validation only, leaving the state at SendForConfirmation so
                    ' the next call sends. This happens for a second-key confirmation, for
                    ' CONTROL_ON_ORDER_ENTRY or for bulk orders.
                    If gstrOrderKey2 <> "" OrElse CONTROL_ON_ORDER_ENTRY OrElse UsedForBulkOrders Then
                        Return True
                    End If

                End If
            End If
        End If

        ' A failed transaction password check returns False without changing the state, so a retry
        ' goes straight to sending.
        Dim lblnIsConnected As Boolean = ValidateTransactionPwd()
        If Not lblnIsConnected Then
            Return False
        End If

        ' Once the state is OrderEntered, nothing is sent and the function falls through to
        ' return False, because no validation ran in this call. An order the socket took in
        ' this call returns True.
        If mintOrderEntryState = ORDER_ENTRY_STATE.SendForConfirmation AndAlso (Mode = MODES.Add OrElse Mode = MODES.Edit OrElse Mode = MODES.Arbitrage) Then
            If Mode = MODES.Add OrElse Mode = MODES.Arbitrage Then

                ' The socket path is tried only when the interactive socket exists, gblnOrdOverTCP
                ' is set and the socket is connected, and only for BSE and INDIAINX in these
                ' markets; SetValuesForOrderDtls returns False when the socket send did not
                ' happen.
                If (Not gobjInteractiveSocket Is Nothing) AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then
                    If (ExchangeID = EX_BSE_VALUE OrElse ExchangeID = EX_INDIAINX_VALUE) AndAlso (MarketID = MKT_DERIVATIVE_VALUE OrElse MarketID = MKT_CURRENCY_VALUE OrElse MarketID = MKT_COMMODITIES_VALUE) Then
                        lblnAddOrEditOrder = SetValuesForOrderDtls()
                        If Not pblnAutoQuoteOrder Then
                            mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                        End If
                    End If

                End If

                ' Falls back to HTTP when the socket path did not run or failed. The choice
                ' between the interactive server and the main server follows
                ' gblnSendOrderOverInteractiveIP, and replies arrive through
                ' mobjMessageArrivedDelegate.
                If Not lblnAddOrEditOrder Then

                    If gblnSendOrderOverInteractiveIP Then
                        GetDataFromInteractiveServer(OrderConstants.URL_ADD_ORDER, GetNames(), GetValues(), False, mobjMessageArrivedDelegate)
                    Else
                        GetDataFromServer(OrderConstants.URL_ADD_ORDER, GetNames(), GetValues(), , mobjMessageArrivedDelegate)
                    End If
                End If

            ElseIf Mode = MODES.Edit Then

                ' Edit allows the socket path only for derivative and currency markets, unlike
                ' add, which also includes commodities; here the state moves to OrderEntered even
                ' for auto-quote orders.
                If (Not gobjInteractiveSocket Is Nothing) AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then
                    If (ExchangeID = EX_BSE_VALUE OrElse ExchangeID = EX_INDIAINX_VALUE) AndAlso (MarketID = MKT_DERIVATIVE_VALUE OrElse MarketID = MKT_CURRENCY_VALUE) Then
                        lblnAddOrEditOrder = SetValuesForOrderDtls()
                        mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                    End If
                End If

                If Not lblnAddOrEditOrder Then
                    If gblnSendOrderOverInteractiveIP Then
                        GetDataFromInteractiveServer(OrderConstants.URL_EDIT_ORDER, GetNames(), GetValues(), , mobjMessageArrivedDelegate)
                    Else
                        GetDataFromServer(OrderConstants.URL_EDIT_ORDER, GetNames(), GetValues(), , mobjMessageArrivedDelegate)
                    End If

                End If

            ElseIf Mode = MODES.Arbitrage Then
                Return True
            End If
            ' The HTTP path reports success as soon as the request has been issued, before any
            ' reply; the optional OrderSent carries the locally built message from GetFakeMessage,
            ' with "1" for a trimmed "BUY" indicator and "2" otherwise.
            If Not lblnAddOrEditOrder AndAlso (Mode = MODES.Add OrElse Mode = MODES.Arbitrage OrElse Mode = MODES.Edit) Then
                If gblnShowOrderSent Then
                    If BuySellIndicator.Trim.ToUpper = "BUY" Then
                        RaiseEvent OrderSent(GetFakeMessage(), CStr(1))
                    Else
                        RaiseEvent OrderSent(GetFakeMessage(), CStr(2))
                    End If
                End If
                If Not pblnAutoQuoteOrder Then
                    mintOrderEntryState = ORDER_ENTRY_STATE.OrderEntered
                End If

                Return True
            End If
        End If
        Return lblnValidateOrder OrElse lblnAddOrEditOrder
    End Function

    ''' <summary>
    ''' Parses the HTTP reply with RecordHelper, where field (0,0) is the status flag and field
    ''' (0,1) the text shown to the user.
    ''' </summary>
    Private Sub OrderResponseArrived(ByVal pstrResponse As String)
        Dim lobjRecord As New RecordHelper(pstrResponse)
        ' Only non-success replies raise OrderSent, and they carry the server's text. Text
        ' containing "BUY" anywhere, including at position 0, is reported with "1".
        If lobjRecord.getField(0, 0) <> SUCCESS_FLAG Then
            Dim lblnIsBuy As Boolean = (lobjRecord.getField(0, 1).Trim.ToUpper.IndexOf("BUY") >= 0)
            If lblnIsBuy Then
                RaiseEvent OrderSent(lobjRecord.getField(0, 1), CStr(1))
            Else
                RaiseEvent OrderSent(lobjRecord.getField(0, 1), CStr(2))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the socket message and sends it. The message starts with a fixed-width header made
    ''' from the padded fields, contract id, instrument, symbol, expiry, strike and option type. It
    ''' continues with a long pipe-delimited list of order fields and ends with the login key. It
    ''' returns True only after the socket send; a disconnected socket or any exception returns
    ''' False, which makes SaveOrder fall back to HTTP.
    ''' </summary>
    Private Function SetValuesForOrderDtls() As Boolean
        Try
            Dim objStringBuilder As New StringBuilder()

            Dim lstrDestExchangeId As String = gobjUtilityEMS.GetExchangeId(Destination).Trim
            Dim lstrExchangeID As String = gobjUtilityEMS.GetExchangeId(Exchange).Trim
            Dim lstrMarketID As String = gobjUtilityEMS.GetMarketId(Market).Trim
            Dim lstrSegmentID As String = gobjUtilityEMS.GetSegmentId(Segment).Trim
            ' Changes the series field of this instance for DGCX commodities; later messages from
            ' the same instance keep "*D".
            If lstrExchangeID = EX_DGCX_VALUE AndAlso lstrMarketID = MKT_COMMODITIES_VALUE Then
                mstrSeries = "*D"
            End If

            objStringBuilder.Append(mstrMsgCode)
            objStringBuilder.Append(mstrTblName)
            If Mode = MODES.Edit Then
                objStringBuilder.Append(mstrEditOrdercd)
            Else
                objStringBuilder.Append(mstrAddOrdercd)
            End If
            objStringBuilder.Append(mstrDirection)
            ' Uses ContractInfo directly, so SetScriptInfoDetails or another assignment must have
            ' set it; otherwise the exception is caught and the HTTP fallback is used.
            objStringBuilder.Append(appendBlankSpaces(ContractInfo.Id, 10))
            objStringBuilder.Append(mstrISINNo)
            objStringBuilder.Append(appendBlankSpaces(InstrumentName.Trim, 10))
            objStringBuilder.Append(appendBlankSpaces(Symbol.Trim, 20))
            objStringBuilder.Append(mstrSeries)
            Dim strExprDate As String
            Dim strStrikePrice As String
            ' Both branches take the expiry from ScriptDetails and differ only in the helper that
            ' converts the strike price.
            If gblnLDBAll OrElse gblnLDBSelf Then
                strExprDate = mobjBusinessLogic.ScriptDetails.GetLongExpiryDateForScript(lstrExchangeID, ExpiryDate, lstrMarketID)
                objStringBuilder.Append(appendBlankSpaces(strExprDate, 10))
                strStrikePrice = UtilitiesHelper.UtilityScritSql.GetActualStrikePrice(StrikePrice, lstrMarketID)
            Else
                strExprDate = mobjBusinessLogic.ScriptDetails.GetLongExpiryDateForScript(lstrExchangeID, ExpiryDate, lstrMarketID)
                objStringBuilder.Append(appendBlankSpaces(strExprDate, 10))
                strStrikePrice = UtilitiesHelper.UtilityScript.GetActualStrikePrice(StrikePrice, lstrMarketID)

            End If
            objStringBuilder.Append(appendBlankSpaces(strStrikePrice, 20))
            objStringBuilder.Append(appendBlankSpaces(OptionType.Trim, 10))
            objStringBuilder.Append(mstrMsgType)
            objStringBuilder.Append(lstrMarketID)
            objStringBuilder.Append(lstrSegmentID)
            objStringBuilder.Append(mstrFiller)
            ' Add orders repeat the destination exchange id in this position, while edits send the
            ' order's original Source.
            If Mode = MODES.Add Then
                objStringBuilder.Append(lstrDestExchangeId)
            Else
                objStringBuilder.Append(Source.Trim)
            End If

            objStringBuilder.Append(lstrDestExchangeId) '  nse_ebs    exchange code 
            objStringBuilder.Append(appendBlankSpaces(ContractInfo.Id, 10)) 'inter_tokn  internal token Zero for Index Trades and BookClosure 
            objStringBuilder.Append(mstrToken2)
            objStringBuilder.Append(mstrMsgOrgTime)
            objStringBuilder.Append(mstrPurpose)
            If Mode = MODES.Edit Then objStringBuilder.Append(OrderId & "|") Else objStringBuilder.Append("|")
            objStringBuilder.Append("0|") ' Flag settings for Usage orders
            objStringBuilder.Append("0|") 'FIFTH LIFE
            objStringBuilder.Append("|") ' reentry flag
            If Mode = MODES.Add Then objStringBuilder.Append("2000|") Else objStringBuilder.Append("2040|") ' Opcode 2040 for Edit order and 2000 for enter order
            objStringBuilder.Append("0|0|0|") 'Price for CTCL message,Max Change and User Number
            ' Pro add orders send 0 as the login id; other orders send UserId.
            If ProClientIndicator AndAlso Mode = MODES.Add Then
                objStringBuilder.Append("0|") 'Login ID
            Else
                objStringBuilder.Append(UserId & "|") 'Login ID
            End If
            ' INDIAINX and DGCX carry the participant code here; other exchanges always send "S".
            If lstrExchangeID = EX_INDIAINX_VALUE OrElse lstrExchangeID = EX_DGCX_VALUE Then
                objStringBuilder.Append(ParticipantCode & "|") 'ClearingIndicator
            Else
                objStringBuilder.Append("S|") 'Client Account Type
            End If
            objStringBuilder.Append("1|") 'Volume Disc Qty
            If Mode = MODES.Add Then
                objStringBuilder.Append("0|")
            Else
                objStringBuilder.Append(OrderNumber & "|")
            End If
            objStringBuilder.Append(OrderType & "|") 'Order Type
            If BuySellIndicator.ToUpper = BUY.ToUpper Then
                objStringBuilder.Append(BUY_VALUE & "|")
            Else
                objStringBuilder.Append(SELL_VALUE & "|")
            End If
            objStringBuilder.Append(Volume & "|")
            objStringBuilder.Append(VolumeRemaining & "|")
            objStringBuilder.Append(DisclosedVolume & "|0|")
            objStringBuilder.Append("0|0|")
            objStringBuilder.Append(Price & "|")
            If TriggerPrice.Length = 0 Then
                objStringBuilder.Append("0|")
            Else
                objStringBuilder.Append(TriggerPrice & "|")
            End If
            objStringBuilder.Append("0|")
            objStringBuilder.Append("0|0|0|")

            If Mode = MODES.Edit Then objStringBuilder.Append(OrderRemarks & "|") Else objStringBuilder.Append("0|") ' REmarks
            objStringBuilder.Append("0|0|") 'Sol order number and Sor order flag
            ' Pro orders go out under the fixed account "BROKER" instead of the client's back
            ' office id, matching GetValues.
            If ProClientIndicator Then
                objStringBuilder.Append("BROKER")
            Else
                objStringBuilder.Append(BackOfficeId)
            End If
            objStringBuilder.Append("|0|") 'modifieddatetime and userorderacceptedtype

            ' For BSE or INDIAINX derivative and currency orders of type ORDER_TYPE_PF_CONV_VALUE,
            ' the protection percentage is sent scaled by 10^8, e.g. 2.5 becomes 250000000. The
            ' contract default takes precedence over the global default, and the field is empty
            ' when neither is positive.
            If (lstrExchangeID = EX_BSE_VALUE OrElse lstrExchangeID = EX_INDIAINX_VALUE) AndAlso (lstrMarketID = MKT_DERIVATIVE_VALUE OrElse lstrMarketID = MKT_CURRENCY_VALUE) AndAlso OrderType = ORDER_TYPE_PF_CONV_VALUE Then
                If ContractInfo.IsDefaultOrdSettings AndAlso IsNumeric(ContractInfo.defaultProtPer) AndAlso CDbl(ContractInfo.defaultProtPer) > 0 Then
                    objStringBuilder.Append(CDbl(ContractInfo.defaultProtPer) * (10 ^ 8))
                ElseIf glngDefaultProtectionPercentage > 0 Then
                    objStringBuilder.Append(glngDefaultProtectionPercentage * (10 ^ 8))
                Else
                    objStringBuilder.Append("")
                End If
            Else
                objStringBuilder.Append("")
            End If
            objStringBuilder.Append("|T|")
            objStringBuilder.Append("0|0|||")
            objStringBuilder.Append(getGTD() & "|")
            If Mode = MODES.Add Then
                objStringBuilder.Append("0|")
            Else
                objStringBuilder.Append(Settlor & "|")
            End If

            ' Pro/client flag: "2" for pro, "1" for client, the same codes GetValues uses.
            If ProClientIndicator Then
                objStringBuilder.Append("2|")
            Else
                objStringBuilder.Append("1|")
            End If
            objStringBuilder.Append("0|")
            ' Client category code: "90" for INSTITUTION, "40" for SPLCLI and "30" for any other
            ' client type.
            If ClientType = INSTITUTION Then
                objStringBuilder.Append("90|")
            ElseIf ClientType = SPLCLI Then
                objStringBuilder.Append("40|")
            Else
                objStringBuilder.Append("30|")
            End If

            objStringBuilder.Append("|||0|")
            objStringBuilder.Append(AdminUsId & "|")
            If Mode = MODES.Edit Then
                objStringBuilder.Append("|")
            Else
                objStringBuilder.Append(UserRemarks & "^|") 'UserRemarks
            End If

            objStringBuilder.Append("0|0||" & NLTBrokerID & "|0|0|") '             Security Indicator 1 After Flag Settings
            objStringBuilder.Append(mobjBusinessLogic.LoginDetails.UserId & "|" & Date.Now & "|||")
            objStringBuilder.Append(OrderType & "|")
            objStringBuilder.Append("|")
            If Delivery Then objStringBuilder.Append("Y|") Else objStringBuilder.Append("N|")
            objStringBuilder.Append("|")
            If Mode = MODES.Edit Then objStringBuilder.Append(RowState & "|") Else objStringBuilder.Append("0|")
            ' IOC flag: "1" when the retention is PARAMORDERIOC, except that DGCX inverts it (IOC
            ' gives "0", all else "1") and BSE outside currency follows ImmediateOrCancel instead.
            Dim lstrTempIOC As String = "0"
            If GoodTillCancel.Trim.ToUpper = PARAMORDERIOC Then
                lstrTempIOC = "1"
            End If
            If lstrExchangeID = EX_DGCX_VALUE Then
                If GoodTillCancel.Trim.ToUpper = PARAMORDERIOC Then
                    lstrTempIOC = "0"
                Else
                    lstrTempIOC = "1"
                End If
            ElseIf lstrExchangeID = EX_BSE_VALUE AndAlso lstrMarketID <> MKT_CURRENCY_VALUE Then
                If ImmediateOrCancel Then
                    lstrTempIOC = "1"
                Else
                    lstrTempIOC = "0"
                End If
            End If
            objStringBuilder.Append(lstrTempIOC & "|")
            objStringBuilder.Append("|")
            If BlockDeal = True Then objStringBuilder.Append("Y|") Else objStringBuilder.Append("N|")
            objStringBuilder.Append(GoodTillCancel & "|")
            objStringBuilder.Append(LTP & "|")
            objStringBuilder.Append(gobjUtilityLoginDetails.LoginKeyValue)
            ' The connection is checked again here because it can drop between SaveOrder's check
            ' and this send.
            If Not gobjInteractiveSocket Is Nothing AndAlso gblnOrdOverTCP AndAlso gobjInteractiveSocket.ConnectedToServer Then
                gobjInteractiveSocket.send(objStringBuilder.ToString, True)
                Logger.WriteLog("Order Sent Frm EXE : " & Date.Now.ToString("dd/MM/yyyy HH:mm:ss.fffff"))
                objStringBuilder.Length = 0
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Derives an exchange code and a good-till flag from the retention type for non-NSE exchanges.
    ''' Good-till-days, good-till-date and good-for-a-day take GoodTillDate, good-till-cancel gives
    ''' "-1"/"1" on the listed exchanges, and EOSESS gives "1"/"0". The value returned to
    ''' SetValuesForOrderDtls is the empty string.
    ''' </summary>
    Private Function getGTD() As String
        Dim lstrExchangeCodeTemp, lstrGoodTillCancelTemp As String
        If mobjBusinessLogic.EMS.GetExchangeId(Exchange) <> EX_NSE_VALUE Then
            lstrExchangeCodeTemp = OrderRetentionStatus
            lstrGoodTillCancelTemp = GoodTillCancel
        End If
        If mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NCDEX_VALUE OrElse _
        mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NMCE_VALUE OrElse _
        mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_INDIAINX_VALUE OrElse _
        mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_DGCX_VALUE OrElse _
        mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_BSE_VALUE OrElse _
        mobjBusinessLogic.EMS.GetExchangeId(Exchange) = _
        mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then
            lstrExchangeCodeTemp = "0"
            lstrGoodTillCancelTemp = 0
            If GoodTillCancel.Trim = "" Then
            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_DAYS.ToUpper Then
                lstrExchangeCodeTemp = GoodTillDate.Trim
                lstrGoodTillCancelTemp = "0"
            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_DATE.ToUpper Then
                lstrExchangeCodeTemp = GoodTillDate.Trim
                lstrGoodTillCancelTemp = "0"
            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_CANCEL.ToUpper Then
                If mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NMCE_VALUE OrElse _
                mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_INDIAINX_VALUE OrElse _
                mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_DGCX_VALUE OrElse _
                mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_BSE_VALUE OrElse _
                mobjBusinessLogic.EMS.GetExchangeId(Exchange) = _
                mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then
                    lstrExchangeCodeTemp = "-1"
                    lstrGoodTillCancelTemp = "1"
                Else
                    lstrGoodTillCancelTemp = "0"
                    lstrGoodTillCancelTemp = "1"
                End If

            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_FOR_A_DAY.ToUpper Then
                lstrExchangeCodeTemp = GoodTillDate.Trim
                lstrGoodTillCancelTemp = "0"
            ElseIf GoodTillCancel.Trim.ToUpper = EOSESS.ToUpper Then
                lstrExchangeCodeTemp = "1"
                lstrGoodTillCancelTemp = "0"
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds the 44-slot array of request parameter names, indexed by FNOBuySellParameters, that
    ''' pairs with GetValues for the HTTP add and edit requests. Slots that do not apply to the
    ''' exchange or mode stay Nothing, or are set to empty strings in add mode.
    ''' </summary>
    Public Function GetNames() As String()
        Dim lstrNames(43) As String
        lstrNames(FNOBuySellParameters.Token) = OrderBean.f_Token                  ''index 0
        lstrNames(FNOBuySellParameters.NseToken) = OrderBean.f_NseToken          ''index 1
        lstrNames(FNOBuySellParameters.Destination) = OrderBean.f_Destination         ''index 2
        lstrNames(FNOBuySellParameters.Market) = OrderBean.f_Market          ''index 3
        lstrNames(FNOBuySellParameters.Symbol) = OrderBean.f_Symbol      ''index 5
        lstrNames(FNOBuySellParameters.Name) = OrderBean.f_Name
        lstrNames(FNOBuySellParameters.InstrumentType) = OrderBean.f_InstrumentType
        lstrNames(FNOBuySellParameters.ExpiryDate) = OrderBean.f_ExpiryDate          ''index 6
        lstrNames(FNOBuySellParameters.StrikePrice) = OrderBean.f_StrikePrice          ''index 7
        lstrNames(FNOBuySellParameters.OptionType) = OrderBean.f_OptionType      ''index 8
        lstrNames(FNOBuySellParameters.Volume) = OrderBean.f_Volume    ''index 9
        lstrNames(FNOBuySellParameters.Price) = OrderBean.f_Price              ''index 10
        lstrNames(FNOBuySellParameters.TriggerPrice) = OrderBean.f_TriggerPrice
        lstrNames(FNOBuySellParameters.VolumeRemaining) = OrderBean.f_VolumeRemaining
        lstrNames(FNOBuySellParameters.BuySellIndicator) = OrderBean.f_BuySellIndicator '' index 14
        lstrNames(FNOBuySellParameters.BackOfficeId) = UserBean.f_BackOfficeId
        lstrNames(FNOBuySellParameters.Reason) = OrderBean.f_Reason
        lstrNames(FNOBuySellParameters.DisclosedVolume) = OrderBean.f_DisclosedVolume
        ' NSE sends only the good-till-date and IOC names; the other listed exchanges also send
        ' good-till-cancel and fill-or-kill.
        If mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NSE_VALUE Then    ''if the exchange id is nse
            lstrNames(FNOBuySellParameters.GoodTillDate) = OrderBean.f_GoodTillDate      ''index 12
            lstrNames(FNOBuySellParameters.IOC) = PARAMORDERIOC
        ElseIf mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NCDEX_VALUE OrElse _
            mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NMCE_VALUE OrElse _
            mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_DGCX_VALUE OrElse _
            mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_INDIAINX_VALUE OrElse _
            mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_BSE_VALUE OrElse _
            mobjBusinessLogic.EMS.GetExchangeId(Exchange) = _
            mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then   ''if the exchange id is ncdex
            lstrNames(FNOBuySellParameters.GoodTillDate) = OrderBean.f_GoodTillDate
            lstrNames(FNOBuySellParameters.GoodTillCancel) = PARAMORDERGTC
            lstrNames(FNOBuySellParameters.IOC) = PARAMORDERIOC
            lstrNames(FNOBuySellParameters.FillOrKill) = PARAMORDERFILLORKILL
        End If
        lstrNames(FNOBuySellParameters.ProClientIndicator) = OrderBean.f_ProClientIndicator
        lstrNames(FNOBuySellParameters.ParticipantCode) = OrderBean.f_Settlor
        ' Client type and order type names are sent only for NMCE, BSE, USE, INDIAINX and DGCX;
        ' INDIAINX and DGCX add the remarks name.
        If mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_NMCE_VALUE OrElse mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_BSE_VALUE OrElse _
            mobjBusinessLogic.EMS.GetExchangeId(Exchange) = _
            mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then
            lstrNames(FNOBuySellParameters.ClientType) = OrderBean.f_IntuitionalClient
            lstrNames(FNOBuySellParameters.OrderType) = OrderBean.f_Field1
        ElseIf mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_INDIAINX_VALUE OrElse _
                mobjBusinessLogic.EMS.GetExchangeId(Exchange) = EX_DGCX_VALUE Then
            lstrNames(FNOBuySellParameters.ClientType) = OrderBean.f_IntuitionalClient
            lstrNames(FNOBuySellParameters.OrderType) = OrderBean.f_Field1
            lstrNames(FNOBuySellParameters.UserRemarks) = OrderBean.f_Remarks
        End If
        ' Identity fields of an existing order are named only for edits; order number is named in
        ' both modes so that an add can still carry one.
        If Mode = MODES.Edit Then
            lstrNames(FNOBuySellParameters.TransactionCode) = OrderBean.f_TransactionCode
            lstrNames(FNOBuySellParameters.OrderId) = OrderBean.f_Id
            lstrNames(FNOBuySellParameters.OrderNumber) = OrderBean.f_OrderNumber
            lstrNames(FNOBuySellParameters.RowState) = OrderBean.f_RowState
            lstrNames(FNOBuySellParameters.Source) = OrderBean.f_Source
            lstrNames(FNOBuySellParameters.Settlor) = OrderBean.f_Settlor
            lstrNames(FNOBuySellParameters.UserId) = UserBean.f_Id
            lstrNames(FNOBuySellParameters.LoginId) = UserBean.f_LoginId
        Else
            lstrNames(FNOBuySellParameters.TransactionCode) = ""
            lstrNames(FNOBuySellParameters.OrderId) = ""
            lstrNames(FNOBuySellParameters.OrderNumber) = OrderBean.f_OrderNumber
            lstrNames(FNOBuySellParameters.RowState) = ""
            lstrNames(FNOBuySellParameters.Source) = ""
            lstrNames(FNOBuySellParameters.Settlor) = ""
            lstrNames(FNOBuySellParameters.UserId) = ""
            lstrNames(FNOBuySellParameters.LoginId) = ""
        End If
        lstrNames(FNOBuySellParameters.ExcelFlag) = OrderBean.f_ApproverRemarks
        lstrNames(FNOBuySellParameters.SolicitorPeriod) = OrderBean.f_SolicitorPeriod
        If gobjUtilityEMS.GetExchangeId(Exchange) = EX_DGCX_VALUE AndAlso _
            gobjUtilityEMS.GetMarketId(Market) = MKT_COMMODITIES_VALUE Then
            lstrNames(FNOBuySellParameters.Series) = OrderBean.f_Series
        End If

        If gobjUtilityEMS.GetExchangeId(Exchange) = EX_BSE_VALUE AndAlso _
            gobjUtilityEMS.GetMarketId(Market) = MKT_SLB_VALUE Then
            lstrNames(FNOBuySellParameters.BseToken) = OrderBean.f_BseToken
        End If
        lstrNames(FNOBuySellParameters.Delivery) = OrderBean.f_Field3
        lstrNames(FNOBuySellParameters.BlockDeal) = OrderBean.f_BlockDeal
        lstrNames(NO_OF_PARAMETERS) = OrderBean.f_CompetitorPeriod
        Return lstrNames
    End Function
    ''' <summary>
    ''' Fills the value array that pairs slot by slot with GetNames. Besides copying fields, it
    ''' converts expiry and strike to their long forms and maps buy/sell, pro/client and retention
    ''' into exchange codes. It requires mobjBusinessLogic, because the exchange and market ids are
    ''' read before any null check.
    ''' </summary>
    Public Function GetValues() As String()
        Dim lstrValues(43) As String
        Dim lintExchange As Integer
        Dim lintMarketSegmentId As Integer
        lintExchange = mobjBusinessLogic.EMS.GetExchangeId(Exchange)
        lintMarketSegmentId = mobjBusinessLogic.EMS.GetMarketId(Market)

        If Not ContractInfo Is Nothing Then
            lstrValues(FNOBuySellParameters.Token) = ContractInfo.Id
            lstrValues(FNOBuySellParameters.NseToken) = ContractInfo.Token
        End If

        If Not mobjBusinessLogic Is Nothing AndAlso Not mobjBusinessLogic.EMS Is Nothing Then
            lstrValues(FNOBuySellParameters.Destination) = lintExchange
            lstrValues(FNOBuySellParameters.Market) = lintMarketSegmentId
        End If

        ' DGCX sends the contract token in the symbol slot instead of the symbol text, so
        ' ContractInfo must be set for DGCX orders.
        If lintExchange = EX_DGCX_VALUE Then
            lstrValues(FNOBuySellParameters.Symbol) = ContractInfo.Token
        Else
            lstrValues(FNOBuySellParameters.Symbol) = Symbol
        End If
        lstrValues(FNOBuySellParameters.Name) = Name
        lstrValues(FNOBuySellParameters.InstrumentType) = InstrumentName
        lstrValues(FNOBuySellParameters.DisclosedVolume) = DisclosedVolume

        ' Bulk orders pass ExpiryDate unchanged, while other orders convert it to the long expiry
        ' form; without business logic script details, expiry and strike stay Nothing in the
        ' non-LDB path.
        If gblnLDBAll OrElse gblnLDBSelf Then
            If Not UsedForBulkOrders Then
                lstrValues(FNOBuySellParameters.ExpiryDate) = gobjUtilitySQLScript.GetLongExpiryDateForScript(lintExchange, ExpiryDate, CStr(lintMarketSegmentId))
            Else
                lstrValues(FNOBuySellParameters.ExpiryDate) = ExpiryDate
            End If

            lstrValues(FNOBuySellParameters.StrikePrice) = UtilitiesHelper.UtilityScritSql.GetActualStrikePrice(StrikePrice, lintMarketSegmentId)
        Else
            If Not mobjBusinessLogic Is Nothing AndAlso Not mobjBusinessLogic.ScriptDetails Is Nothing Then
                If Not UsedForBulkOrders Then
                    lstrValues(FNOBuySellParameters.ExpiryDate) = mobjBusinessLogic.ScriptDetails.GetLongExpiryDateForScript(lintExchange, ExpiryDate, CStr(lintMarketSegmentId))
                Else
                    lstrValues(FNOBuySellParameters.ExpiryDate) = ExpiryDate
                End If

                lstrValues(FNOBuySellParameters.StrikePrice) = UtilitiesHelper.UtilityScript.GetActualStrikePrice(StrikePrice, lintMarketSegmentId)
            End If
        End If
        lstrValues(FNOBuySellParameters.OptionType) = OptionType
        lstrValues(FNOBuySellParameters.Volume) = Volume
        lstrValues(FNOBuySellParameters.VolumeRemaining) = VolumeRemaining
        lstrValues(FNOBuySellParameters.Price) = Price
        lstrValues(FNOBuySellParameters.TriggerPrice) = TriggerPrice
        If lintExchange <> EX_NSE_VALUE Then
            lstrValues(FNOBuySellParameters.GoodTillDate) = OrderRetentionStatus
            lstrValues(FNOBuySellParameters.GoodTillCancel) = GoodTillCancel
        End If

        ' Buy is matched case-insensitively and sell only by exact text, so an indicator that
        ' matches neither leaves the slot Nothing.
        If (BuySellIndicator.ToUpper = BUY.ToUpper) Then
            lstrValues(FNOBuySellParameters.BuySellIndicator) = BUY_VALUE
        ElseIf (BuySellIndicator = SELL) Then
            lstrValues(FNOBuySellParameters.BuySellIndicator) = SELL_VALUE
        End If
        lstrValues(FNOBuySellParameters.BackOfficeId) = BackOfficeId
        ' For these exchanges, and for NSE commodities, retention is rewritten as a good-till-date
        ' value and a good-till-cancel flag. Both start at 0 (currency keeps GoodTillCancel as set
        ' above). Good-till-days and good-till-date send GoodTillDate, good-till-cancel sends
        ' -1/"1", good-for-a-day sends 2 on DGCX and otherwise GoodTillDate, EOSESS sends "1", and
        ' CANCEL_ON_LOGOUT sends "-9".
        If lintExchange = EX_NCDEX_VALUE OrElse lintExchange = EX_NMCE_VALUE OrElse _
            lintExchange = EX_INDIAINX_VALUE OrElse lintExchange = EX_DGCX_VALUE OrElse _
            lintExchange = EX_BSE_VALUE OrElse _
            (lintExchange = EX_NSE_VALUE AndAlso lintMarketSegmentId = MKT_COMMODITIES_VALUE) OrElse _
            lintExchange = _
                mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then
            lstrValues(FNOBuySellParameters.GoodTillDate) = 0
            If lintMarketSegmentId <> MKT_CURRENCY_VALUE Then
                lstrValues(FNOBuySellParameters.GoodTillCancel) = 0
            End If
            If GoodTillCancel.Trim = "" Then

            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_DAYS.ToUpper Then

                lstrValues(FNOBuySellParameters.GoodTillDate) = GoodTillDate.Trim
                lstrValues(FNOBuySellParameters.GoodTillCancel) = 0
            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_DATE.ToUpper Then

                lstrValues(FNOBuySellParameters.GoodTillDate) = GoodTillDate.Trim
                lstrValues(FNOBuySellParameters.GoodTillCancel) = 0
            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_TILL_CANCEL.ToUpper Then
                If lintExchange = EX_NMCE_VALUE OrElse lintExchange = EX_INDIAINX_VALUE OrElse _
                lintExchange = EX_DGCX_VALUE OrElse lintExchange = EX_BSE_VALUE OrElse _
                (lintExchange = EX_NSE_VALUE AndAlso lintMarketSegmentId = MKT_COMMODITIES_VALUE) OrElse _
                lintExchange = _
                    mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then
                    lstrValues(FNOBuySellParameters.GoodTillDate) = -1
                    lstrValues(FNOBuySellParameters.GoodTillCancel) = "1"
                Else
                    lstrValues(FNOBuySellParameters.GoodTillDate) = 0
                    lstrValues(FNOBuySellParameters.GoodTillCancel) = "1"
                End If


            ElseIf GoodTillCancel.Trim.ToUpper = GOOD_FOR_A_DAY.ToUpper Then
                If lintExchange = EX_DGCX_VALUE Then
                    lstrValues(FNOBuySellParameters.GoodTillDate) = 2
                Else
                    lstrValues(FNOBuySellParameters.GoodTillDate) = GoodTillDate.Trim
                End If
                lstrValues(FNOBuySellParameters.GoodTillCancel) = "0"
            ElseIf GoodTillCancel.Trim.ToUpper = EOSESS.ToUpper Then
                lstrValues(FNOBuySellParameters.GoodTillDate) = "1"
                lstrValues(FNOBuySellParameters.GoodTillCancel) = "0"

            ElseIf GoodTillCancel.Trim.ToUpper = CANCEL_ON_LOGOUT.ToUpper Then
                lstrValues(FNOBuySellParameters.GoodTillDate) = "-9"
                lstrValues(FNOBuySellParameters.GoodTillCancel) = "0"
            End If
        End If

        ' IOC slot rules apply in order, each later one overriding. Bulk good-for-a-day puts the
        ' retention text itself in the slot, PARAMORDERIOC gives 1 (or the text for bulk), and
        ' DGCX inverts to 0 for IOC and 1 otherwise. The later override means a bulk DGCX order
        ' ends with 0 or 1.
        If GoodTillCancel.Trim.ToUpper = GOOD_FOR_A_DAY.Trim.ToUpper AndAlso UsedForBulkOrders Then 'StopGap for bug 2358
            lstrValues(FNOBuySellParameters.IOC) = GOOD_FOR_A_DAY.Trim.ToUpper
        Else
            lstrValues(FNOBuySellParameters.IOC) = 0
        End If
        If GoodTillCancel.Trim.ToUpper = PARAMORDERIOC Then
            lstrValues(FNOBuySellParameters.IOC) = 1
            If UsedForBulkOrders Then
                lstrValues(FNOBuySellParameters.IOC) = PARAMORDERIOC
            End If
        End If
        If Exchange = EX_DGCX Then
            If GoodTillCancel.Trim.ToUpper = PARAMORDERIOC Then
                lstrValues(FNOBuySellParameters.IOC) = 0
            Else
                lstrValues(FNOBuySellParameters.IOC) = 1
            End If
        End If
        ' Fill-or-kill is written into the IOC slot as "FOK" for bulk orders and into its own slot
        ' as "1" otherwise; non-bulk orders that are not fill-or-kill send "0" there.
        If GoodTillCancel.Trim.ToUpper = FILL_OR_KILL Then
            If UsedForBulkOrders Then
                lstrValues(FNOBuySellParameters.IOC) = "FOK"
            Else
                lstrValues(FNOBuySellParameters.FillOrKill) = "1"
            End If

        ElseIf Not UsedForBulkOrders Then
            lstrValues(FNOBuySellParameters.FillOrKill) = "0"
        End If
        If Delivery Then
            lstrValues(FNOBuySellParameters.Delivery) = "Y"
        Else
            lstrValues(FNOBuySellParameters.Delivery) = "N"
        End If
        If BlockDeal = True Then lstrValues(FNOBuySellParameters.BlockDeal) = "Y" Else lstrValues(FNOBuySellParameters.BlockDeal) = "N"
        ' Pro orders override the back office id with "BROKER" and the client type with "PRO", and
        ' later clear the participant code.
        If ProClientIndicator Then
            lstrValues(FNOBuySellParameters.ProClientIndicator) = "2"
            lstrValues(FNOBuySellParameters.BackOfficeId) = "BROKER"
            lstrValues(FNOBuySellParameters.ClientType) = "PRO"
        Else
            lstrValues(FNOBuySellParameters.ProClientIndicator) = "1"
            lstrValues(FNOBuySellParameters.ClientType) = ClientType
        End If
        ' Order type and participant code are sent only for the exchanges listed in each branch;
        ' the participant code for NMCE, BSE, NSE and USE is limited to commodities, derivative
        ' and currency markets.
        If (lintExchange = EX_NMCE_VALUE) OrElse (lintExchange = EX_BSE_VALUE) OrElse _
            lintExchange = EX_NSE_VALUE OrElse _
            lintExchange = _
                mobjBusinessLogic.EMS.GetExchangeId(EX_USE) Then
            lstrValues(FNOBuySellParameters.OrderType) = OrderType
            If lintMarketSegmentId = MKT_COMMODITIES_VALUE OrElse _
                lintMarketSegmentId = MKT_DERIVATIVE_VALUE OrElse _
                    lintMarketSegmentId = MKT_CURRENCY_VALUE Then
                lstrValues(FNOBuySellParameters.ParticipantCode) = ParticipantCode
            End If
        ElseIf lintExchange = EX_INDIAINX_VALUE OrElse lintExchange = EX_DGCX_VALUE Then
            lstrValues(FNOBuySellParameters.OrderType) = OrderType
            lstrValues(FNOBuySellParameters.UserRemarks) = UserRemarks
            lstrValues(FNOBuySellParameters.ParticipantCode) = ParticipantCode
        ElseIf lintExchange = EX_NCDEX_VALUE Then
            lstrValues(FNOBuySellParameters.ParticipantCode) = ParticipantCode
        End If
        If ProClientIndicator Then
            lstrValues(FNOBuySellParameters.ParticipantCode) = ""
        End If
        ' Edits send the existing order's identity fields and an empty reason. Adds send the user
        ' remarks with a trailing "^" as the reason and clear the identity fields, keeping an
        ' order number only when one is set. Settlor is kept for BSE or commodities.
        If Mode = MODES.Edit Then
            lstrValues(FNOBuySellParameters.Reason) = ""
            lstrValues(FNOBuySellParameters.TransactionCode) = TransactionCode
            lstrValues(FNOBuySellParameters.OrderId) = OrderId
            lstrValues(FNOBuySellParameters.OrderNumber) = OrderNumber
            lstrValues(FNOBuySellParameters.Source) = Source
            lstrValues(FNOBuySellParameters.RowState) = RowState
            lstrValues(FNOBuySellParameters.Settlor) = Settlor
            lstrValues(FNOBuySellParameters.UserId) = UserId
            lstrValues(FNOBuySellParameters.LoginId) = LoginId
        Else
            lstrValues(FNOBuySellParameters.Reason) = UserRemarks & "^"
            lstrValues(FNOBuySellParameters.TransactionCode) = ""
            lstrValues(FNOBuySellParameters.OrderId) = ""
            If OrderNumber <> "" AndAlso Not String.IsNullOrEmpty(OrderNumber) Then
                lstrValues(FNOBuySellParameters.OrderNumber) = OrderNumber
            Else
                lstrValues(FNOBuySellParameters.OrderNumber) = ""
            End If

            lstrValues(FNOBuySellParameters.Source) = ""
            lstrValues(FNOBuySellParameters.RowState) = ""
            If lintExchange <> EX_BSE_VALUE AndAlso lintMarketSegmentId <> MKT_COMMODITIES_VALUE Then
                lstrValues(FNOBuySellParameters.Settlor) = ""
            End If
            lstrValues(FNOBuySellParameters.UserId) = ""
            lstrValues(FNOBuySellParameters.LoginId) = ""
        End If
        lstrValues(FNOBuySellParameters.ExcelFlag) = ExcelFlag
        ' Same protection-percentage rule as the socket message, but only for BSE, carried in the
        ' SolicitorPeriod slot and scaled by 10^8.
        If lintExchange = EX_BSE_VALUE AndAlso _
            (lintMarketSegmentId = MKT_DERIVATIVE_VALUE OrElse lintMarketSegmentId = MKT_CURRENCY_VALUE) AndAlso OrderType = ORDER_TYPE_PF_CONV_VALUE Then
            If ContractInfo.IsDefaultOrdSettings AndAlso IsNumeric(ContractInfo.defaultProtPer) AndAlso CDbl(ContractInfo.defaultProtPer) > 0 Then
                lstrValues(FNOBuySellParameters.SolicitorPeriod) = CDbl(ContractInfo.defaultProtPer) * (10 ^ 8)
            ElseIf glngDefaultProtectionPercentage > 0 Then
                lstrValues(FNOBuySellParameters.SolicitorPeriod) = glngDefaultProtectionPercentage * (10 ^ 8)
            Else
                lstrValues(FNOBuySellParameters.SolicitorPeriod) = ""
            End If
        Else
            lstrValues(FNOBuySellParameters.SolicitorPeriod) = ""
        End If

        If gobjUtilityEMS.GetExchangeId(Exchange) = EX_DGCX_VALUE AndAlso _
            gobjUtilityEMS.GetMarketId(Market) = MKT_COMMODITIES_VALUE Then
            lstrValues(FNOBuySellParameters.Series) = "*D"
        End If

        ' For BSE SLB the BseToken slot carries the RollOver value.
        If gobjUtilityEMS.GetExchangeId(Exchange) = EX_BSE_VALUE AndAlso _
            gobjUtilityEMS.GetMarketId(Market) = MKT_SLB_VALUE Then
            lstrValues(FNOBuySellParameters.BseToken) = RollOver
        End If
        Return lstrValues

    End Function

    ''' <summary>
    ''' Returns an error text when the good-till-days count is above 7 and an empty string
    ''' otherwise, so "7" passes, "8" fails and blank passes. A non-numeric value makes CLng throw,
    ''' which ValidateOrder's Try turns into a False result.
    ''' </summary>
    Public Shared Function ValidateGTD(ByVal pstrGTDValue As String) As String

        If pstrGTDValue.Trim <> "" Then
            If CLng(pstrGTDValue) > 7 Then
                Return "GTD should not be greater than 7 Days"
            End If

        End If
        Return ""
    End Function



#End Region
End Class
