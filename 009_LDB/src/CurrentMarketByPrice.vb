' Keeps the latest traded price and close price for each instrument, both in a shared in-memory
' dictionary and in a per-user SQL table named CurrentMarketByPrice. SaveLTP_FromBroadCast turns
' one broadcast message (a string array) into a 1-based row array, scales its prices to whole
' numbers, caches them and then writes the row with an update that falls back to an insert. GetLTP
' answers from the cache first and queries the table only when asked to. OpenTable, CreateTable,
' GetNames and GetSaveStatement share one six-column layout, with index 0 of each array left
' empty.
Imports Utilities.LocalDbUtilitySQL
Imports Infrastructure

Public Class CurrentMarketByPrice

#Region " Constants "
    Public Const CURRENT_MARKET_BY_PRICE As String = "CurrentMarketByPrice"
#End Region

#Region " Constants "
    Public Const NUMBER_OF_COLUMNS As Int32 = 6
#End Region

#Region "Enumerations"
    Private Enum Open_NetPosition_LTPMessage
        SOURCE = 1
        MARKET = 2
        TOKEN = 3
        LASTTRADEPRICE = 4
        SEGMENT = 5
    End Enum

    ''' <summary>
    ''' Positions in the incoming broadcast string array from which SaveLTP_FromBroadCast reads each
    ''' value; the numbers are array indexes, not an order of fields.
    ''' </summary>
    Public Enum CurrentMarketByPriceMessage
        CMBPToken = 4
        CMBPExchange = 2
        CMBPMarket = 3
        CMBPLastTradePrice = 8
        CMBPLastTradeTime = 13
        CMBPClosePrice = 21


    End Enum

    ''' <summary>
    ''' Positions in MarketByPriceValues after mapping; 1 to 6 match the table columns, while 7
    ''' holds the close price, which is cached but never saved.
    ''' </summary>
    Public Enum CurrentMarketByPriceFields
        CMBPToken = 1
        CMBPExchange = 2
        CMBPMarket = 3
        CMBPSegment = 4
        CMBPLastTradePrice = 5
        CMBPLastTradeTime = 6
        CMBPClosePrice = 7
    End Enum

#End Region

#Region "Private Members"

    ''' <summary>
    ''' Both prices are in the scaled whole-number units produced by SaveLTP_FromBroadCast, e.g.
    ''' 101.25 is held as 1012500.
    ''' </summary>
    Structure structLTPValues
        Dim LTP As Decimal
        Dim ClosePrice As Decimal
    End Structure

    ''' <summary>
    ''' The row being saved, sized to eight slots by SaveLTP_FromBroadCast; slot 0 stays empty.
    ''' </summary>
    Private MarketByPriceValues As String()
    ''' <summary>
    ''' Passed to OpenUserSpecificDatabase when OpenTable has to open the connection itself, so it
    ''' must be set before that call.
    ''' </summary>
    Public Shared mstrAppPath As String
    ''' <summary>
    ''' Shared by all instances; each read and write in this class takes a SyncLock on this
    ''' dictionary.
    ''' </summary>
    Public Shared mobjLTPDataHash As New Dictionary(Of String, structLTPValues) '' the key is TOKEN-EXCHANGE-MARKET
#End Region

#Region "Properties"

    Property k() As String()
        Get
            Return MarketByPriceValues
        End Get
        Set(ByVal value As String())
            MarketByPriceValues = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the cache key token-exchange-market from slots 1 to 3, e.g. token 1234, exchange 1
    ''' and market 2 give "1234-1-2", the same shape GetLTP builds. Returns an empty string unless
    ''' the array has exactly eight slots, as after the ReDim in SaveLTP_FromBroadCast; assigning to
    ''' this property has no effect.
    ''' </summary>
    Property GetKey() As String
        Get
            If Not MarketByPriceValues Is Nothing Then
                If MarketByPriceValues.Length = 8 Then
                    Return MarketByPriceValues(1) + "-" + MarketByPriceValues(2) + "-" + MarketByPriceValues(3)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

#End Region

#Region "DB Functions"

    ''' <summary>
    ''' Does nothing and returns True unless pblnCheckTable is set. Otherwise it opens the
    ''' connection when none was passed (ByRef, so the caller receives it), creates the table when
    ''' it is missing and returns the create result; if no connection could be obtained it still
    ''' returns True. Exceptions are logged and give False.
    ''' </summary>
    Public Shared Function OpenTable(ByRef pobjConnection As SqlClient.SqlConnection, ByVal plngUserIdForConnection As Long, Optional ByVal pblnCheckTable As Boolean = False) As Boolean
        Try
            If pblnCheckTable Then
                If pobjConnection Is Nothing Then
                    Call OpenUserSpecificDatabase(pobjConnection, plngUserIdForConnection, Constants.General.DATABASE_TRANSACTION, mstrAppPath, "")
                End If
                If Not pobjConnection Is Nothing Then
                    If Not DoesTableExist(CurrentMarketByPrice.CURRENT_MARKET_BY_PRICE, pobjConnection) Then
                        Return CurrentMarketByPrice.CreateTable(pobjConnection, plngUserIdForConnection)
                    Else
                        Return True
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Logger.WriteLog("Error in CreateTable : " & ex.Message)
            Return False
        End Try
    End Function

    Public Shared Function CreateTable(ByRef pobjConnection As SqlClient.SqlConnection, ByVal plngUserIdForConnection As Long) As Boolean
        ' Filled from index 1, leaving index 0 empty, and passed with NUMBER_OF_COLUMNS (6) to
        ' GetCreateQuery; the close price has no column.
        Dim strColumns(7) As String
        Dim strCreateQuery As String

        strColumns(1) = "CMBPToken bigint NOT NULL"
        strColumns(2) = "CMBPExchange int NOT NULL"
        strColumns(3) = "CMBPMarket int NOT NULL"
        strColumns(4) = "CMBPSegment int NOT NULL"
        strColumns(5) = "CMBPLastTradePrice bigint NOT NULL"
        strColumns(6) = "CMBPLastTradeTime datetime "

        Try
            strCreateQuery = GetCreateQuery(CURRENT_MARKET_BY_PRICE, strColumns, NUMBER_OF_COLUMNS)
            ' An empty query means nothing could be built, so no table is created and False is
            ' returned.
            If strCreateQuery <> "" Then
                Return CreateUserSpecificTable(pobjConnection, plngUserIdForConnection, strCreateQuery, Constants.General.DATABASE_TRANSACTION, CURRENT_MARKET_BY_PRICE)
            End If
            Return False
        Catch ex As Exception
            Logger.WriteLog("Error in CreateTable : " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Column names in the same 1-based order as the values built by GetSaveStatement.
    ''' </summary>
    Private Shared Function GetNames() As String()
        Dim strNames(6) As String

        strNames(1) = "CMBPToken"
        strNames(2) = "CMBPExchange"
        strNames(3) = "CMBPMarket"
        strNames(4) = "CMBPSegment"
        strNames(5) = "CMBPLastTradePrice"
        strNames(6) = "CMBPLastTradeTime"

        Return strNames
    End Function

    ''' <summary>
    ''' Looks up the cache under token-exchange-market first and returns that entry, close price
    ''' included, when found. On a miss it queries the table only in LDB mode, returning the stored
    ''' LTP with a close price of 0; outside that mode it returns zeros. If the query throws, the
    ''' error is logged and the function ends without a Return, so the default structure with both
    ''' values 0 comes back.
    ''' </summary>
    Public Shared Function GetLTP(ByRef pobjConnection As SqlClient.SqlConnection, ByVal plngUserIdForConnection As Long, ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer, ByVal pintToken As Integer, Optional ByVal ISLDBMode As Boolean = False) As structLTPValues
        Dim objStr As New Text.StringBuilder
        Dim lngLTP As Long = -1
        Dim strSelect As String
        Dim cmd As SqlClient.SqlCommand
        Dim objstructLTPValues As New structLTPValues

        SyncLock (mobjLTPDataHash)
            objStr.Append(pintToken).Append("-").Append(pintExchangeId).Append("-").Append(pintMarketId)
            If mobjLTPDataHash.ContainsKey(objStr.ToString()) = True Then
                objstructLTPValues = mobjLTPDataHash(objStr.ToString())
                Return objstructLTPValues
            End If
        End SyncLock


        If ISLDBMode Then

            Try
                strSelect = "Select CMBPLastTradePrice from CurrentMarketByPrice Where CMBPExchange= @Exchange and CMBPMarket =@Market and CMBPToken =@Token"
                cmd = pobjConnection.CreateCommand()
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strSelect
                cmd.Parameters.AddWithValue("@Exchange", pintExchangeId)
                cmd.Parameters.AddWithValue("@Market", pintMarketId)
                cmd.Parameters.AddWithValue("@Token", pintToken)
                ' When no row matches, ExecuteScalar yields Nothing and CLng turns it into 0, so
                ' the returned LTP is 0.
                lngLTP = CLng(cmd.ExecuteScalar())
                objstructLTPValues.LTP = CDec(lngLTP)
                objstructLTPValues.ClosePrice = 0
                Return objstructLTPValues
            Catch ex As Exception
                Logger.WriteLog("Error while fetching LTP for Token" & pintToken & " for exchange " & pintExchangeId & " " & ex.Message)
            End Try
        Else
            objstructLTPValues.LTP = 0
            objstructLTPValues.ClosePrice = 0
            Return objstructLTPValues
        End If

    End Function

    ''' <summary>
    ''' Turns the six saved slots of MarketByPriceValues into SQL literals and asks for either an
    ''' insert or an update statement. Errors are logged and rethrown, so the handler in
    ''' SaveLTP_FromBroadCast sees them.
    ''' </summary>
    Private Function GetSaveStatement(ByVal pblnInsert As Boolean) As String
        Dim strQuery As String = Nothing
        Dim vstrValues(6) As String
        Dim vstrNames As String()
        Dim vintPrimaryKeys(3) As Integer

        vstrNames = GetNames()
        Try
            vstrValues(1) = GetSQLNumericValue(MarketByPriceValues(CurrentMarketByPriceFields.CMBPToken))
            vstrValues(2) = GetSQLNumericValue(MarketByPriceValues(CurrentMarketByPriceFields.CMBPExchange))
            vstrValues(3) = GetSQLNumericValue(MarketByPriceValues(CurrentMarketByPriceFields.CMBPMarket))
            vstrValues(4) = GetSQLNumericValue(MarketByPriceValues(CurrentMarketByPriceFields.CMBPSegment))
            vstrValues(5) = GetSQLNumericValue(MarketByPriceValues(CurrentMarketByPriceFields.CMBPLastTradePrice))
            vstrValues(6) = GetSQLDateValue(MarketByPriceValues(CurrentMarketByPriceFields.CMBPLastTradeTime))

            If pblnInsert Then
                strQuery = GetInsertQuery(CURRENT_MARKET_BY_PRICE, vstrNames, vstrValues, NUMBER_OF_COLUMNS, True)
            Else
                ' Column positions 1 to 4 (token, exchange, market and segment) are passed to
                ' GetUpdateQuery as the key columns of the update.
                Dim j As Integer
                j = 1
                vintPrimaryKeys(0) = j
                j = 2
                vintPrimaryKeys(1) = j
                j = 3
                vintPrimaryKeys(2) = j
                j = 4
                vintPrimaryKeys(3) = j

                strQuery = GetUpdateQuery(CURRENT_MARKET_BY_PRICE, vstrNames, vstrValues, vintPrimaryKeys, NUMBER_OF_COLUMNS, True)
            End If
            Return strQuery
        Catch e As Exception
            Logger.WriteLog("Error in GetSaveStatement : " & e.Message)
            Throw
        End Try
        Return strQuery
    End Function

    ''' <summary>
    ''' Maps one broadcast message into MarketByPriceValues, updates the shared cache and then saves
    ''' the row. Nothing is cached or saved when the connection is Nothing. Any exception, including
    ''' one rethrown from GetSaveStatement, is logged with its stack trace and inner message and not
    ''' passed on.
    ''' </summary>
    Public Sub SaveLTP_FromBroadCast(ByRef pobjConnection As SqlClient.SqlConnection, ByVal plngUserIdForConnection As Long, ByVal pstrBroadcastMessage() As String)

        Dim intRowsAffected As Integer
        Dim cmd As SqlClient.SqlCommand = Nothing
        Dim pstrSQLStatement As String
        Dim objstructLTPValues As New structLTPValues

        Try
            ' A blank trade time at index 13 is replaced by the current time; this writes into the
            ' caller's array and happens even when the connection is Nothing.
            If pstrBroadcastMessage(13).Trim.Length = 0 Then
                pstrBroadcastMessage(13) = Format(Now, "dd-MM-yyyy HH:mm:ss")
            End If
            If Not pobjConnection Is Nothing Then

                ' Eight slots, 0 to 7, which is the length GetKey requires.
                ReDim MarketByPriceValues(7)
                MarketByPriceValues(1) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPToken)
                MarketByPriceValues(2) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPExchange)
                MarketByPriceValues(3) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPMarket)
                ' The segment comes from the market: equity and currency markets map directly, and
                ' any other market is classified by the instrument text at index 39.
                If (MarketByPriceValues(3) = Constants.General.MKT_EQUITY_VALUE) Then
                    MarketByPriceValues(4) = Constants.General.SGT_EQUITY_VALUE
                ElseIf (MarketByPriceValues(3) = Constants.General.MKT_CURRENCY_VALUE) Then
                    MarketByPriceValues(4) = Constants.General.SGT_FUTURES_VALUE

                Else
                    ' Order matters: the exact commodity names are tested before the FUT and OPT
                    ' prefixes, so "FUTCOM" becomes commodity futures rather than futures, while
                    ' "FUTIDX" falls through to futures. Text matching none of the tests becomes
                    ' commodity cash.
                    If pstrBroadcastMessage(39).Trim.ToUpper.StartsWith("COM") Then
                        MarketByPriceValues(4) = Constants.General.SGT_COMM_CASH_VALUE
                    ElseIf pstrBroadcastMessage(39).Trim.ToUpper = "FUTCOM" OrElse pstrBroadcastMessage(39).Trim.ToUpper = "CPFCOM" Then
                        MarketByPriceValues(4) = Constants.General.SGT_COMM_FUTURES_VALUE
                    ElseIf pstrBroadcastMessage(39).Trim.ToUpper = "OPTCOM" OrElse pstrBroadcastMessage(39).Trim.ToUpper = "CPOCOM" Then
                        MarketByPriceValues(4) = Constants.General.SGT_COMM_OPTIONS_VALUE
                    ElseIf pstrBroadcastMessage(39).Trim.ToUpper.StartsWith("FUT") OrElse pstrBroadcastMessage(39).Trim.ToUpper.StartsWith("CPF") Then
                        MarketByPriceValues(4) = Constants.General.SGT_FUTURES_VALUE
                    ElseIf pstrBroadcastMessage(39).Trim.ToUpper.StartsWith("OPT") OrElse pstrBroadcastMessage(39).Trim.ToUpper.StartsWith("CPO") Then
                        MarketByPriceValues(4) = Constants.General.SGT_OPTIONS_VALUE
                    Else
                        MarketByPriceValues(4) = Constants.General.SGT_COMM_CASH_VALUE
                    End If
                End If

                ' Prices are stored as whole numbers: currency prices are multiplied by 1000000
                ' and all others by 10000, so "82.1234" becomes 82123400 and "101.25" becomes
                ' 1012500. The LTP falls back from index 8 to 16 to 19, and to 0 when all three
                ' are blank; the string-to-number conversion is implicit.
                If (MarketByPriceValues(3) = Constants.General.MKT_CURRENCY_VALUE) Then
                    If pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPLastTradePrice).Trim.Length > 0 Then
                        MarketByPriceValues(5) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPLastTradePrice) * 1000000
                    ElseIf pstrBroadcastMessage(16).Trim.Length > 0 Then
                        MarketByPriceValues(5) = pstrBroadcastMessage(16) * 1000000
                    ElseIf pstrBroadcastMessage(19).Trim.Length > 0 Then
                        MarketByPriceValues(5) = pstrBroadcastMessage(19) * 1000000
                    Else
                        MarketByPriceValues(5) = 0
                    End If

                    '' new chnage for priceFACTOR
                    If pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPClosePrice).Trim.Length > 0 Then
                        MarketByPriceValues(7) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPClosePrice) * 1000000
                    Else
                        MarketByPriceValues(7) = 0
                    End If
                Else
                    If pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPLastTradePrice).Trim.Length > 0 Then
                        MarketByPriceValues(5) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPLastTradePrice) * 10000
                    ElseIf pstrBroadcastMessage(16).Trim.Length > 0 Then
                        MarketByPriceValues(5) = pstrBroadcastMessage(16) * 10000
                    ElseIf pstrBroadcastMessage(19).Trim.Length > 0 Then
                        MarketByPriceValues(5) = pstrBroadcastMessage(19) * 10000
                    Else
                        MarketByPriceValues(5) = 0
                    End If

                    '' new chnage for priceFACTOR
                    If pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPClosePrice).Trim.Length > 0 Then
                        MarketByPriceValues(7) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPClosePrice) * 10000
                    Else
                        MarketByPriceValues(7) = 0
                    End If
                End If
                MarketByPriceValues(6) = pstrBroadcastMessage(CurrentMarketByPriceMessage.CMBPLastTradeTime)
                ' The cache is updated before the database write, so a failed save still leaves
                ' the new prices visible to GetLTP; an existing key is overwritten.
                SyncLock (mobjLTPDataHash)
                    objstructLTPValues.LTP = CDec(MarketByPriceValues(CurrentMarketByPriceFields.CMBPLastTradePrice))
                    objstructLTPValues.ClosePrice = CDec(MarketByPriceValues(CurrentMarketByPriceFields.CMBPClosePrice))

                    If Not mobjLTPDataHash.ContainsKey(GetKey) Then
                        mobjLTPDataHash.Add(GetKey, objstructLTPValues)
                    Else
                        mobjLTPDataHash(GetKey) = objstructLTPValues
                    End If
                End SyncLock


                ' Update first; zero affected rows means no matching row exists yet, so an insert
                ' of the same values follows.
                pstrSQLStatement = GetSaveStatement(False)
                cmd = pobjConnection.CreateCommand()
                cmd.CommandText = pstrSQLStatement
                intRowsAffected = cmd.ExecuteNonQuery

                If intRowsAffected <= 0 Then
                    pstrSQLStatement = GetSaveStatement(True)
                    cmd = pobjConnection.CreateCommand()
                    cmd.CommandText = pstrSQLStatement
                    intRowsAffected = cmd.ExecuteNonQuery
                End If
            End If


        Catch ex As Exception
            Logger.WriteLog("Error in SaveLTP : " & ex.Message)
            Logger.WriteLog("Error in SaveLTP : " & ex.StackTrace)
            Logger.WriteLog("-----INNERT EXCEPTION----------")
            If Not ex.InnerException Is Nothing Then
                Logger.WriteLog("Error in SaveLTP : " & ex.InnerException.Message)
            End If
            If Not cmd Is Nothing Then
                cmd = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
