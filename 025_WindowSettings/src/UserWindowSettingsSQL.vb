Imports System.Data.SqlClient

''' <summary>
''' UserWindowSettings over SQL Server (the local database the front end uses when gblnLDBSelf or
''' gblnLDBAll is set): the same rows and calls through SqlClient.
''' </summary>
Public Class UserWindowSettingsSQL

    Private Const mstrCreateTable As String = "IF OBJECT_ID('UserWindowSettings') IS NULL CREATE TABLE UserWindowSettings (FormName varchar(100) NOT NULL PRIMARY KEY, LocationX int NOT NULL, LocationY int NOT NULL, Width int NOT NULL, Height int NOT NULL)"

    Public Shared Function GetWindowsLocationAndSize(ByVal pobjConnection As SqlConnection, ByVal plngUserId As Long, Optional ByVal pstrFormName As String = "") As Hashtable
        Dim objSettings As New Hashtable
        OpenTable(pobjConnection)
        Using objCommand As New SqlCommand("SELECT FormName, LocationX, LocationY, Width, Height FROM UserWindowSettings", pobjConnection)
            If pstrFormName <> "" Then
                objCommand.CommandText &= " WHERE FormName = @FormName"
                objCommand.Parameters.AddWithValue("@FormName", UCase(pstrFormName.Trim))
            End If
            Using objReader As SqlDataReader = objCommand.ExecuteReader()
                While objReader.Read()
                    objSettings(objReader.GetString(0)) = New GUI.WindowLocationAndSize(objReader.GetString(0), objReader.GetInt32(1), objReader.GetInt32(2), objReader.GetInt32(3), objReader.GetInt32(4))
                End While
            End Using
        End Using
        Return objSettings
    End Function

    Public Shared Sub SaveWindowsLocationAndSize(ByVal pobjConnection As SqlConnection, ByVal pobjSettings As Hashtable, ByVal pblnChangedOnly As Boolean)
        OpenTable(pobjConnection)
        For Each objEntry As DictionaryEntry In pobjSettings
            Dim objPlacement As GUI.WindowLocationAndSize = CType(objEntry.Value, GUI.WindowLocationAndSize)
            If pblnChangedOnly AndAlso Not objPlacement.StateChanged Then Continue For
            Using objCommand As New SqlCommand("UPDATE UserWindowSettings SET LocationX = @LocationX, LocationY = @LocationY, Width = @Width, Height = @Height WHERE FormName = @FormName; " &
                                               "IF @@ROWCOUNT = 0 INSERT INTO UserWindowSettings (FormName, LocationX, LocationY, Width, Height) VALUES (@FormName, @LocationX, @LocationY, @Width, @Height)", pobjConnection)
                objCommand.Parameters.AddWithValue("@FormName", UCase(CStr(objEntry.Key).Trim))
                objCommand.Parameters.AddWithValue("@LocationX", objPlacement.Location.X)
                objCommand.Parameters.AddWithValue("@LocationY", objPlacement.Location.Y)
                objCommand.Parameters.AddWithValue("@Width", objPlacement.Size.Width)
                objCommand.Parameters.AddWithValue("@Height", objPlacement.Size.Height)
                objCommand.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Private Shared Sub OpenTable(ByVal pobjConnection As SqlConnection)
        If pobjConnection.State <> ConnectionState.Open Then pobjConnection.Open()
        Using objCommand As New SqlCommand(mstrCreateTable, pobjConnection)
            objCommand.ExecuteNonQuery()
        End Using
    End Sub

End Class
