Imports System.IO
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

Public Class UserConfigurationFromMainWindowTests

    <Fact>
    Public Sub DetailsOpenForTheUserChosenWithBothControlsAndCloseWithTheList()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file, "<configuration><appSettings><add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" />" &
            "<add key=""ExchangeMarketSegments"" value=""1:1:1,1:10:1"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""1"" /></appSettings></configuration>")
        modMDI.Start(file)
        Try
            gfrmMDIMain.Show()
            ChartFromMainWindowTests.ClickMenu("&Tools", "&User Configuration")
            Dim list = gfrmMDIMain.MdiChildren.OfType(Of UserConfiguration.ListUserConfiguration)().Single()
            Dim users = ChartFromMainWindowTests.Find(Of ListBox)(list)
            Assert.Equal({"ASHA"}, users.Items.Cast(Of String)())
            users.SelectedIndex = 0
            ChartFromMainWindowTests.Find(Of Button)(list, "&Open").PerformClick()
            Application.DoEvents()
            Dim details = gfrmMDIMain.MdiChildren.OfType(Of frmUserConfigurationDetails)().Single()
            Dim rights = ChartFromMainWindowTests.Find(Of UserConfiguration.TradingRights)(details)
            Assert.NotNull(ChartFromMainWindowTests.Find(Of UserConfiguration.ContractMargin)(details))
            Assert.Equal("USER", ChartFromMainWindowTests.Find(Of ComboBox)(rights, "USER").Text)
            Assert.NotNull(ChartFromMainWindowTests.Find(Of TextBox)(rights, "ASHA"))
            list.Close()
            Application.DoEvents()
            Assert.True(details.IsDisposed)
        Finally
            gfrmMDIMain.Close()
        End Try
    End Sub

End Class
