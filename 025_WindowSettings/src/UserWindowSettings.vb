Imports Microsoft.Data.Sqlite

''' <summary>
''' The user's window placements in the user's own SQLite database (the connection the front end
''' opens for the user's screen fields): one row per form, keyed by UCase(form name), read back into
''' a Hashtable of GUI.WindowLocationAndSize as GUI.FormDetails keeps them.
''' </summary>
Public Class UserWindowSettings

    Private Const mstrCreateTable As String = "CREATE TABLE IF NOT EXISTS UserWindowSettings (FormName TEXT NOT NULL PRIMARY KEY, LocationX INTEGER NOT NULL, LocationY INTEGER NOT NULL, Width INTEGER NOT NULL, Height INTEGER NOT NULL)"
    Private Const mstrSaveRow As String = "INSERT OR REPLACE INTO UserWindowSettings (FormName, LocationX, LocationY, Width, Height) VALUES (@FormName, @LocationX, @LocationY, @Width, @Height)"

    ''' <summary>
    ''' The saved placements, keyed by UCase(form name); only that form's when a form name is given.
    ''' The database is the user's own, so the user id picks no rows.
    ''' </summary>
    Public Shared Function GetWindowsLocationAndSize(ByVal pobjConnection As SqliteConnection, ByVal plngUserId As Long, Optional ByVal pstrFormName As String = "") As Hashtable
        Return WindowSettingsStore.GetWindowsLocationAndSize(pobjConnection, mstrCreateTable, pstrFormName)
    End Function

    ''' <summary>
    ''' Writes each placement of the table under UCase of its key; with pblnChangedOnly only those
    ''' whose StateChanged is set.
    ''' </summary>
    Public Shared Sub SaveWindowsLocationAndSize(ByVal pobjConnection As SqliteConnection, ByVal pobjSettings As Hashtable, ByVal pblnChangedOnly As Boolean)
        WindowSettingsStore.SaveWindowsLocationAndSize(pobjConnection, mstrCreateTable, mstrSaveRow, pobjSettings, pblnChangedOnly)
    End Sub

End Class
