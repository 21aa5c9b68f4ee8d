Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

Public Class ChartFromMainWindowTests

    ''' <summary>Runs the entry of the main window's menu with that text (menu, then item).</summary>
    Friend Shared Sub ClickMenu(ByVal pstrMenu As String, ByVal pstrItem As String)
        ' First throws when no item matches. Text comparison includes the mnemonic ampersand, so
        ' callers pass "&Tools" and not "Tools".
        Dim menu = gfrmMDIMain.MainMenuStrip.Items.Cast(Of ToolStripMenuItem)().First(Function(m) m.Text = pstrMenu)
        menu.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = pstrItem).PerformClick()
        ' Pumping messages once lets the forms that the click opens be created before the caller
        ' looks for them.
        Application.DoEvents()
    End Sub

    ''' <summary>The first control of the type (with the text, if given) on the form.</summary>
    Friend Shared Function Find(Of T As Control)(ByVal pobjParent As Control, Optional ByVal pstrText As String = Nothing) As T
        ' Depth first: each child is tested, then searched into before its next sibling, so the
        ' first match in that order wins. Nothing comes back when no control matches.
        For Each c As Control In pobjParent.Controls
            If TypeOf c Is T AndAlso (pstrText Is Nothing OrElse c.Text = pstrText) Then Return DirectCast(c, T)
            Dim found = Find(Of T)(c, pstrText)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ChartOpensForContractAndItsFeedLinesBuildBars()
        ' Port 0 lets the system choose a free port. The config below points DirectControllerIP
        ' and DirectControllerPort at it, so the front end connects here.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file, "<configuration><appSettings><add key=""UserId"" value=""7"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""ExchangeMarketSegments"" value=""5:3:5"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & CType(listener.LocalEndpoint, IPEndPoint).Port & """ /></appSettings></configuration>")
        Try
            modMDI.Start(file)
            gfrmMDIMain.Show()
            ' AcceptTcpClient blocks until the front end started above connects. Its first line
            ' must be CONNECT with the config's UserId and LoginKey.
            Using relay = listener.AcceptTcpClient(), stream = relay.GetStream(), reader As New StreamReader(stream)
                Assert.Equal("CONNECT|7|K7", reader.ReadLine())
                ' Tools, Chart: the contract picker; the contract chosen in it opens in a chart.
                ClickMenu("&Tools", "&Chart")
                Dim picker = gfrmMDIMain.MdiChildren.OfType(Of Search.frmSearchContracts)().Single()
                picker.ExchangeId = 5 : picker.MarketId = 3
                picker.FindScrip("GOLD", "FUTCOM", "", "", "", True)
                Find(Of ListView)(picker).Items(0).Selected = True
                Find(Of Button)(picker, "&OK").PerformClick()
                ' Choosing the contract sends an OPEN request with the user id and login key from
                ' the config.
                Assert.Equal("OPEN|7|K7|1|1100001^5^3^1100001^0", reader.ReadLine())
                Dim chart = gfrmMDIMain.MdiChildren.OfType(Of Chart.frmChart)().Single()
                ' Three lines are for the opened contract 1100001, two in minute 9:15 and one in
                ' 9:16. One line is for 1100002. The test expects two records.
                For Each line In {"61|x|5|3|1100001|0|1001|10|250.5| |0|0|1|9:15:2", "61|x|5|3|1100001|0|1001|15|251| |0|0|1|9:15:40",
                                  "61|x|5|3|1100002|0|1002|15|900| |0|0|1|9:15:50", "61|x|5|3|1100001|0|1001|30|249| |0|0|1|9:16:1"}
                    ' Each line ends with a line feed so the front end's reader sees one line per
                    ' write.
                    Dim bytes = Text.Encoding.UTF8.GetBytes(line & vbLf)
                    stream.Write(bytes, 0, bytes.Length)
                Next
                ' Pumps messages for up to five seconds so the window can take in the lines. On
                ' timeout the assertion below reports the count reached.
                Dim until = DateTime.Now.AddSeconds(5)
                While chart.StockChartX1.RecordCount < 2 AndAlso DateTime.Now < until
                    Application.DoEvents()
                End While
                Assert.Equal(2, chart.StockChartX1.RecordCount)
                Assert.Same(gfrmMDIMain, chart.MdiParent)
            End Using
        Finally
            ' Closing the socket and the main window in Finally keeps a failed run from leaving
            ' them open for the next test.
            gobjDirectControllerSocket.Close()
            gfrmMDIMain.Close()
            listener.Stop()
        End Try
    End Sub

End Class
