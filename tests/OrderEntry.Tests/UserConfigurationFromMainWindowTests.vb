Imports System.IO
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

''' <summary>
''' The test starts the front end, opens User Configuration from the Tools menu, opens the details
''' of the one listed user, and checks that closing the list closes the details too.
''' </summary>
Public Class UserConfigurationFromMainWindowTests

    <Fact>
    Public Sub DetailsOpenForTheUserChosenWithBothControlsAndCloseWithTheList()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        ' The settings give two exchange:market:segment entries, and nothing else beyond the user
        ' and the DirectController address.
        IO.File.WriteAllText(file, "<configuration><appSettings><add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" />" &
            "<add key=""ExchangeMarketSegments"" value=""1:1:1,1:10:1"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""1"" /></appSettings></configuration>")
        modMDI.Start(file)
        Try
            gfrmMDIMain.Show()
            ChartFromMainWindowTests.ClickMenu("&Tools", "&User Configuration")
            Dim list = gfrmMDIMain.MdiChildren.OfType(Of UserConfiguration.ListUserConfiguration)().Single()
            Dim users = ChartFromMainWindowTests.Find(Of ListBox)(list)
            ' The list holds one user, the LoginId "ASHA" from the settings.
            Assert.Equal({"ASHA"}, users.Items.Cast(Of String)())
            users.SelectedIndex = 0
            ChartFromMainWindowTests.Find(Of Button)(list, "&Open").PerformClick()
            Application.DoEvents()
            Dim details = gfrmMDIMain.MdiChildren.OfType(Of frmUserConfigurationDetails)().Single()
            Dim rights = ChartFromMainWindowTests.Find(Of UserConfiguration.TradingRights)(details)
            Assert.NotNull(ChartFromMainWindowTests.Find(Of UserConfiguration.ContractMargin)(details))
            Assert.Equal("USER", ChartFromMainWindowTests.Find(Of ComboBox)(rights, "USER").Text)
            Assert.NotNull(ChartFromMainWindowTests.Find(Of TextBox)(rights, "ASHA"))
            ' Usable at once: the login id, and an exchange chosen lists its markets.
            Assert.True(rights.Controls.Find("txtUSLOGINID", True)(0).Enabled)
            Dim exchange = CType(rights.Controls.Find("cboTRGExchange", True)(0), ComboBox)
            Assert.True(exchange.Enabled)
            ' Choosing IIBX fills the market combo with that exchange's markets, here only IIBX.
            exchange.SelectedItem = "IIBX"
            Assert.Equal({"IIBX"}, CType(rights.Controls.Find("cboTRGMarket", True)(0), ComboBox).Items.Cast(Of Object)().Select(Function(o) o.ToString()))
            ' The details form was opened from the list, and closing the list must dispose it.
            list.Close()
            Application.DoEvents()
            Assert.True(details.IsDisposed)
        Finally
            ' Finally closes the shared main form even when an assertion fails.
            gfrmMDIMain.Close()
        End Try
    End Sub

End Class
