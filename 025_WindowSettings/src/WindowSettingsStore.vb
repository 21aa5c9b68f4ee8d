Imports System.Data.Common

''' <summary>
''' The rows both window-settings stores keep, one per form keyed by UCase(form name), over any
''' ADO.NET connection: only the SQL that creates the table and writes a row differs between SQLite
''' and SQL Server.
''' </summary>
Friend Module WindowSettingsStore

    ''' <summary>
    ''' The saved placements, keyed by UCase(form name); only that form's when a form name is given.
    ''' </summary>
    Public Function GetWindowsLocationAndSize(ByVal pobjConnection As DbConnection, ByVal pstrCreateTable As String, ByVal pstrFormName As String) As Hashtable
        Dim objSettings As New Hashtable
        OpenTable(pobjConnection, pstrCreateTable)
        Using objCommand As DbCommand = pobjConnection.CreateCommand()
            objCommand.CommandText = "SELECT FormName, LocationX, LocationY, Width, Height FROM UserWindowSettings"
            If pstrFormName <> "" Then
                objCommand.CommandText &= " WHERE FormName = @FormName"
                AddParameter(objCommand, "@FormName", UCase(pstrFormName.Trim))
            End If
            Using objReader As DbDataReader = objCommand.ExecuteReader()
                While objReader.Read()
                    objSettings(objReader.GetString(0)) = New GUI.WindowLocationAndSize(objReader.GetString(0), objReader.GetInt32(1), objReader.GetInt32(2), objReader.GetInt32(3), objReader.GetInt32(4))
                End While
            End Using
        End Using
        Return objSettings
    End Function

    ''' <summary>
    ''' Writes each placement of the table under UCase of its key with pstrSaveRow; with
    ''' pblnChangedOnly only those whose StateChanged is set.
    ''' </summary>
    Public Sub SaveWindowsLocationAndSize(ByVal pobjConnection As DbConnection, ByVal pstrCreateTable As String, ByVal pstrSaveRow As String, ByVal pobjSettings As Hashtable, ByVal pblnChangedOnly As Boolean)
        OpenTable(pobjConnection, pstrCreateTable)
        For Each objEntry As DictionaryEntry In pobjSettings
            Dim objPlacement As GUI.WindowLocationAndSize = CType(objEntry.Value, GUI.WindowLocationAndSize)
            If pblnChangedOnly AndAlso Not objPlacement.StateChanged Then Continue For
            Using objCommand As DbCommand = pobjConnection.CreateCommand()
                objCommand.CommandText = pstrSaveRow
                AddParameter(objCommand, "@FormName", UCase(CStr(objEntry.Key).Trim))
                AddParameter(objCommand, "@LocationX", objPlacement.Location.X)
                AddParameter(objCommand, "@LocationY", objPlacement.Location.Y)
                AddParameter(objCommand, "@Width", objPlacement.Size.Width)
                AddParameter(objCommand, "@Height", objPlacement.Size.Height)
                objCommand.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Private Sub OpenTable(ByVal pobjConnection As DbConnection, ByVal pstrCreateTable As String)
        If pobjConnection.State <> ConnectionState.Open Then pobjConnection.Open()
        Using objCommand As DbCommand = pobjConnection.CreateCommand()
            objCommand.CommandText = pstrCreateTable
            objCommand.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub AddParameter(ByVal pobjCommand As DbCommand, ByVal pstrName As String, ByVal pobjValue As Object)
        Dim objParameter As DbParameter = pobjCommand.CreateParameter()
        objParameter.ParameterName = pstrName
        objParameter.Value = pobjValue
        pobjCommand.Parameters.Add(objParameter)
    End Sub

End Module
