Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

''' <summary>
''' Each test starts the front end through modMDI.Start with a settings file of its own and then
''' works on the global main form gfrmMDIMain. Because the tests share that form, each one closes it
''' in Finally before the next start. The assembly attribute in OrderTicketTests turns off parallel
''' test runs, which this shared state needs.
''' </summary>
Public Class OrderEntryStartTests

    ''' <summary>Writes a settings file like the front end's own, pointing DirectController at the port.</summary>
    Private Shared Function SettingsFile(ByVal port As Integer) As String
        ' A new GUID name on each call keeps one start from reading the settings written for
        ' another.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file,
            "<configuration><appSettings>" &
            "<add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""TransactionPassword"" value=""t"" /><add key=""UserType"" value=""2"" /><add key=""gstrMyTitle"" value=""FE"" />" &
            "<add key=""ExchangeMarketSegments"" value=""1:1:1"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & port & """ /><add key=""ServletServerURL"" value=""http://127.0.0.1:1/"" />" &
            "</appSettings></configuration>")
        Return file
    End Function

    <Fact>
    Public Sub StartsWithDirectControllerDownShowingItsMenuTitledForTheUser()
        ' Nothing in this test listens on the port, so the start finds DirectController down and
        ' must still build the main window.
        Dim port = FreePort()
        modMDI.Start(SettingsFile(port))
        Try
            gfrmMDIMain.Show()
            Application.DoEvents()
            Assert.True(gfrmMDIMain.Visible)
            ' The title joins gstrMyTitle "FE" and LoginId "ASHA" from the settings, with " - "
            ' between them.
            Assert.Equal("FE - ASHA", gfrmMDIMain.Text)
            Dim menu = DirectCast(gfrmMDIMain.MainMenuStrip.Items(0), ToolStripMenuItem)
            Assert.Equal("&Multicast Settings", menu.DropDownItems(0).Text)
            ' The log holds the DirectController address the start used, built from the IP and
            ' port in the settings.
            Assert.Contains("127.0.0.1:" & port, File.ReadAllText(Infrastructure.Logger.LogFilePath))
        Finally
            gfrmMDIMain.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LogsInToDirectControllerAndReceivesItsLines()
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint and
        ' written into the settings.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            modMDI.Start(SettingsFile(CType(listener.LocalEndpoint, IPEndPoint).Port))
            Dim received As New Concurrent.BlockingCollection(Of String)
            ' The BlockingCollection lets the test wait up to five seconds for each line, on
            ' whatever thread MessageReceived is raised.
            AddHandler gobjDirectControllerSocket.MessageReceived, Sub(line) received.Add(line)
            Using relay = listener.AcceptTcpClient(), stream = relay.GetStream(), reader As New StreamReader(stream)
                ' The login line is CONNECT followed by UserId 7 and LoginKey K7 from the
                ' settings, joined by "|".
                Assert.Equal("CONNECT|7|K7", reader.ReadLine())
                ' Both lines go out in one write, but the second has no line feed yet. The byte 10
                ' written next ends it, so "61|3" can only come through once that later write
                ' arrives.
                Dim lines = Text.Encoding.UTF8.GetBytes("60|1|2~x" & vbLf & "61|3")
                stream.Write(lines, 0, lines.Length)
                stream.Write({10}, 0, 1)
                Dim line As String = Nothing
                Assert.True(received.TryTake(line, 5000)) : Assert.Equal("60|1|2~x", line)
                Assert.True(received.TryTake(line, 5000)) : Assert.Equal("61|3", line)
            End Using
        Finally
            ' Closing the socket and stopping the listener in Finally frees the connection and the
            ' port even when an assertion fails.
            gobjDirectControllerSocket.Close()
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub OrderSentMessageShowsInTheBroadcastLine()
        modMDI.Start(SettingsFile(FreePort()))
        Try
            gfrmMDIMain.Show()
            ' DoEvents runs the pending window messages before txtBroadcast is read.
            gfrmMDIMain.OrderSentShowBroadCastMsg("Order rejected: price out of range", "2")
            Application.DoEvents()
            Assert.Equal("Order rejected: price out of range", gfrmMDIMain.Controls.Find("txtBroadcast", True)(0).Text)
        Finally
            gfrmMDIMain.Close()
        End Try
    End Sub

End Class
