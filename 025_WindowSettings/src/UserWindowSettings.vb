Imports Microsoft.Data.Sqlite

''' <summary>
''' The user's window placements in the user's own SQLite database (the connection the front end
''' opens for the user's screen fields): one row per form, keyed by UCase(form name), read back into
''' a Hashtable of GUI.WindowLocationAndSize as GUI.FormDetails keeps them.
''' </summary>
Public Class UserWindowSettings

    Private Const mstrCreateTable As String = "CREATE TABLE IF NOT EXISTS UserWindowSettings (FormName TEXT NOT NULL PRIMARY KEY, LocationX INTEGER NOT NULL, LocationY INTEGER NOT NULL, Width INTEGER NOT NULL, Height INTEGER NOT NULL)"

    ''' <summary>
    ''' The saved placements, keyed by UCase(form name); only that form's when a form name is given.
    ''' The database is the user's own, so the user id picks no rows.
    ''' </summary>
    Public Shared Function GetWindowsLocationAndSize(ByVal pobjConnection As SqliteConnection, ByVal plngUserId As Long, Optional ByVal pstrFormName As String = "") As Hashtable
        Dim objSettings As New Hashtable
        OpenTable(pobjConnection)
        Using objCommand As SqliteCommand = pobjConnection.CreateCommand()
            objCommand.CommandText = "SELECT FormName, LocationX, LocationY, Width, Height FROM UserWindowSettings"
            If pstrFormName <> "" Then
                objCommand.CommandText &= " WHERE FormName = @FormName"
                objCommand.Parameters.AddWithValue("@FormName", UCase(pstrFormName.Trim))
            End If
            Using objReader As SqliteDataReader = objCommand.ExecuteReader()
                While objReader.Read()
                    objSettings(objReader.GetString(0)) = New GUI.WindowLocationAndSize(objReader.GetString(0), objReader.GetInt32(1), objReader.GetInt32(2), objReader.GetInt32(3), objReader.GetInt32(4))
                End While
            End Using
        End Using
        Return objSettings
    End Function

    ''' <summary>
    ''' Writes each placement of the table under UCase of its key; with pblnChangedOnly only those
    ''' whose StateChanged is set.
    ''' </summary>
    Public Shared Sub SaveWindowsLocationAndSize(ByVal pobjConnection As SqliteConnection, ByVal pobjSettings As Hashtable, ByVal pblnChangedOnly As Boolean)
        OpenTable(pobjConnection)
        For Each objEntry As DictionaryEntry In pobjSettings
            Dim objPlacement As GUI.WindowLocationAndSize = CType(objEntry.Value, GUI.WindowLocationAndSize)
            If pblnChangedOnly AndAlso Not objPlacement.StateChanged Then Continue For
            Using objCommand As SqliteCommand = pobjConnection.CreateCommand()
                objCommand.CommandText = "INSERT OR REPLACE INTO UserWindowSettings (FormName, LocationX, LocationY, Width, Height) VALUES (@FormName, @LocationX, @LocationY, @Width, @Height)"
                objCommand.Parameters.AddWithValue("@FormName", UCase(CStr(objEntry.Key).Trim))
                objCommand.Parameters.AddWithValue("@LocationX", objPlacement.Location.X)
                objCommand.Parameters.AddWithValue("@LocationY", objPlacement.Location.Y)
                objCommand.Parameters.AddWithValue("@Width", objPlacement.Size.Width)
                objCommand.Parameters.AddWithValue("@Height", objPlacement.Size.Height)
                objCommand.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Private Shared Sub OpenTable(ByVal pobjConnection As SqliteConnection)
        If pobjConnection.State <> ConnectionState.Open Then pobjConnection.Open()
        Using objCommand As SqliteCommand = pobjConnection.CreateCommand()
            objCommand.CommandText = mstrCreateTable
            objCommand.ExecuteNonQuery()
        End Using
    End Sub

End Class
