Imports System.IO
Imports Microsoft.Data.Sqlite
Imports WindowSettings
Imports Xunit

Public Class WindowPlacementTests

    ''' <summary>A form saves its placement on closing and takes it back on opening, as frmFloatingOrder does.</summary>
    Private Class PlacedForm
        Inherits Form
        Private ReadOnly mobjConnection As SqliteConnection

        Public Sub New(ByVal pobjConnection As SqliteConnection)
            mobjConnection = pobjConnection
            Name = "frmPlaced"
            StartPosition = FormStartPosition.Manual
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim objSettings As Hashtable = UserWindowSettings.GetWindowsLocationAndSize(mobjConnection, 7)
            If objSettings.ContainsKey("FRMPLACED") Then Location = CType(objSettings("FRMPLACED"), GUI.WindowLocationAndSize).Location
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            Dim objSettings As New Hashtable
            objSettings.Add(Name, New GUI.WindowLocationAndSize(Name, Location.X, Location.Y, Width, Height))
            UserWindowSettings.SaveWindowsLocationAndSize(mobjConnection, objSettings, False)
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    <Fact>
    Public Sub AFormMovedAndClosedOpensAgainWhereItWasLeft()
        Dim strFile As String = Path.GetTempFileName()
        Try
            Using objConnection As New SqliteConnection("Data Source=" & strFile)
                Dim objForm As New PlacedForm(objConnection)
                objForm.Show()
                objForm.Location = New Point(123, 45)
                objForm.Close()

                objForm = New PlacedForm(objConnection)
                objForm.Show()
                Assert.Equal(New Point(123, 45), objForm.Location)
                objForm.Close()

                ' A form name picks that form's row alone (any case); with changedOnly, unchanged placements are not written.
                Dim objOther As New Hashtable From {{"frmOther", New GUI.WindowLocationAndSize("frmOther", 1, 2, 3, 4)}}
                UserWindowSettings.SaveWindowsLocationAndSize(objConnection, objOther, True)
                Assert.Equal({"FRMPLACED"}, UserWindowSettings.GetWindowsLocationAndSize(objConnection, 7, "frmplaced").Keys.Cast(Of String).ToArray())
                CType(objOther("frmOther"), GUI.WindowLocationAndSize).StateChanged = True
                UserWindowSettings.SaveWindowsLocationAndSize(objConnection, objOther, True)
                Assert.Equal(2, UserWindowSettings.GetWindowsLocationAndSize(objConnection, 7).Count)
            End Using
        Finally
            SqliteConnection.ClearAllPools()
            File.Delete(strFile)
        End Try
    End Sub

End Class
