Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

Public Class ChartFromMainWindowTests

    <Fact>
    Public Sub ChartOpensForContractAndItsFeedLinesBuildBars()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file, "<configuration><appSettings><add key=""UserId"" value=""7"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""ExchangeMarketSegments"" value=""5:3:5"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & CType(listener.LocalEndpoint, IPEndPoint).Port & """ /></appSettings></configuration>")
        Try
            modMDI.Start(file)
            gfrmMDIMain.Show()
            Using relay = listener.AcceptTcpClient(), stream = relay.GetStream(), reader As New StreamReader(stream)
                Assert.Equal("CONNECT|7|K7", reader.ReadLine())
                Dim chart = gfrmMDIMain.OpenChart("101", "5", "3", "GOLD FUT")
                Assert.Equal("OPEN|7|K7|1|101^5^3^101^0", reader.ReadLine())
                For Each line In {"61|x|5|3|101|0|1001|10|250.5| |0|0|1|9:15:2", "61|x|5|3|101|0|1001|15|251| |0|0|1|9:15:40",
                                  "61|x|5|3|102|0|1002|15|900| |0|0|1|9:15:50", "61|x|5|3|101|0|1001|30|249| |0|0|1|9:16:1"}
                    Dim bytes = Text.Encoding.UTF8.GetBytes(line & vbLf)
                    stream.Write(bytes, 0, bytes.Length)
                Next
                Dim until = DateTime.Now.AddSeconds(5)
                While chart.StockChartX1.RecordCount < 2 AndAlso DateTime.Now < until
                    Application.DoEvents()
                End While
                Assert.Equal(2, chart.StockChartX1.RecordCount)
                Assert.Same(gfrmMDIMain, chart.MdiParent)
            End Using
        Finally
            gobjDirectControllerSocket.Close()
            gfrmMDIMain.Close()
            listener.Stop()
        End Try
    End Sub

End Class
