Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Microsoft.Data.Sqlite
Imports OrderEntry
Imports Xunit

''' <summary>
''' Window placement from the main window: the floating order window, moved and closed, opens again
''' where it was left, also after a new start of the front end with the same store.
''' </summary>
Public Class WindowPlacementTests

    Private Shared Sub StartFrontEnd()
        Dim port = FreePort()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file,
            "<configuration><appSettings>" &
            "<add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""UserType"" value=""2"" /><add key=""ExchangeMarketSegments"" value=""2:1:1"" />" &
            "<add key=""DirectControllerIP"" value=""127.0.0.1"" /><add key=""DirectControllerPort"" value=""" & port & """ />" &
            "</appSettings></configuration>")
        OrderTicketTests.AddISSOR()
        modMDI.Start(file)
        gfrmMDIMain.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Orders → Buy; returns the floating order window it shows.</summary>
    Private Shared Function OpenBuy() As frmFloatingOrder
        Dim menu = DirectCast(gfrmMDIMain.MainMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "&Orders"), ToolStripMenuItem)
        menu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "&Buy").PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of frmFloatingOrder).Single(Function(f) f.Visible)
    End Function

    <Fact>
    Public Sub TheFloatingOrderWindowMovedAndClosedOpensAgainWhereItWasLeft()
        ' The user's store (UserScreenFields.db beside the program) in a file of the test's own.
        Dim objProgramStore = gobjSQLLiteUserScreenFieldsCon
        Dim strStore = Path.GetTempFileName()
        gobjSQLLiteUserScreenFieldsCon = New SqliteConnection("Data Source=" & strStore)
        Try
            StartFrontEnd()
            Dim lfrmOrder = OpenBuy()
            Dim lptLeft = lfrmOrder.Location + New Drawing.Size(37, 23)
            lfrmOrder.Location = lptLeft
            lfrmOrder.Close()
            Application.DoEvents()
            Assert.False(lfrmOrder.Visible)
            Assert.Equal(lptLeft, OpenBuy().Location)
            gfrmMDIMain.Close()
            lfrmOrder.Dispose()   ' the program's end

            StartFrontEnd()
            Assert.Equal(lptLeft, OpenBuy().Location)
            gfrmMDIMain.Close()
        Finally
            For Each objForm In Application.OpenForms.OfType(Of frmFloatingOrder).ToList()
                objForm.Dispose()
            Next
            gobjSQLLiteUserScreenFieldsCon.Dispose()
            gobjSQLLiteUserScreenFieldsCon = objProgramStore
            SqliteConnection.ClearAllPools()
            File.Delete(strStore)
        End Try
    End Sub

End Class
