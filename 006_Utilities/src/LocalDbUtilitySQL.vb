Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' The user's local SQL Server database (LDB mode). Statements are built from column lists the
''' callers define; values reach them only through GetSQLNumericValue and GetSQLDateValue, which
''' turn a value into a checked literal (or NULL), never into raw text.
''' </summary>
Public Module LocalDbUtilitySQL

    ''' <summary>
    ''' Opens the user's database pstrDatabaseName_userId on the local server. The connection is
    ''' Nothing (and the result False) when it cannot be opened.
    ''' </summary>
    Public Function OpenUserSpecificDatabase(ByRef pobjConnection As SqlConnection, ByVal plngUserId As Long, ByVal pstrDatabaseName As String, ByVal pstrAppPath As String, ByVal pstrServer As String) As Boolean
        Try
            Dim lobjBuilder As New SqlConnectionStringBuilder()
            lobjBuilder.DataSource = If(String.IsNullOrEmpty(pstrServer), ".", pstrServer)
            lobjBuilder.InitialCatalog = pstrDatabaseName & "_" & plngUserId
            lobjBuilder.IntegratedSecurity = True
            pobjConnection = New SqlConnection(lobjBuilder.ConnectionString)
            pobjConnection.Open()
            Return True
        Catch ex As Exception
            Infrastructure.Logger.WriteLog("Error in OpenUserSpecificDatabase : " & ex.Message)
            pobjConnection = Nothing
            Return False
        End Try
    End Function

    Public Function DoesTableExist(ByVal pstrTableName As String, ByVal pobjConnection As SqlConnection) As Boolean
        Using lobjCommand As SqlCommand = pobjConnection.CreateCommand()
            lobjCommand.CommandText = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @name"
            lobjCommand.Parameters.AddWithValue("@name", pstrTableName)
            Return CInt(lobjCommand.ExecuteScalar()) > 0
        End Using
    End Function

    ''' <summary>Columns are 1-based: slots 1 to pintCount hold "name type" definitions.</summary>
    Public Function GetCreateQuery(ByVal pstrTableName As String, ByVal pstrColumns As String(), ByVal pintCount As Integer) As String
        Try
            Return "CREATE TABLE [" & pstrTableName & "] (" & String.Join(", ", pstrColumns, 1, pintCount) & ")"
        Catch ex As Exception
            Infrastructure.Logger.WriteLog("Error in GetCreateQuery : " & ex.Message)
            Return ""
        End Try
    End Function

    Public Function CreateUserSpecificTable(ByRef pobjConnection As SqlConnection, ByVal plngUserId As Long, ByVal pstrCreateQuery As String, ByVal pstrDatabaseName As String, ByVal pstrTableName As String) As Boolean
        Try
            If pobjConnection Is Nothing AndAlso Not OpenUserSpecificDatabase(pobjConnection, plngUserId, pstrDatabaseName, "", "") Then Return False
            Using lobjCommand As SqlCommand = pobjConnection.CreateCommand()
                lobjCommand.CommandText = pstrCreateQuery
                lobjCommand.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            Infrastructure.Logger.WriteLog("Error in CreateUserSpecificTable " & pstrTableName & " : " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>A number as an invariant literal; anything else gives NULL.</summary>
    Public Function GetSQLNumericValue(ByVal pstrValue As String) As String
        Dim ldecValue As Decimal
        If Decimal.TryParse(If(pstrValue, "").Trim, NumberStyles.Float, CultureInfo.InvariantCulture, ldecValue) Then
            Return ldecValue.ToString(CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    ''' <summary>A "dd-MM-yyyy HH:mm:ss" time as a quoted ISO literal; anything else gives NULL.</summary>
    Public Function GetSQLDateValue(ByVal pstrValue As String) As String
        Dim ldtValue As Date
        If Date.TryParseExact(If(pstrValue, "").Trim, "dd-MM-yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, ldtValue) Then
            Return "'" & ldtValue.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Names and values hold columns 1 to pintCount when pblnOneBased is set (slot 0 unused), else
    ''' 0 to pintCount - 1; values come from GetSQLNumericValue/GetSQLDateValue.
    ''' </summary>
    Public Function GetInsertQuery(ByVal pstrTableName As String, ByVal pstrNames As String(), ByVal pstrValues As String(), ByVal pintCount As Integer, ByVal pblnOneBased As Boolean) As String
        Dim lintFirst As Integer = If(pblnOneBased, 1, 0)
        Return "INSERT INTO [" & pstrTableName & "] (" & String.Join(", ", pstrNames, lintFirst, pintCount) & ") VALUES (" & String.Join(", ", pstrValues, lintFirst, pintCount) & ")"
    End Function

    ''' <summary>Sets every column not in pintKeys and matches the rows on the key columns.</summary>
    Public Function GetUpdateQuery(ByVal pstrTableName As String, ByVal pstrNames As String(), ByVal pstrValues As String(), ByVal pintKeys As Integer(), ByVal pintCount As Integer, ByVal pblnOneBased As Boolean) As String
        Dim lintFirst As Integer = If(pblnOneBased, 1, 0)
        Dim lobjSet As New List(Of String)
        Dim lobjWhere As New List(Of String)
        For lintColumn As Integer = lintFirst To lintFirst + pintCount - 1
            Dim lstrPair As String = pstrNames(lintColumn) & " = " & pstrValues(lintColumn)
            If Array.IndexOf(pintKeys, lintColumn) >= 0 Then lobjWhere.Add(lstrPair) Else lobjSet.Add(lstrPair)
        Next
        Return "UPDATE [" & pstrTableName & "] SET " & String.Join(", ", lobjSet) & " WHERE " & String.Join(" AND ", lobjWhere)
    End Function

End Module
