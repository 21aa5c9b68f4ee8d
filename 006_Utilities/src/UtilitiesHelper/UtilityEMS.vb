' Keeps one shared set of exchange, market and segment name tables, plus the ID matrices that
' record which combinations exist, and uses them to fill, translate and validate Windows Forms
' combo boxes. InitializeEMS, or the Valid*IDs and MAX* setters, must load the matrices before any
' fill, lookup or change handler runs, because those methods walk the arrays directly. Names and
' IDs are linked by position. Market and segment IDs are indexes into the name arrays, exchange
' IDs are read from mArrExchangesID at a name's position, and index 0 of each name array is the
' "All" entry. Validation joins IDs into one string and searches fixed lists, returning an empty
' string when the pairing is accepted and a message otherwise. The On*Changed handlers chain these
' pieces, so choosing a category, exchange or market repopulates the dependent combos.
Option Explicit On
Imports System.Windows.Forms
Imports Constants
Imports Infrastructure
Imports CommonDialog

Namespace UtilitiesHelper


    ''' <summary>
    ''' Only one instance is reachable, through GetInstance, because the private constructor blocks
    ''' direct creation. Every caller therefore reads and writes the same name arrays and matrices.
    ''' A setter call, or a FillExchangeCombo or FillMarketCombo call from one form, changes the
    ''' lookups seen by every other form.
    ''' </summary>
    <Serializable()> Public Class UtilityEMS

#Region " PRIVATE VARIABLES "
        ''' <summary>
        ''' Holds eight entries, with "All" at index 0. GetExchangeString reads this array at the
        ''' position given by an exchange ID, and GetExchangeId reads mArrExchangesID at the
        ''' position where a name is found. The order here must therefore line up with the ID array
        ''' loaded by InitializeEMS.
        ''' </summary>
        Dim Exchange() As String = {"All", EX_BSE, EX_NSE, EX_NCDEX, EX_NMCE, EX_INDIAINX, EX_DGCX, EX_USE}
        ''' <summary>
        ''' Holds eleven entries, with "All" at index 0. GetMarketId returns a name's position in
        ''' this array as the market ID. Reordering entries therefore changes every market ID the
        ''' class hands out and every concatenated search string in the validation lists.
        ''' </summary>
        Dim Market() As String = {"All", MKT_EQUITY, MKT_DERIVATIVE, MKT_COMMODITIES, MKT_CURRENCY, MKT_MF, MKT_SLB, MKT_OFS, MKT_DEBT, MKT_DEBTT0, MKT_ITP}
        ''' <summary>
        ''' Holds seven entries, with "All" at index 0. As with markets, a segment's position here
        ''' is its segment ID for GetSegmentId, GetSegmentString and SetSegmentId.
        ''' </summary>
        Dim Segment() As String = {"All", SGT_EQUITY, SGT_FUTURES, SGT_OPTIONS, SGT_COMM_CASH, SGT_COMM_FUTURES, SGT_COMM_OPTIONS}
        ''' <summary>
        ''' Indexed by exchange position, and a 0 value marks an exchange as unavailable. Every loop
        ''' that walks it starts at 1, so position 0 is read only by the name lookups. It stays
        ''' Nothing until InitializeEMS or ValidExhangeIDs runs, and the fill and lookup methods
        ''' read it without a null check.
        ''' </summary>
        Dim mArrExchangesID() As Integer = Nothing  ''Storing Only the exchanges which are valid
        ''' <summary>
        ''' Indexed by (exchange position, market position), and a nonzero cell marks the market as
        ''' available on that exchange. The change handlers also use the cell value itself as an
        ''' index into MARKETS, so cells hold either 0 or a valid market position.
        ''' </summary>
        Dim mArrMarketsID(,) As Integer = Nothing
        ''' <summary>
        ''' Indexed by (exchange position, market position, segment position), and a nonzero cell
        ''' means available. The change handlers use the cell value as an index into SEGMENTS, so it
        ''' must stay within that array's bounds.
        ''' </summary>
        Dim mArrSegmentsID(,,) As Integer = Nothing
        ''' <summary>
        ''' Upper bounds for the market and segment loops over the matrices. They must not exceed
        ''' the matching dimensions of mArrMarketsID and mArrSegmentsID, or those loops index past
        ''' the array ends.
        ''' </summary>
        Private mintMaxMarketId As Integer
        Private mintMaxSegmentId As Integer
#End Region

#Region " SHARED INSTANCE "
        ''' <summary>
        ''' Created on the first GetInstance read and reused for every later read.
        ''' </summary>
        Private Shared mobjInstance As UtilityEMS = Nothing

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property GetInstance() As UtilityEMS
            Get
                If mobjInstance Is Nothing Then
                    mobjInstance = New UtilityEMS()
                End If
                Return mobjInstance
            End Get
        End Property

        ''' <summary>
        ''' Stores the caller's arrays by reference rather than copying them, so later edits the
        ''' caller makes to those arrays show up here too. The two maximums must match the array
        ''' dimensions. For example, a market matrix declared (7, 10) goes with pintMaxMarketId =
        ''' 10, because FillMarketCombo loops j from 1 to that value.
        ''' </summary>
        Public Sub InitializeEMS(ByVal pArrExchangesID As Integer(), ByVal pArrMarketsID As Integer(,), ByVal pArrSegmentsID As Integer(,,), _
                            ByVal pintMaxMarketId As Integer, ByVal pintMaxSegmentId As Integer)

            mArrExchangesID = pArrExchangesID
            mArrMarketsID = pArrMarketsID
            mArrSegmentsID = pArrSegmentsID
            mintMaxMarketId = pintMaxMarketId
            mintMaxSegmentId = pintMaxSegmentId

        End Sub
#End Region

#Region " PUBLIC VARIABLES "
        ''' <summary>
        ''' Returns the live array, not a copy, so a caller that edits an element changes name
        ''' lookups for every user of the singleton. The setter replaces the array wholesale, after
        ''' which the index-to-ID alignment depends entirely on the new array.
        ''' </summary>
        Public Property EXCHANGES() As String()
            Get
                Return Exchange
            End Get
            Set(ByVal Value As String())
                Exchange = Value
            End Set
        End Property

        Public Property MARKETS() As String()
            Get
                Return Market
            End Get
            Set(ByVal Value As String())
                Market = Value
            End Set
        End Property

        Public Property SEGMENTS() As String()
            Get
                Return Segment
            End Get
            Set(ByVal Value As String())
                Segment = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the same array that InitializeEMS sets. Replacing it here without also updating
        ''' the name arrays breaks the position link that GetExchangeId and GetExchangeString rely
        ''' on.
        ''' </summary>
        Public Property ValidExhangeIDs() As Integer()
            Get
                Return mArrExchangesID
            End Get
            Set(ByVal Value As Integer())
                mArrExchangesID = Value
            End Set
        End Property

        Public Property ValidMarketIDs() As Integer(,)
            Get
                Return mArrMarketsID
            End Get
            Set(ByVal Value As Integer(,))
                mArrMarketsID = Value
            End Set
        End Property

        Public Property ValidSegmentIDs() As Integer(,,)
            Get
                Return mArrSegmentsID
            End Get
            Set(ByVal Value As Integer(,,))
                mArrSegmentsID = Value
            End Set
        End Property

        ''' <summary>
        ''' Read as the loop bound by every market scan, so keep it equal to the upper bound of the
        ''' second dimension of the matrices.
        ''' </summary>
        Public Property MAXMarketID() As Integer
            Get
                Return mintMaxMarketId
            End Get
            Set(ByVal Value As Integer)
                mintMaxMarketId = Value
            End Set
        End Property

        Public Property MAXSegmentID() As Integer
            Get
                Return mintMaxSegmentId
            End Get
            Set(ByVal Value As Integer)
                mintMaxSegmentId = Value
            End Set
        End Property
#End Region

#Region " FILL EXCHANGE, MARKET AND SEGMENT COMBOBOXES "
        ''' <summary>
        ''' Lists each exchange whose ID slot is nonzero, in array order, optionally preceded by the
        ''' "All" entry. The items are cleared first so repeated calls do not accumulate.
        ''' mArrExchangesID must not be longer than Exchange, or Exchange(i) indexes past its end.
        ''' </summary>
        Public Sub FillExchangeCombo(ByRef pcboExchange As ComboBox, Optional ByVal pblnAddBlankValue As Boolean = True)
            Dim i As Integer = Nothing
            Dim j As Integer = Nothing

            pcboExchange.Items.Clear()
            If pblnAddBlankValue Then pcboExchange.Items.Add(Exchange(0))
            ' Overwrites position 1 of the shared Exchange array with "IIBX" before the loop. The
            ' first exchange is therefore listed under that name. Because the array belongs to the
            ' singleton, every later name-to-ID or ID-to-name lookup also sees "IIBX" at that
            ' position.
            Exchange.SetValue("IIBX", 1)
            ' Starts at 1 because position 0 is the "All" row, which is added separately above.
            ' Example: IDs {0, 5, 0, 7} list Exchange(1) and Exchange(3) only.
            For i = 1 To mArrExchangesID.Length - 1
                If mArrExchangesID(i) <> 0 Then
                    pcboExchange.Items.Add(Exchange(i))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Collects the distinct market names that any exchange offers. A market is listed when at
        ''' least one exchange row has a nonzero cell for it, and Items.Contains suppresses repeats
        ''' from later rows. Order follows the first exchange row that offers each market.
        ''' </summary>
        Public Sub FillMarketCombo(ByRef pcboMarket As ComboBox, Optional ByVal pblnAddBlankValue As Boolean = True)
            Dim i As Integer = Nothing
            Dim j As Integer = Nothing
            pcboMarket.Items.Clear()

            If pblnAddBlankValue Then
                pcboMarket.Items.Add(Market(0))
            End If
            ' Replaces market position 10 of the shared array with "IIBX" for this call and all
            ' later lookups, the same way FillExchangeCombo does for exchange position 1. With
            ' eleven entries, position 10 is the last slot.
            Market.SetValue("IIBX", 10)
            For i = 1 To mArrExchangesID.Length - 1
                For j = 1 To mintMaxMarketId
                    If mArrMarketsID(i, j) <> 0 Then
                        If Not pcboMarket.Items.Contains(Market(j)) Then pcboMarket.Items.Add(Market(j))
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Gathers every segment that any exchange-and-market pair offers, de-duplicated with
        ''' Items.Contains. Delivery segments are skipped unless pblnShowDelivery is True.
        ''' </summary>
        Public Sub FillSegmentCombo(ByRef pcboSegment As ComboBox, Optional ByVal pblnAddBlankValue As Boolean = True, Optional ByVal pblnShowDelivery As [Boolean] = False)
            Dim i As Integer = Nothing
            Dim j As Integer = Nothing
            Dim k As Integer = Nothing

            pcboSegment.Items.Clear()
            If pblnAddBlankValue Then
                pcboSegment.Items.Add(Segment(0))
            End If
            For i = 1 To mArrExchangesID.Length - 1
                For j = 1 To mintMaxMarketId
                    For k = 1 To mintMaxSegmentId
                        ' IS_DeliverySegment is called with its default "N" flag, so equity is
                        ' never counted as delivery here. Only the five delivery segment IDs are
                        ' hidden when pblnShowDelivery is False.
                        If Not (IS_DeliverySegment(k) AndAlso Not pblnShowDelivery) Then
                            If mArrSegmentsID(i, j, k) <> 0 Then
                                If pcboSegment IsNot Nothing Then
                                    If Not pcboSegment.Items.Contains(Segment(k)) Then pcboSegment.Items.Add(Segment(k))
                                End If
                            End If
                        End If
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Translates a segment name to its position with GetSegmentId, then applies the delivery
        ''' test with the default "N" flag. A blank or unknown name gives "0", so segment 0 is the
        ''' one tested.
        ''' </summary>
        Public Function IS_DeliverySegmentName(ByVal pstrSegmentName As String) As Boolean
            Dim lintSegmentID As Integer = CInt(GetSegmentId(pstrSegmentName))
            Return IS_DeliverySegment(lintSegmentID)
        End Function

        ''' <summary>
        ''' A pure ID test with no instance state, so it is Shared. The five delivery segment
        ''' constants always count. Equity counts only when the flag is exactly "Y", and the
        ''' comparison is case-sensitive. Example: IS_DeliverySegment(SGT_EQUITY_VALUE) is False,
        ''' while IS_DeliverySegment(SGT_EQUITY_VALUE, "Y") is True.
        ''' </summary>
        Public Shared Function IS_DeliverySegment(ByVal pintSegmentID As Integer, Optional ByVal pstrIntradeDeliveryFlag As String = "N") As Boolean
            If pintSegmentID = SGT_FUTURES_DELIVERY_VALUE OrElse pintSegmentID = SGT_OPTIONS_DELIVERY_VALUE OrElse pintSegmentID = SGT_COMM_CASH_DELIVERY_VALUE OrElse pintSegmentID = SGT_COMM_FUTURES_DELIVERY_VALUE OrElse pintSegmentID = SGT_COMM_OPTIONS_DELIVERY_VALUE Then
                Return True
            ElseIf pintSegmentID = SGT_EQUITY_VALUE AndAlso pstrIntradeDeliveryFlag = "Y" Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Fills the combo with instrument types for every segment that ValidEMSCombination accepts
        ''' alongside the given exchange and market IDs. The IDs are first turned into names, and an
        ''' unknown or non-positive ID becomes an empty string, which ValidEMSCombination treats
        ''' like "ALL". Example: with exchange and market both blank, every segment name passes on
        ''' its own, so the instruments of every segment are added.
        ''' </summary>
        Public Sub FillInstrumentNamesBasedOnExchangeNMarket(ByRef pcboInstrumentName As ComboBox, ByVal pstrExchangeId As String, ByVal pstrMarketId As String, Optional ByVal pblnAddBlankValue As Boolean = False)
            'to fill Category Instrument Name  based on ex,seg n market 
            Dim lintSegmentCtr As Integer = Nothing
            Dim lstrSegmentId As String = ""
            Dim lstrExchange As String = ""
            Dim lstrSegment As String = ""
            Dim lstrMarket As String = ""
            pcboInstrumentName.Items.Clear()

            If pblnAddBlankValue Then pcboInstrumentName.Items.Add("")
            lstrSegmentId = ""
            lstrExchange = ""
            lstrExchange = GetExchangeString(pstrExchangeId)
            lstrMarket = GetMarketString(pstrMarketId)

            ' Walks segment positions 1 to mintMaxSegmentId. A position past the end of SEGMENTS
            ' makes GetSegmentString return "", which passes as a wildcard, and
            ' GetInstrumentNameBasedOnSegment then adds nothing for that position.
            For lintSegmentCtr = 1 To mintMaxSegmentId
                lstrSegmentId = GetSegmentString(lintSegmentCtr.ToString)
                If ValidEMSCombination(lstrExchange, lstrSegmentId, lstrMarket) = "" Then
                    pcboInstrumentName.Items.AddRange(GetInstrumentNameBasedOnSegment(CStr(lintSegmentCtr), pstrMarketId))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Makes the same selection as the ComboBox overload above, but returns the names as a
        ''' String array so callers without a combo can use the list.
        ''' </summary>
        Public Function FillInstrumentNamesBasedOnExchangeNMarket(ByVal pstrExchangeId As String, ByVal pstrMarketId As String, Optional ByVal pblnAddBlankValue As Boolean = False) As String()
            Dim astrInstrumentArray As New ArrayList
            Dim lstrSegmentId As String = ""
            Dim lstrExchange As String = ""
            Dim lstrSegment As String = ""
            Dim lstrMarket As String = ""
            Dim lintSegmentCtr As Integer = Nothing
            If pblnAddBlankValue Then astrInstrumentArray.Add("")
            lstrSegmentId = ""
            lstrExchange = ""
            lstrExchange = GetExchangeString(pstrExchangeId)
            lstrMarket = GetMarketString(pstrMarketId)

            For lintSegmentCtr = 1 To mintMaxSegmentId
                lstrSegmentId = GetSegmentString(lintSegmentCtr.ToString)
                If ValidEMSCombination(lstrExchange, lstrSegmentId, lstrMarket) = "" Then
                    astrInstrumentArray.AddRange(GetInstrumentNameBasedOnSegment(CStr(lintSegmentCtr), pstrMarketId))
                End If
            Next
            ' ArrayList.ToArray with GetType(String) yields a typed String array, and the optional
            ' blank entry stays at index 0.
            Return CType(astrInstrumentArray.ToArray(GetType(String)), String())
        End Function

        ''' <summary>
        ''' Chooses option type entries from the exchange ID and the instrument name prefix, then
        ''' selects the first entry. An exchange outside both ID groups gets no entries apart from
        ''' the optional blank, and the combo stays enabled. pblnGoverEnableDisable only controls
        ''' whether the combo is disabled when "XX" is the sole choice.
        ''' </summary>
        Public Sub FillOptionTypesBasedOnExchange(ByRef pcboOptionType As ComboBox, ByVal pstrExchangeId As String, Optional ByVal pstrInstrumentName As String = "", Optional ByVal pblnFirstValueBlank As Boolean = False, Optional ByVal pblnGoverEnableDisable As Boolean = True)
            Dim astrOptionTypeArray As New ArrayList
            pcboOptionType.Items.Clear()
            pcboOptionType.Enabled = True
            If pblnFirstValueBlank Then astrOptionTypeArray.Add("")
            ' The last exchange is resolved by name through GetExchangeId. That depends on the
            ' shared Exchange array still holding EX_USE at a position whose ID slot is loaded;
            ' otherwise the call yields "0".
            If pstrExchangeId = EX_BSE_VALUE OrElse pstrExchangeId = EX_NSE_VALUE OrElse pstrExchangeId = EX_INDIAINX_VALUE OrElse pstrExchangeId = EX_DGCX_VALUE OrElse pstrExchangeId = GetExchangeId(EX_USE) Then
                If Not pstrInstrumentName Is Nothing AndAlso pstrInstrumentName.Length > 0 Then
                    ' Each option prefix pair yields the same CE and PE pair. StartsWith is
                    ' case-sensitive, so a lower-case instrument name falls through to the XX
                    ' branch.
                    If pstrInstrumentName.StartsWith("OPTSTK") Or pstrInstrumentName.StartsWith("CPOSTK") Then
                        astrOptionTypeArray.Add("CE")
                        astrOptionTypeArray.Add("PE")
                    ElseIf pstrInstrumentName.StartsWith("OPTIDX") Or pstrInstrumentName.StartsWith("CPOIDX") Then
                        astrOptionTypeArray.Add("CE")
                        astrOptionTypeArray.Add("PE")
                    ElseIf pstrInstrumentName.StartsWith("OPTCUR") Or pstrInstrumentName.StartsWith("CPOCUR") Then
                        astrOptionTypeArray.Add("CE")
                        astrOptionTypeArray.Add("PE")
                    ElseIf pstrInstrumentName.StartsWith("OPTCOM") Or pstrInstrumentName.StartsWith("CPOCOM") Then
                        astrOptionTypeArray.Add("CE")
                        astrOptionTypeArray.Add("PE")
                    Else
                        ' Any non-empty instrument name that starts with none of the option
                        ' prefixes lands here and gets XX alone.
                        astrOptionTypeArray.Add("XX")
                        If pblnGoverEnableDisable Then
                            pcboOptionType.Enabled = False
                        End If

                    End If
                Else
                    ' With no instrument name all three entries are offered, and the combo stays
                    ' enabled.
                    astrOptionTypeArray.Add("XX")
                    astrOptionTypeArray.Add("CE")
                    astrOptionTypeArray.Add("PE")
                End If
            ElseIf pstrExchangeId = EX_NMCE_VALUE OrElse pstrExchangeId = EX_NCDEX_VALUE Then
                ' These two exchange IDs get XX only, whatever the instrument name.
                astrOptionTypeArray.Add("XX")
                If pblnGoverEnableDisable Then
                    pcboOptionType.Enabled = False
                End If
            End If
            pcboOptionType.Items.AddRange(CType(astrOptionTypeArray.ToArray(GetType(String)), String()))
            If pcboOptionType.Items.Count > 0 Then
                ' Selecting index 0 makes the blank entry the default when pblnFirstValueBlank is
                ' True. With an empty list, SelectedIndex is left as it was after Clear.
                pcboOptionType.SelectedIndex = 0
            End If
        End Sub

        ''' <summary>
        ''' Maps a segment ID to the upper-cased instrument type names it carries, and an unknown
        ''' segment ID returns an empty array. Only the futures segment looks at the market. The
        ''' currency market gives the currency future alone, any other market gives the interest,
        ''' index and stock futures, and no market gives all four.
        ''' </summary>
        Public Shared Function GetInstrumentNameBasedOnSegment(ByVal pstrSegmentId As String, Optional ByVal pstrMarketId As String = "") As String()
            Dim astrInstrumentArray As New ArrayList

            If pstrSegmentId = SGT_FUTURES_VALUE Then
                ' Pass an empty string rather than Nothing for the market, because the value is
                ' trimmed here without a null check.
                If pstrMarketId.Trim.Length > 0 Then
                    If pstrMarketId = MKT_CURRENCY_VALUE Then
                        astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_CURRENCY.ToUpper)
                    Else
                        astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_INT.ToUpper)
                        astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_INDEX.ToUpper)
                        astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_STOCK.ToUpper)
                    End If
                Else
                    astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_INT.ToUpper)
                    astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_INDEX.ToUpper)
                    astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_STOCK.ToUpper)
                    astrInstrumentArray.Add(INSTRUMENT_TYPE_FUTURE_CURRENCY.ToUpper)
                End If
            ElseIf pstrSegmentId = SGT_OPTIONS_VALUE Then
                astrInstrumentArray.Add(INSTRUMENT_TYPE_OPTION_INDEX.ToUpper)
                astrInstrumentArray.Add(INSTRUMENT_TYPE_OPTION_STOCK.ToUpper)
            ElseIf pstrSegmentId = SGT_COMM_CASH_VALUE Then
                astrInstrumentArray.Add(INSTRUMENT_TYPE_COMMODITY_CASH.ToUpper)
            ElseIf pstrSegmentId = SGT_COMM_FUTURES_VALUE Then
                astrInstrumentArray.Add(INSTRUMENT_TYPE_COMMODITY_FUTURE.ToUpper)
            ElseIf pstrSegmentId = SGT_COMM_OPTIONS_VALUE Then
                astrInstrumentArray.Add(INSTRUMENT_TYPE_COMMODITY_OPTION.ToUpper)
            End If

            Return CType(astrInstrumentArray.ToArray(GetType(String)), String())
        End Function

        ''' <summary>
        ''' Maps an instrument type name to a segment ID, returning -1 when nothing matches. A
        ''' missing or blank instrument name with a non-blank symbol is taken as equity, and blank
        ''' on both gives -1. Example: (Nothing, "ABC") gives SGT_EQUITY_VALUE, while (" ", "")
        ''' gives -1.
        ''' </summary>
        Public Shared Function GetSegment(ByVal pstrInstrumentName As String, ByVal pstrSymbol As String) As Integer
            Dim lintInstrumentID As Integer = -1
            If pstrInstrumentName Is Nothing Then
                If Not pstrSymbol Is Nothing Then
                    If pstrSymbol.Trim.Length > 0 Then
                        lintInstrumentID = SGT_EQUITY_VALUE
                    End If
                End If
            Else
                ' Trimming and upper-casing first makes the comparisons below ignore case and
                ' surrounding spaces, since each constant is upper-cased too.
                pstrInstrumentName = pstrInstrumentName.Trim.ToUpper
                If pstrInstrumentName.Length = 0 Then
                    If Not pstrSymbol Is Nothing Then
                        If pstrSymbol.Trim.Length > 0 Then
                            lintInstrumentID = SGT_EQUITY_VALUE
                        End If
                    End If
                ElseIf pstrInstrumentName = INSTRUMENT_TYPE_FUTURE_INDEX.ToUpper OrElse pstrInstrumentName = INSTRUMENT_TYPE_FUTURE_STOCK.ToUpper OrElse pstrInstrumentName = INSTRUMENT_TYPE_FUTURE_INT.ToUpper OrElse pstrInstrumentName = INSTRUMENT_TYPE_FUTURE_CURRENCY.ToUpper Then
                    lintInstrumentID = SGT_FUTURES_VALUE
                ElseIf pstrInstrumentName = INSTRUMENT_TYPE_OPTION_INDEX.ToUpper OrElse pstrInstrumentName = INSTRUMENT_TYPE_OPTION_STOCK.ToUpper Then
                    lintInstrumentID = SGT_OPTIONS_VALUE
                ElseIf pstrInstrumentName = INSTRUMENT_TYPE_COMMODITY_CASH.ToUpper OrElse pstrInstrumentName = "COM" Then
                    lintInstrumentID = SGT_COMM_CASH_VALUE
                ElseIf pstrInstrumentName = INSTRUMENT_TYPE_COMMODITY_FUTURE.ToUpper Then
                    lintInstrumentID = SGT_COMM_FUTURES_VALUE
                ElseIf pstrInstrumentName = INSTRUMENT_TYPE_COMMODITY_OPTION.ToUpper Then
                    lintInstrumentID = SGT_COMM_OPTIONS_VALUE
                End If
            End If
            Return lintInstrumentID
        End Function

#End Region

#Region " GET EXCHANGE, MARKET AND SEGMENT ID BASED ON THE TEXT VALUE "

        ''' <summary>
        ''' Returns the ID stored in mArrExchangesID at the position where the combo text matches an
        ''' EXCHANGES entry, trimmed and case-insensitive. Blank text or no match returns "0". An
        ''' exception, such as an unloaded ID array or a name position beyond its end, is logged and
        ''' returns Nothing. Example: text matching EXCHANGES(2) returns mArrExchangesID(2) as text.
        ''' </summary>
        Public Function GetExchangeId(ByRef pcboExchange As ComboBox) As String
            Dim lintCounter As Integer = Nothing
            Dim lstrExchangeId As String = Nothing
            Try
                ' The Integer 0 becomes the string "0" through implicit conversion, and callers
                ' compare against "0" to detect the nothing-chosen case.
                lstrExchangeId = 0
                If pcboExchange.Text.Trim = "" Then Return lstrExchangeId

                For lintCounter = 0 To EXCHANGES.Length - 1
                    If EXCHANGES(lintCounter).Trim.ToUpper.Equals(pcboExchange.Text.Trim.ToUpper) Then
                        ' The name list is walked from 0, so matching the "All" entry returns
                        ' mArrExchangesID(0), the slot every other loop skips.
                        lstrExchangeId = mArrExchangesID(lintCounter)
                        Exit For
                    End If
                Next
                Return lstrExchangeId
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
            End Try
            Return Nothing

        End Function

        ''' <summary>
        ''' Performs the same lookup as the ComboBox overload but takes the name directly, and
        ''' Nothing or blank returns "0". ValidEMSCombination, ValidCategoryEMSCombination and
        ''' FillOptionTypesBasedOnExchange use this overload to get exchange IDs.
        ''' </summary>
        Public Function GetExchangeId(ByVal pstrExchange As String) As String
            Dim lintCounter As Integer = Nothing
            Dim lstrExchangeId As String = Nothing
            Try
                lstrExchangeId = 0
                If Not pstrExchange Is Nothing Then
                    If pstrExchange.Trim = "" Then Return lstrExchangeId
                Else
                    Return lstrExchangeId
                End If
                For lintCounter = 0 To EXCHANGES.Length - 1
                    If EXCHANGES(lintCounter).Trim.ToUpper.Equals(pstrExchange.Trim.ToUpper) Then
                        lstrExchangeId = mArrExchangesID(lintCounter)
                        Exit For
                    End If
                Next
                Return lstrExchangeId
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike the exchange lookup, the market ID is simply the position of the matching name in
        ''' MARKETS, returned as text, and no ID array is consulted. Blank or unmatched text gives
        ''' "0", the same value as matching "All".
        ''' </summary>
        Public Function GetMarketId(ByRef pcboMarket As ComboBox) As String
            Dim lintCounter As Integer = Nothing
            Dim lstrMarketId As String = Nothing
            Try
                lstrMarketId = 0
                If pcboMarket.Text.Trim = "" Then Return lstrMarketId

                For lintCounter = 0 To MARKETS.Length - 1
                    If MARKETS(lintCounter).Trim.ToUpper.Equals(pcboMarket.Text.Trim.ToUpper) Then
                        lstrMarketId = lintCounter
                        Exit For
                    End If
                Next
                Return lstrMarketId
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' String overload used by the validation routines and IsValidMarket. Both sides are
        ''' upper-cased, but only the input is trimmed.
        ''' </summary>
        Public Function GetMarketId(ByVal pstrMarket As String, Optional ByVal pstrInstrumentType As String = "") As String
            'Added for Market-Instrument Combination
            Dim lintCounter As Integer = Nothing
            Dim lstrMarketId As String = 0
            If Not pstrMarket Is Nothing Then
                If pstrMarket.Trim = "" Then Return lstrMarketId
            Else
                Return lstrMarketId
            End If

            Try
                For lintCounter = 0 To MARKETS.Length - 1
                    If MARKETS(lintCounter).ToUpper.Equals(pstrMarket.Trim.ToUpper) Then
                        lstrMarketId = lintCounter
                        Exit For
                    End If
                Next
                Return lstrMarketId
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The segment ID is the position of the matching name in SEGMENTS, returned as text. Blank
        ''' or unmatched text gives "0".
        ''' </summary>
        Public Function GetSegmentId(ByRef pcboSegment As ComboBox) As String
            Dim lintCounter As Integer = Nothing
            Dim lstrSegmentId As String = 0
            Try
                If pcboSegment.Text.Trim = "" Then Return lstrSegmentId
                For lintCounter = 0 To SEGMENTS.Length - 1
                    If SEGMENTS(lintCounter).Trim.ToUpper.Equals(pcboSegment.Text.Trim.ToUpper) Then
                        lstrSegmentId = lintCounter
                        Exit For
                    End If
                Next
                Return lstrSegmentId
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Used by IS_DeliverySegmentName, IsValidSegment and the validation routines. A name
        ''' matches regardless of case and of spaces around the input.
        ''' </summary>
        Public Function GetSegmentId(ByVal pstrSegment As String) As String
            'Added for Segment-Instrument Combination
            Dim lintCounter As Integer = Nothing
            Dim lstrSegmentId As String = 0
            If Not pstrSegment Is Nothing Then
                If pstrSegment.Trim = "" Then Return lstrSegmentId
            Else
                Return lstrSegmentId
            End If

            Try
                For lintCounter = 0 To SEGMENTS.Length - 1
                    If SEGMENTS(lintCounter).ToUpper.Equals(pstrSegment.Trim.ToUpper) Then
                        lstrSegmentId = lintCounter
                        Exit For
                    End If
                Next
                Return lstrSegmentId
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
            End Try
            Return Nothing
        End Function

#End Region

#Region " GET EXCHANGE, MARKET AND SEGMENT NAME BASED ON THE ID VALUE "

        ''' <summary>
        ''' Turns an exchange ID back into its name. The ID must parse as a positive number and
        ''' appear in mArrExchangesID at position 1 or later, and the ID itself is then used as the
        ''' position in EXCHANGES. Anything else yields an empty string, including text CDbl cannot
        ''' parse or an ID beyond the end of EXCHANGES.
        ''' </summary>
        Public Function GetExchangeString(ByVal pstrExchangeId As String) As String
            Dim lstrExchange As String = ""
            Try
                ' AndAlso short-circuits, so CDbl runs only on non-blank text. "0" and negative
                ' values stop here and return "".
                If Not pstrExchangeId Is Nothing AndAlso pstrExchangeId.Trim.Length > 0 AndAlso CDbl(pstrExchangeId.Trim) > 0 Then
                    If IsValidExchange(pstrExchangeId) Then
                        ' Example: if 3 is present anywhere from position 1 of mArrExchangesID,
                        ' the result is EXCHANGES(3), whichever slot actually held the 3.
                        lstrExchange = EXCHANGES(CInt(pstrExchangeId))
                    Else
                        lstrExchange = ""
                    End If
                End If
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
                lstrExchange = ""
            End Try
            Return lstrExchange
        End Function

        ''' <summary>
        ''' Mirrors GetExchangeString for markets. A positive ID accepted by IsValidMarket is used
        ''' as the position in MARKETS, and any other input returns an empty string.
        ''' </summary>
        Public Function GetMarketString(ByVal pstrMarketId As String) As String
            Dim lstrMarket As String = ""
            Try
                If Not pstrMarketId Is Nothing AndAlso pstrMarketId.Trim.Length > 0 AndAlso CDbl(pstrMarketId.Trim) > 0 Then
                    If IsValidMarket(pstrMarketId) Then
                        lstrMarket = MARKETS(CInt(pstrMarketId))
                    Else
                        lstrMarket = ""
                    End If
                End If
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
                lstrMarket = ""
            End Try
            Return lstrMarket
        End Function

        ''' <summary>
        ''' Applies only the positive-number test, with no availability check, so any position
        ''' inside SEGMENTS returns its name. An out-of-range position throws inside the Try and
        ''' comes back as an empty string.
        ''' </summary>
        Public Function GetSegmentString(ByRef pstrSegmentId As String) As String
            Dim lstrSegment As String = ""
            Try
                If Not pstrSegmentId Is Nothing AndAlso pstrSegmentId.Trim.Length > 0 AndAlso CDbl(pstrSegmentId.Trim) > 0 Then
                    lstrSegment = SEGMENTS(CInt(pstrSegmentId))
                End If
            Catch ex As Exception
                Logger.WriteLog(ex.StackTrace)
                Logger.WriteLog(ex.Message)
                lstrSegment = ""
            End Try
            Return lstrSegment
        End Function
#End Region

#Region " SET EXCHANGE, MARKET AND SEGMENT ID VALUE IN THE RESPECTIVE TEXT BOX "

        ''' <summary>
        ''' Shows the exchange name for an ID in the combo, falling back to the "All" entry when the
        ''' ID is blank, zero, non-numeric or not found.
        ''' </summary>
        Public Sub SetExchangeId(ByRef pcboExchange As ComboBox, ByVal pstrValue As String)
            Dim lintCounter As Integer = Nothing
            Dim lstrExchangeText As String = Exchange(0)
            Try
                ' Comparing the trimmed text with 0 converts it to a number, so "0" and "0.0" both
                ' count as zero, while non-numeric text throws. The Catch swallows that exception
                ' and the Finally still writes the fallback name. Exit Sub also passes through
                ' Finally, so the text is assigned a second time with the same value.
                If pstrValue Is Nothing OrElse pstrValue.Trim.Length = 0 OrElse pstrValue.Trim = 0 Then
                    pcboExchange.Text = lstrExchangeText
                    Exit Sub
                End If

                For lintCounter = 0 To mArrExchangesID.Length - 1
                    ' The match is exact text against each slot's ToString, starting at position
                    ' 0, so "03" does not find a slot holding 3.
                    If pstrValue = mArrExchangesID(lintCounter).ToString Then
                        lstrExchangeText = EXCHANGES(lintCounter)
                        Exit For
                    End If
                Next
            Catch ex As System.Exception
            Finally
                pcboExchange.Text = lstrExchangeText
            End Try
        End Sub

        ''' <summary>
        ''' Finds the matrix cell that holds the given value and shows the name of that cell's
        ''' market column, falling back to MARKETS(0).
        ''' </summary>
        Public Sub SetMarketId(ByRef pcboMarket As ComboBox, ByVal pstrValue As String)
            Dim lintCounter As Integer = Nothing
            Dim lstrMarketText As String = MARKETS(0)
            Dim intI As Int32 = Nothing
            Dim intK As Integer = Nothing
            Try
                If pstrValue Is Nothing OrElse pstrValue.Trim.Length = 0 OrElse pstrValue.Trim = 0 Then
                    pcboMarket.Text = lstrMarketText
                    Exit Sub
                End If

                For intI = 1 To mArrExchangesID.Length - 1
                    For intK = 1 To mintMaxMarketId
                        If mArrMarketsID(intI, intK).ToString = pstrValue Then
                            lstrMarketText = MARKETS(intK)
                            ' Exit For leaves only the inner market loop, so the outer loop
                            ' continues through the remaining exchange rows. A later row with a
                            ' matching cell sets the text again, so the last matching row decides
                            ' the result.
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception
            Finally
                ' Assigns only when the text differs, unlike the exchange and segment setters,
                ' which always assign.
                If pcboMarket.Text <> lstrMarketText Then pcboMarket.Text = lstrMarketText
            End Try
        End Sub

        Public Sub SetSegmentId(ByRef pcboSegment As ComboBox, ByVal pstrValue As String)
            Dim lintCounter As Integer = Nothing
            Dim lstrSegmentText As String = Segment(0)
            Try
                If pstrValue Is Nothing OrElse pstrValue.Trim.Length = 0 OrElse pstrValue.Trim = 0 Then
                    pcboSegment.Text = lstrSegmentText
                    Exit Sub
                End If

                For lintCounter = 0 To SEGMENTS.Length - 1
                    ' Segment IDs are positions, so the value is converted with CDbl and compared
                    ' with each position; "2" and "2.0" both select SEGMENTS(2). Non-numeric or
                    ' out-of-range values leave the Segment(0) fallback.
                    If CDbl(pstrValue) = lintCounter Then
                        lstrSegmentText = SEGMENTS(lintCounter)
                        Exit For
                    End If
                Next
            Catch ex As System.Exception
            Finally
                pcboSegment.Text = lstrSegmentText
            End Try
        End Sub

#End Region

#Region " COMMON FUNCTIONS "

        ''' <summary>
        ''' Checks whether the named exchange, segment and market fit together, returning "" when
        ''' they do or a message naming the pair or triple that failed. A name counts as unspecified
        ''' when it is exactly "ALL" or empty, compared case-sensitively. No lookup happens when at
        ''' most one name is given. With two or three, their IDs are concatenated in the order
        ''' exchange, market, segment, skipping the unspecified one, and searched in the matching
        ''' list.
        ''' </summary>
        Public Function ValidEMSCombination(ByVal pstrExchange As String, ByVal pstrSegment As String, ByVal pstrMarket As String) As String
            Dim lstrSearchStr As String
            ' Each entry is ID text joined with no separator. Example: exchange ID "1", market
            ' position "10" and segment position "4" make "1104", which is in this list.
            Dim lstrValid_EMS_CombinationArray() As String = {"111", "122", "123", "142", "1104", "1105", "1106", _
                                                          "211", "222", "223", "242", "334", "335", "336", "434", _
                                                          "435", "436", "534", "535", "536", "542", "634", "635", _
                                                          "636", "742"}
            Dim lstrValid_EM_CombinationArray() As String = {"11", "12", "14", "110", "21", "22", "24", "33", "43", "53", "63", "74", "16"}
            Dim lstrValid_ES_CombinationArray() As String = {"12", "14", "15", "16", "22", "23", "34", "35", "36", "44", "45", "46", _
                                                             "52", "54", "55", "56", "64", "65", "66", "72"}
            Dim lstrValid_MS_CombinationArray() As String = {"11", "22", "23", "34", "35", "36", "42"}

            Dim lintCounter As Integer = Nothing
            Dim lintCounter1 As Integer = Nothing
            Dim lintCounter2 As Integer = Nothing
            Dim lintCounter3 As Integer = Nothing

            ' These first four branches cover the cases of no name or exactly one name given, and
            ' all of them return valid without consulting any list.
            If (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                Return ""
            ElseIf (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                Return ""
            ElseIf (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                Return ""
            ElseIf (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "") Then
                Return ""
            ElseIf (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "") Then
                ' Exchange and market are given, with the segment unspecified. Example: an
                ' exchange whose ID is "2" and the market at position 4 give "24", which is found
                ' in the exchange-market list, so the result is "".
                lstrSearchStr = GetExchangeId(pstrExchange) & GetMarketId(pstrMarket)
                For lintCounter2 = 0 To lstrValid_EM_CombinationArray.Length - 1
                    If lstrValid_EM_CombinationArray(lintCounter2) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Exchange-Market"
            ElseIf (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                ' Exchange and segment: the exchange ID text comes first, then the segment
                ' position. For example, exchange "3" with segment 6 gives "36", which is
                ' accepted.
                lstrSearchStr = GetExchangeId(pstrExchange) & GetSegmentId(pstrSegment)
                For lintCounter1 = 0 To lstrValid_ES_CombinationArray.Length - 1
                    If lstrValid_ES_CombinationArray(lintCounter1) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Exchange-Segment"
            ElseIf (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "") Then
                ' Market and segment, with the market position placed first. Market 2 with segment
                ' 3 gives "23", which is accepted.
                lstrSearchStr = GetMarketId(pstrMarket) & GetSegmentId(pstrSegment)
                For lintCounter3 = 0 To lstrValid_MS_CombinationArray.Length - 1
                    If lstrValid_MS_CombinationArray(lintCounter3) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Market-Segment"
            Else
                ' With three names each either given or not, every other mix has been handled
                ' above, so the Else is exactly the all-three-given case.
                lstrSearchStr = GetExchangeId(pstrExchange) & GetMarketId(pstrMarket) & GetSegmentId(pstrSegment)
                For lintCounter = 0 To lstrValid_EMS_CombinationArray.Length - 1
                    If lstrValid_EMS_CombinationArray(lintCounter) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Exchange-Market-Segment"
            End If
        End Function

        ''' <summary>
        ''' Category-aware version of ValidEMSCombination. GetCategory converts the category and
        ''' places it first in the search string, followed by exchange ID, market position and
        ''' segment position for whichever are given. Branches exist only where the category is a
        ''' wildcard with at most one other name, or where the category is given. Any other mix
        ''' falls through to the final check.
        ''' </summary>
        Public Function ValidCategoryEMSCombination(ByVal pstrCategory As String, ByVal pstrExchange As String, ByVal pstrSegment As String, ByVal pstrMarket As String, Optional ByVal pblnCategoryWise As Boolean = False) As String
            Dim lstrSearchStr As String
            Dim lstrValid_CEMS_CombinationArray() As String = {"1111", "1122", "1123", "1142", _
                                                               "1211", "1222", "1223", "1242", "1742", "1542", _
                                                               "2334", "2335", "2336", "2434", _
                                                               "2435", "2436", "2534", "2535", "2536", _
                                                               "21104", "21105", "21106"}
            Dim lstrValid_CE_CombinationArray() As String = {"11", "12", "17", "15", "21", "23", "24", "25", "26", "28"}
            Dim lstrValid_CEM_CombinationArray() As String = {"111", "112", "114", "121", "122", "124", "174", "154", _
                                                             "233", "243", "253", "263", "283", "2110"}
            Dim lstrValid_CES_CombinationArray() As String = {"111", "112", "113", "122", "123", "172", "152", "234", "235", "236", "244", "245", "246", "254", "255", "256", _
                                                                  "214", "215", "216", "264", "265", "266", "282", "283", "285"}
            Dim lstrValid_CMS_CombinationArray() As String = {"111", "122", "123", "142", "234", "235", "236", "2104", "2105", "2106"}
            Dim lstrValid_CM_CombinationArray() As String = {"11", "12", "14", "23", "210"}
            Dim lstrValid_CS_CombinationArray() As String = {"11", "12", "13", "24", "25", "26"}
            Dim lintCounter As Integer
            Dim lintCounter1 As Integer
            Dim lintCounter2 As Integer
            Dim lintCounter3 As Integer
            Dim lintCounter4 As Integer

            ' Category unspecified, with at most one other name: accepted without lookup.
            If (pstrCategory = "" OrElse pstrCategory = "ALL") AndAlso (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                Return ""
            ElseIf (pstrCategory = "" OrElse pstrCategory = "ALL") AndAlso (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                Return ""
            ElseIf (pstrCategory = "" OrElse pstrCategory = "ALL") AndAlso (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                Return ""
            ElseIf (pstrCategory = "" OrElse pstrCategory = "ALL") AndAlso (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "") Then
                Return ""
            ElseIf (pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then

                ' Example: a category that GetCategory turns into "2", with an exchange whose ID
                ' is "3", gives "23", which the category-exchange list accepts.
                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetExchangeId(pstrExchange)
                For lintCounter2 = 0 To lstrValid_CE_CombinationArray.Length - 1
                    If lstrValid_CE_CombinationArray(lintCounter2) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Category-Exchange"
            ElseIf (pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "") Then
                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetMarketId(pstrMarket)
                For lintCounter3 = 0 To lstrValid_CM_CombinationArray.Length - 1
                    If lstrValid_CM_CombinationArray(lintCounter3) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Category-Market"
            ElseIf (pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then

                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetSegmentId(pstrSegment)
                For lintCounter4 = 0 To lstrValid_CS_CombinationArray.Length - 1

                    If lstrValid_CS_CombinationArray(lintCounter4) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Category-Segment"
            ElseIf ((pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment = "ALL" OrElse pstrSegment = "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "")) Then
                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetExchangeId(pstrExchange) & GetMarketId(pstrMarket)
                For lintCounter2 = 0 To lstrValid_CEM_CombinationArray.Length - 1
                    If lstrValid_CEM_CombinationArray(lintCounter2) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Category-Exchange-Market"
            ElseIf (pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket = "ALL" OrElse pstrMarket = "") Then
                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetExchangeId(pstrExchange) & GetSegmentId(pstrSegment)
                For lintCounter3 = 0 To lstrValid_CES_CombinationArray.Length - 1
                    If lstrValid_CES_CombinationArray(lintCounter3) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Category-Exchange-Segment"
            ElseIf ((pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange = "ALL" OrElse pstrExchange = "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "")) Then
                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetMarketId(pstrMarket) & GetSegmentId(pstrSegment)
                For lintCounter1 = 0 To lstrValid_CMS_CombinationArray.Length - 1
                    If lstrValid_CMS_CombinationArray(lintCounter1) = lstrSearchStr Then
                        Return ""
                    End If
                Next
                Return "Invalid combination of Category-Market-Segment"
            ElseIf (pstrCategory <> "ALL" AndAlso pstrCategory <> "") AndAlso (pstrExchange <> "ALL" AndAlso pstrExchange <> "") AndAlso (pstrSegment <> "ALL" AndAlso pstrSegment <> "") AndAlso (pstrMarket <> "ALL" AndAlso pstrMarket <> "") Then
                ' All four are given. A miss here does not return inside the branch but drops to
                ' the final check below, which reports the four-way message.
                lstrSearchStr = GetCategory(pstrCategory.Trim) & GetExchangeId(pstrExchange) & GetMarketId(pstrMarket) & GetSegmentId(pstrSegment)
                For lintCounter = 0 To lstrValid_CEMS_CombinationArray.Length - 1
                    If lstrValid_CEMS_CombinationArray(lintCounter) = lstrSearchStr Then
                        Return ""
                    End If
                Next

            End If
            ' Reached when the four-way lookup misses or when no branch matched. With a category
            ' given, this reports invalid; for example, a category with exchange, segment and
            ' market all blank matches no branch and lands here. With the category unspecified,
            ' any mix of two or more other names reaches here and is accepted without any lookup.
            If pstrCategory <> "ALL" AndAlso pstrCategory <> "" Then
                Return "Invalid combination of Category-Exchange-Market-Segment"
            End If
            Return ""
        End Function

#End Region

        ''' <summary>
        ''' Shared mapping from an instrument type name to a segment ID. It compares the trimmed,
        ''' upper-cased name against the instrument type constants, and anything unlisted falls to
        ''' the Else. A Nothing name skips the mapping and returns 0. An exception shows an error
        ''' dialog through MyMessage and also returns 0.
        ''' </summary>
        Public Shared Function GetSegmentIDBasedonInstrument(ByVal pstrInstrumentType As String, Optional ByVal pstrIntrDelvFlag As String = "N") As Integer
            Dim lintSegmentId As Integer = Nothing
            Try
                If Not pstrInstrumentType Is Nothing Then
                    If pstrInstrumentType.Trim.Length = 0 Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_FUTURE_INDEX.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_FUTURE_STOCK.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_FUTURE_INT.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_FUTURE_CURRENCY.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_FUTURE_IRD.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_FUTURE_IRT.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_FUTURE_INDEX.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_FUTURE_STOCK.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_COMMODITY_FUTURE.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_FUTURE_CURRENCY.ToUpper Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_SLB_FUTURE.ToUpper Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_REIT.ToUpper OrElse pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_INVIT.ToUpper OrElse pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_ETF.ToUpper OrElse pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_GDR.ToUpper OrElse pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_EQUITY.ToUpper Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_OPTION_INDEX.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_OPTION_STOCK.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_OPTION_CURRENCY OrElse _
                    pstrInstrumentType.Trim.ToUpper = "OPTINT".ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_OPTION_INDEX.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_OPTION_STOCK.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_COMMODITY_OPTION.ToUpper OrElse _
                    pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_CMP_OPTION_CURRENCY.ToUpper Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_COMMODITY_CASH.ToUpper OrElse pstrInstrumentType.Trim.ToUpper = "COM" Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_COMMODITY_FUTURE.ToUpper Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_COMMODITY_OPTION.ToUpper Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_WDM Then
                        lintSegmentId = 10
                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_OFS Then
                        lintSegmentId = 10

                    ElseIf pstrInstrumentType.Trim.ToUpper = INSTRUMENT_TYPE_ITP Then
                        lintSegmentId = 10

                    Else
                        lintSegmentId = 10
                    End If
                    ' With the flag exactly "Y", a result equal to any of the five listed segment
                    ' constants is replaced with 2. Other results pass through unchanged.
                    If pstrIntrDelvFlag = "Y" Then
                        If lintSegmentId = SGT_FUTURES_VALUE Then
                            lintSegmentId = 2
                        ElseIf lintSegmentId = SGT_OPTIONS_VALUE Then
                            lintSegmentId = 2
                        ElseIf lintSegmentId = SGT_COMM_CASH_VALUE Then
                            lintSegmentId = 2
                        ElseIf lintSegmentId = SGT_COMM_FUTURES_VALUE Then
                            lintSegmentId = 2
                        ElseIf lintSegmentId = SGT_COMM_OPTIONS_VALUE Then
                            lintSegmentId = 2
                        End If
                    End If
                    Return lintSegmentId
                End If
            Catch ex As Exception
                MyMessage.Show(ex.Message, "Error in getting Segment id based on Instrument", "", "UtilityEms", CustomDialogIcons.Error)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Returns 10 at once for a Nothing, blank or zero segment ID. Otherwise it scans the
        ''' segment matrix for the first cell equal to the ID and checks the instrument name for the
        ''' CUR, IRD, IRT, SLBINS, WDMINS and ITPINS substrings. Each of those paths, and the
        ''' fall-through when no cell matches, returns 10.
        ''' </summary>
        Public Function GetMarketIDBasedOnSegmentNInstrumentName(ByVal pstrSegmentId As String, ByVal pstrInstrumentName As String) As Integer
            Dim lintCtr1 As Integer = Nothing
            Dim lintCtr2 As Integer = Nothing
            Dim lintCtr3 As Integer = Nothing
            ' The comparison with 0 converts the text to a number, so the ID must be numeric.
            ' Non-numeric text throws here, and this method has no handler.
            If pstrSegmentId Is Nothing OrElse pstrSegmentId.Trim.Length = 0 OrElse pstrSegmentId = 0 Then
                Return 10
            End If
            For lintCtr1 = 1 To mArrExchangesID.Length - 1
                For lintCtr2 = 1 To mintMaxMarketId
                    For lintCtr3 = 1 To mintMaxSegmentId

                        If mArrSegmentsID(lintCtr1, lintCtr2, lintCtr3) = pstrSegmentId Then
                            If Not String.IsNullOrWhiteSpace(pstrInstrumentName) Then
                                If pstrInstrumentName.Trim.ToUpper.Contains("CUR") OrElse pstrInstrumentName.Trim.ToUpper.Contains("IRD") OrElse pstrInstrumentName.Trim.ToUpper.Contains("IRT") Then
                                    Return 10
                                End If
                                If pstrInstrumentName.Trim.ToUpper.Contains("SLBINS") Then
                                    Return 10
                                End If
                                If pstrInstrumentName.Trim.ToUpper.Contains("WDMINS") Then
                                    Return 10
                                End If
                                If pstrInstrumentName.Trim.ToUpper.Contains("ITPINS") Then
                                    Return 10
                                End If

                            End If
                            Return 10
                        End If
                    Next
                Next
            Next
            Return 10
        End Function

        ''' <summary>
        ''' Returns True when the ID appears in mArrExchangesID at position 1 or later, so position
        ''' 0 is never checked. Each comparison converts the text to a number, so "03" matches a
        ''' slot holding 3. Non-numeric text throws, and the empty Catch turns that into False.
        ''' </summary>
        Public Function IsValidExchange(ByVal pstrExchangeId As String) As Boolean
            Dim lintCtr As Integer = Nothing
            Try
                If pstrExchangeId Is Nothing OrElse pstrExchangeId.Trim.Length = 0 Then Return False
                For lintCtr = 1 To mArrExchangesID.Length - 1
                    If mArrExchangesID(lintCtr) = pstrExchangeId Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
            Finally
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Rather than reading the matrix, this asks GetMarketId for the position of each market
        ''' name from 1 onward and compares that text with the input exactly. Example: "3" is valid
        ''' while MARKETS has at least four entries, but "03" and "0" are not.
        ''' </summary>
        Public Function IsValidMarket(ByVal pstrMarketId As String) As Boolean
            Dim lintCtr3 As Integer = Nothing
            Try
                If pstrMarketId Is Nothing OrElse pstrMarketId.Trim.Length = 0 Then Return False
                For lintCtr3 = 1 To MARKETS.Length - 1
                    If GetMarketId(MARKETS(lintCtr3)) = pstrMarketId Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
            Finally
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Uses the same approach for segments: the text must exactly equal one of the positions 1
        ''' to SEGMENTS.Length - 1, so "2" is valid and "02" is not. It does not consult
        ''' mArrSegmentsID, so it says nothing about availability.
        ''' </summary>
        Public Function IsValidSegment(ByVal pstrSegmentId As String) As Boolean
            Dim lintCtr3 As Integer = Nothing
            Try
                If pstrSegmentId Is Nothing OrElse pstrSegmentId.Trim.Length = 0 Then Return False
                For lintCtr3 = 1 To SEGMENTS.Length - 1
                    If GetSegmentId(Segment(lintCtr3)) = pstrSegmentId Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
            Finally
            End Try
            Return False
        End Function

#Region " ONCHANGE EVENTS FOR GETTING COMBOBOXES FIILED "

        ''' <summary>
        ''' Clears and repopulates the market combo, and the segment combo if one is passed, after
        ''' the exchange selection changes. For no exchange or "All" it uses exchange row 1 and
        ''' market column 10 only, optionally filtered by the category combo. For a chosen exchange
        ''' it uses that exchange's ID as the row, market column 10 and every segment position. The
        ''' matrix cell values serve as positions into MARKETS and SEGMENTS.
        ''' </summary>
        Public Sub OnExchangesChanged(ByRef pcboExchange As System.Windows.Forms.ComboBox, ByRef pcboMarket As System.Windows.Forms.ComboBox, _
            Optional ByRef pcboSegment As System.Windows.Forms.ComboBox = Nothing, Optional ByVal pblnAllFlag As Boolean = True, _
            Optional ByRef pobjCategory As System.Windows.Forms.ComboBox = Nothing, Optional ByVal pblnShowDelivery As [Boolean] = False)
            Dim lintExchangesArrayID As Integer = Nothing
            Dim lintExID As String = GetExchangeId(pcboExchange)

            pcboMarket.Items.Clear()
            pcboMarket.Text = ""
            If Not pcboSegment Is Nothing Then
                pcboSegment.Items.Clear()
                pcboSegment.Text = ""
            End If

            ' VB treats Nothing as equal to "", so a failed exchange lookup also takes this
            ' no-exchange branch.
            If lintExID = "" OrElse lintExID = "0" Then
                Dim lintExchangeCounter As Integer = 1
                Dim lintMarketCounter As Integer = 10
                Dim lintSegmentCounter As Integer = Nothing

                ' With a real category chosen, both additions are gated by
                ' ValidCategoryEMSCombination. For the market check the segment is passed as "",
                ' so only the category, the exchange text and the market are tested there.
                If pobjCategory IsNot Nothing AndAlso pobjCategory.Text <> "" AndAlso pobjCategory.Text <> "ALL" Then
                    If ValidCategoryEMSCombination(pobjCategory.Text, pcboExchange.Text, "", MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter))) = "" Then
                        If Not pcboMarket Is Nothing Then
                            If Not pcboMarket.Items.Contains(MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter))) Then
                                ' With pblnAllFlag True the name is added even when the cell is 0,
                                ' in which case MARKETS(0), the "All" entry, is added. With the
                                ' flag False, only a positive cell adds a market name.
                                If pblnAllFlag Then
                                    pcboMarket.Items.Add(MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter)))
                                ElseIf mArrMarketsID(lintExchangeCounter, lintMarketCounter) > 0 Then
                                    pcboMarket.Items.Add(MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter)))
                                End If
                            End If
                        End If

                        If Not pcboSegment Is Nothing Then
                            lintSegmentCounter = 10
                            If Not (IS_DeliverySegment(lintSegmentCounter) AndAlso Not pblnShowDelivery) Then
                                If ValidCategoryEMSCombination(pobjCategory.Text, pcboExchange.Text, SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter)), MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter))) = "" Then
                                    If Not pcboSegment Is Nothing Then
                                        If Not pcboSegment.Items.Contains(SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter))) Then
                                            If pblnAllFlag Then
                                                pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter)))
                                            ElseIf mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter) > 0 Then
                                                pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter)))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Without a category filter, the fixed cell at row 1, column 10 decides the
                    ' single market entry, and cell (1, 10, 10) decides the single segment entry.
                    If Not pcboMarket Is Nothing Then
                        If Not pcboMarket.Items.Contains(MARKETS(mArrMarketsID(1, 10))) Then
                            If pblnAllFlag Then
                                pcboMarket.Items.Add(MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter)))
                            ElseIf mArrMarketsID(lintExchangeCounter, lintMarketCounter) > 0 Then
                                pcboMarket.Items.Add(MARKETS(mArrMarketsID(lintExchangeCounter, lintMarketCounter)))
                            End If
                        End If
                    End If

                    If Not pcboSegment Is Nothing Then
                        lintSegmentCounter = 10
                        If Not (IS_DeliverySegment(lintSegmentCounter) AndAlso Not pblnShowDelivery) Then
                            If Not pcboSegment.Items.Contains(SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter))) Then
                                If pblnAllFlag Then
                                    pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter)))
                                ElseIf mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter) > 0 Then
                                    pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeCounter, lintMarketCounter, lintSegmentCounter)))
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' The exchange ID is used directly as the row index, so IDs must stay within the
                ' first dimension of the matrices.
                lintExchangesArrayID = CInt(lintExID)
                Dim lintMarktCtr As Integer = 10
                If Not pcboMarket Is Nothing AndAlso Not pcboMarket.Items.Contains(MARKETS(mArrMarketsID(lintExchangesArrayID, lintMarktCtr))) Then
                    If pblnAllFlag Then
                        pcboMarket.Items.Add(MARKETS(mArrMarketsID(lintExchangesArrayID, lintMarktCtr)))
                    ElseIf mArrMarketsID(lintExchangesArrayID, lintMarktCtr) > 0 Then
                        pcboMarket.Items.Add(MARKETS(mArrMarketsID(lintExchangesArrayID, lintMarktCtr)))
                    End If
                End If
                If Not pcboSegment Is Nothing Then
                    lintMarktCtr = 10
                    Dim lintSegmentCounter As Integer = 0
                    ' Starts at segment position 0, unlike FillSegmentCombo, so the cell at
                    ' position 0 is considered too. A zero cell adds "All" when pblnAllFlag is
                    ' True, and Items.Contains suppresses later zero cells.
                    For lintSegmentCounter = 0 To mintMaxSegmentId
                        If Not (IS_DeliverySegment(lintSegmentCounter) AndAlso Not pblnShowDelivery) Then
                            If Not pcboSegment.Items.Contains(SEGMENTS(mArrSegmentsID(lintExchangesArrayID, lintMarktCtr, lintSegmentCounter))) Then
                                If pblnAllFlag Then
                                    pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangesArrayID, lintMarktCtr, lintSegmentCounter)))
                                ElseIf mArrSegmentsID(lintExchangesArrayID, lintMarktCtr, lintSegmentCounter) > 0 Then
                                    pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangesArrayID, lintMarktCtr, lintSegmentCounter)))
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the exchange, market and segment lists for a category. Each exchange name
        ''' accepted with the category is added. Under it, each market accepted with that category
        ''' and exchange is added, and under each newly added market, each segment accepted with all
        ''' four values is added. Delivery segments are hidden unless pblnShowDelivery is True.
        ''' </summary>
        Public Sub OnCategoryChanged(ByRef pcboCategory As System.Windows.Forms.ComboBox, ByRef pcboExchange As System.Windows.Forms.ComboBox, ByRef pcboMarket As System.Windows.Forms.ComboBox, ByRef pcbosegment As System.Windows.Forms.ComboBox, Optional ByVal pblnShowDelivery As [Boolean] = False)
            Dim lstrCategory As String = pcboCategory.Text
            Dim lintExchangesCount As Integer = Nothing
            Dim lintMarketCount As Integer = Nothing
            Dim lintExchangeCtr As Integer = Nothing
            Dim lintMarketCtr As Integer = Nothing
            Dim lintSegmentCtr As Integer = Nothing
            Dim lintSegmentCount As Integer = Nothing
            pcboExchange.Items.Clear()
            pcboMarket.Items.Clear()
            If Not pcbosegment Is Nothing Then
                pcbosegment.Items.Clear()
            End If
            ' Walks every position of the Exchange field from 0, so the "All" entry is also passed
            ' through the category check.
            For lintExchangeCtr = 0 To Exchange.Length() - 1
                If ValidCategoryEMSCombination(lstrCategory, Exchange(lintExchangeCtr), "", "") = "" Then
                    If Not pcboExchange.Items.Contains(Exchange(lintExchangeCtr)) Then
                        pcboExchange.Items.Add(Exchange(lintExchangeCtr))
                        For lintMarketCtr = 0 To MARKETS.Length() - 1
                            If ValidCategoryEMSCombination(lstrCategory, Exchange(lintExchangeCtr), "", Market(lintMarketCtr)) = "" Then
                                ' Markets are explored only when first added. Segments for a
                                ' market are therefore tested only with the first exchange that
                                ' admitted it, and a later exchange offering the same market adds
                                ' no segments for it.
                                If Not pcboMarket.Items.Contains(MARKETS(lintMarketCtr)) AndAlso MARKETS(lintMarketCtr) <> "" Then
                                    pcboMarket.Items.Add(Market(lintMarketCtr))
                                    For lintSegmentCtr = 0 To SEGMENTS.Length - 1
                                        ' The segment position is passed to the delivery test as
                                        ' the segment ID, consistent with positions serving as
                                        ' IDs.
                                        If Not (IS_DeliverySegment(lintSegmentCtr) AndAlso Not pblnShowDelivery) Then
                                            If ValidCategoryEMSCombination(lstrCategory, EXCHANGES(lintExchangeCtr), SEGMENTS(lintSegmentCtr), Market(lintMarketCtr)) = "" Then
                                                If Not pcbosegment Is Nothing AndAlso Not pcbosegment.Items.Contains(Segment(lintSegmentCtr)) Then
                                                    pcbosegment.Items.Add(Segment(lintSegmentCtr))
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Repopulates the segment combo for the current exchange and market in four cases: neither
        ''' chosen, exchange only, market only, or both. The exchange ID and market position index
        ''' the segment matrix directly, and the cell value is used as the position in SEGMENTS for
        ''' the displayed name.
        ''' </summary>
        Public Sub OnMarketChanged(ByRef pcboExchange As System.Windows.Forms.ComboBox, ByRef pcboMarket As System.Windows.Forms.ComboBox, ByRef pcboSegment As System.Windows.Forms.ComboBox, Optional ByVal pblnAllFlag As Boolean = True, Optional ByVal pcboCategory As System.Windows.Forms.ComboBox = Nothing, Optional ByVal pblnShowDelivery As [Boolean] = False)
            Dim lintExchangeID As Integer
            Dim lintMarketID As Integer
            Dim lintSegmentCounter As Integer = Nothing
            Dim lintSegmentArrayCount As Integer = Nothing
            Dim lintExchangeArrayCount As Integer = Nothing
            Dim lintExchangeCounter As Integer = Nothing
            Dim lintMarketArrayCount As Integer = Nothing
            Dim lintMarketCount As Integer = Nothing
            Dim lintSegmentCount As Integer = Nothing

            pcboSegment.Items.Clear()

            Dim lstrExchangeId As String = GetExchangeId(pcboExchange)
            If lstrExchangeId.Trim = "" Then
                lintExchangeID = 0
            Else
                lintExchangeID = CInt(lstrExchangeId)
            End If

            Dim lstrMarketId As String = GetMarketId(pcboMarket)
            If lstrMarketId.Trim = "" Then
                lintMarketID = 0
            Else
                lintMarketID = CInt(lstrMarketId)
            End If

            ' With neither chosen and a category combo present, each segment position is tested
            ' with the category alone. Without a category combo, FillSegmentCombo rebuilds the
            ' list from the whole matrix.
            If lintMarketID = 0 AndAlso lintExchangeID = 0 Then
                If Not pcboCategory Is Nothing Then
                    For lintSegmentCounter = 0 To SEGMENTS.Length - 1
                        If ValidCategoryEMSCombination(pcboCategory.Text, "", SEGMENTS(lintSegmentCounter), "") = "" Then
                            If (IS_DeliverySegment(lintSegmentCounter) AndAlso Not pblnShowDelivery) Then
                            Else
                                pcboSegment.Items.Add(Segment(lintSegmentCounter))
                            End If
                        End If
                    Next
                Else
                    FillSegmentCombo(pcboSegment, pblnAllFlag, pblnShowDelivery)
                End If
            ElseIf lintMarketID = 0 AndAlso lintExchangeID <> 0 Then 'for all markets
                ' Walks every market column from 0 to MARKETS.Length - 1 for the chosen exchange
                ' row, so the matrix's second dimension must reach that far.
                For lintExchangeArrayCount = 0 To MARKETS.Length - 1
                    For lintSegmentCount = 0 To SEGMENTS.Length - 1
                        If (IS_DeliverySegment(lintSegmentCount) AndAlso Not pblnShowDelivery) Then
                        Else
                            If Not pcboSegment Is Nothing Then
                                If Not pcboSegment.Items.Contains(SEGMENTS(mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount))) Then
                                    If Not (pcboCategory Is Nothing OrElse pcboCategory.Text = "" OrElse pcboCategory.Text = "ALL") Then
                                        ' pblnAllFlag is a ByVal copy used as a one-shot switch.
                                        ' The first non-delivery cell visited is added with no
                                        ' category or value check, then the flag is cleared so
                                        ' later cells must pass. Example: with the flag True and
                                        ' the first visited cell holding 0, "All" is added first.
                                        If pblnAllFlag Then
                                            pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount)))
                                            pblnAllFlag = False
                                        ElseIf ValidCategoryEMSCombination(pcboCategory.Text, pcboExchange.Text, SEGMENTS(mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount)), pcboMarket.Text) = "" Then
                                            If mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount) > 0 Then
                                                pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount)))
                                            End If
                                        End If
                                    Else
                                        If pblnAllFlag Then
                                            pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount)))
                                            pblnAllFlag = False
                                        ElseIf mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount) > 0 Then
                                            pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeID, lintExchangeArrayCount, lintSegmentCount)))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            ElseIf lintMarketID <> 0 AndAlso lintExchangeID = 0 Then 'for all exchanges
                ' Follows the same one-shot pattern, with the market fixed and every exchange row
                ' from 0 to EXCHANGES.Length - 1 scanned.
                For lintExchangeArrayCount = 0 To EXCHANGES.Length - 1
                    For lintSegmentCount = 0 To SEGMENTS.Length - 1
                        If (IS_DeliverySegment(lintSegmentCount) AndAlso Not pblnShowDelivery) Then
                        Else
                            If Not pcboSegment Is Nothing Then
                                If Not pcboSegment.Items.Contains(SEGMENTS(mArrSegmentsID(lintExchangeArrayCount, lintMarketID, lintSegmentCount))) Then
                                    If pblnAllFlag Then
                                        pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeArrayCount, lintMarketID, lintSegmentCount)))
                                        pblnAllFlag = False
                                    ElseIf mArrSegmentsID(lintExchangeArrayCount, lintMarketID, lintSegmentCount) > 0 Then
                                        pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeArrayCount, lintMarketID, lintSegmentCount)))
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            Else
                ' When both are chosen, only the single (exchange, market) row is scanned, from
                ' segment position 0 to mintMaxSegmentId.
                For lintSegmentCount = 0 To mintMaxSegmentId
                    If (IS_DeliverySegment(lintSegmentCount) AndAlso Not pblnShowDelivery) Then
                    Else
                        If Not pcboSegment Is Nothing Then
                            If Not pcboSegment.Items.Contains(SEGMENTS(mArrSegmentsID(lintExchangeID, lintMarketID, lintSegmentCount))) Then
                                If pblnAllFlag Then
                                    pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeID, lintMarketID, lintSegmentCount)))
                                    pblnAllFlag = False
                                ElseIf mArrSegmentsID(lintExchangeID, lintMarketID, lintSegmentCount) > 0 Then
                                    pcboSegment.Items.Add(SEGMENTS(mArrSegmentsID(lintExchangeID, lintMarketID, lintSegmentCount)))
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End Sub

#Region " GET VALID EXCHANGES/MARKETS/SEGMENTS "

        ''' <summary>
        ''' Returns a positional array of valid exchange names rather than a compact one, so slots
        ''' for zero IDs stay Nothing. With pblnAll, each name sits at its own position after "All"
        ''' at 0; without it, every name moves down one. Example: IDs {x, 4, 0, 6} with pblnAll give
        ''' {"All", Exchange(1), Nothing, Exchange(3), Nothing}.
        ''' </summary>
        Public Function GetValidExchanges(Optional ByVal pblnAll As Boolean = True) As String()
            Try
                Dim lintCount As Integer
                Dim lintStart As Integer
                ' The declared upper bound equals the ID array's length, one slot more than the ID
                ' array has, so the last slot is always Nothing.
                Dim lstr(mArrExchangesID.Length) As String
                If (pblnAll = False) Then
                    lintStart = 1
                Else
                    lintStart = 0
                    lstr(0) = "All"
                End If
                For lintCount = 1 To mArrExchangesID.Length - 1
                    If mArrExchangesID(lintCount) <> 0 Then
                        lstr(lintCount - lintStart) = Exchange(lintCount)
                    End If
                Next
                Return lstr
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Lists the names of exchanges whose cell for the given market position is nonzero, as a
        ''' compact array in row order. The If treats the Integer cell as a Boolean, so any nonzero
        ''' value counts. A market with no exchanges gives a zero-length array, and an out-of-range
        ''' market position throws and returns Nothing.
        ''' </summary>
        Public Function GetValidExchanges(ByVal pintMarketId As Integer) As String()
            Try
                Dim lintExchangeCounter As Integer = Nothing
                Dim lstr As String()
                Dim larr As New ArrayList
                For lintExchangeCounter = 1 To mArrExchangesID.Length - 1
                    If mArrMarketsID(lintExchangeCounter, pintMarketId) Then
                        ' The name comes from GetExchangeString, which uses the ID as a position
                        ' in EXCHANGES and returns "" for IDs it rejects.
                        larr.Add(GetExchangeString(mArrExchangesID(lintExchangeCounter).ToString))
                    End If
                Next
                ReDim lstr(larr.Count - 1)
                For lintExchangeCounter = 0 To larr.Count - 1
                    lstr(lintExchangeCounter) = larr.Item(lintExchangeCounter)
                Next
                Return lstr
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Works positionally, like GetValidExchanges. The array has mintMaxMarketId + 1 slots, and
        ''' each available market lands at its position, shifted down one without pblnAll. The
        ''' Hashtable stops later exchange rows from writing the same market again, and unavailable
        ''' positions stay Nothing.
        ''' </summary>
        Public Function GetValidMarkets(Optional ByVal pblnAll As Boolean = True) As String()
            Try
                Dim lintCount1, lintCount2 As Integer
                Dim lintStart As Integer
                Dim lstr(mintMaxMarketId) As String
                Dim hash As New Hashtable
                If (pblnAll = False) Then
                    lintStart = 1
                Else
                    lintStart = 0
                    lstr(0) = "All"
                End If
                For lintCount1 = 1 To mArrExchangesID.Length - 1
                    For lintCount2 = 1 To mintMaxMarketId
                        If mArrMarketsID(lintCount1, lintCount2) <> 0 Then
                            If Not hash.Contains(Market(lintCount2)) Then
                                hash.Add(Market(lintCount2), Market(lintCount2))
                                lstr(lintCount2 - lintStart) = Market(lintCount2)
                            End If
                        End If
                    Next
                Next
                Return lstr
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Uses the same scheme for segments, sized mintMaxSegmentId + 1. Example: with pblnAll
        ''' False and only segment 2 available anywhere, the result has Segment(2) at index 1 and
        ''' Nothing elsewhere.
        ''' </summary>
        Public Function GetValidSegments(Optional ByVal pblnAll As Boolean = True) As String()

            Try
                Dim lintCount1, lintCount2, lintCount3 As Integer
                Dim lintStart As Integer

                Dim lstrSegments(mintMaxSegmentId) As String
                Dim hash As New Hashtable

                If pblnAll = False Then
                    lintStart = 1
                Else
                    lintStart = 0
                    lstrSegments(0) = "All"
                End If
                For lintCount1 = 1 To mArrExchangesID.Length - 1
                    For lintCount2 = 1 To mintMaxMarketId
                        For lintCount3 = 1 To mintMaxSegmentId
                            If mArrSegmentsID(lintCount1, lintCount2, lintCount3) <> 0 Then
                                If Not hash.Contains(Segment(lintCount3)) Then
                                    hash.Add(Segment(lintCount3), Segment(lintCount3))
                                    lstrSegments(lintCount3 - lintStart) = Segment(lintCount3)
                                End If
                            End If
                        Next
                    Next
                Next
                Return lstrSegments
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
#End Region
        ''' <summary>
        ''' Maps a category name, trimmed and case-insensitive, to its value constant, which forms
        ''' the leading part of the category search strings. Nothing or an unrecognised name gives
        ''' "", leaving that leading part empty.
        ''' </summary>
        Public Function GetCategory(ByVal pstrCategory As String) As String
            Dim lstrCategory As String = ""
            If pstrCategory Is Nothing Then Return lstrCategory
            If pstrCategory.Trim.ToUpper = CTGRY_SECURITIES.ToUpper Then
                lstrCategory = CTGRY_SECURITIES_VALUE
            ElseIf pstrCategory.Trim.ToUpper = CTGRY_COMMODITIES.ToUpper Then
                lstrCategory = CTGRY_COMMODITIES_VALUE
            ElseIf pstrCategory.Trim.ToUpper = CTGRY_INDIAINX.ToUpper Then
                lstrCategory = CTGRY_INDIAINX_VALUE
            ElseIf pstrCategory.Trim.ToUpper = CTGRY_AFRINEX.ToUpper Then
                lstrCategory = CTGRY_AFRINEX_VALUE
            End If
            Return lstrCategory
        End Function
#End Region

    End Class

End Namespace
