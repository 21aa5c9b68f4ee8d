Imports System.Data.SqlClient

''' <summary>
''' UserWindowSettings over SQL Server (the local database the front end uses when gblnLDBSelf or
''' gblnLDBAll is set): the same rows and calls through SqlClient.
''' </summary>
Public Class UserWindowSettingsSQL

    ''' <summary>
    ''' The OBJECT_ID guard lets this statement run before every read and write without failing once
    ''' the table exists, because WindowSettingsStore runs it each time it opens the table. FormName
    ''' as primary key keeps one row per form.
    ''' </summary>
    Private Const mstrCreateTable As String = "IF OBJECT_ID('UserWindowSettings') IS NULL CREATE TABLE UserWindowSettings (FormName varchar(100) NOT NULL PRIMARY KEY, LocationX int NOT NULL, LocationY int NOT NULL, Width int NOT NULL, Height int NOT NULL)"
    Private Const mstrSaveRow As String = "UPDATE UserWindowSettings SET LocationX = @LocationX, LocationY = @LocationY, Width = @Width, Height = @Height WHERE FormName = @FormName; " &
                                          "IF @@ROWCOUNT = 0 INSERT INTO UserWindowSettings (FormName, LocationX, LocationY, Width, Height) VALUES (@FormName, @LocationX, @LocationY, @Width, @Height)"

    ''' <summary>
    ''' plngUserId is not passed on. The rows read are the whole table, or the one row whose
    ''' FormName equals the trimmed, upper-cased form name.
    ''' </summary>
    Public Shared Function GetWindowsLocationAndSize(ByVal pobjConnection As SqlConnection, ByVal plngUserId As Long, Optional ByVal pstrFormName As String = "") As Hashtable
        Return WindowSettingsStore.GetWindowsLocationAndSize(pobjConnection, mstrCreateTable, pstrFormName)
    End Function

    ''' <summary>
    ''' Only the two SQL texts above differ from the SQLite store; opening, filtering and parameters
    ''' are shared.
    ''' </summary>
    Public Shared Sub SaveWindowsLocationAndSize(ByVal pobjConnection As SqlConnection, ByVal pobjSettings As Hashtable, ByVal pblnChangedOnly As Boolean)
        WindowSettingsStore.SaveWindowsLocationAndSize(pobjConnection, mstrCreateTable, mstrSaveRow, pobjSettings, pblnChangedOnly)
    End Sub

End Class
