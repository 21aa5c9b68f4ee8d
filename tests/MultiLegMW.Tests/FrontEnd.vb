Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports OrderEntry
Imports ServletServer

''' <summary>
''' The front end started from its settings file against the servlet server stand-in and
''' DirectController on the given port, or else a loopback listener in DirectController's place,
''' whose lines the test reads and writes.
''' </summary>
Public Class FrontEnd
    Implements IDisposable

    Public ReadOnly Server As Server
    Private ReadOnly mobjListener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly mobjRelay As TcpClient
    Private ReadOnly mobjReader As StreamReader

    Public Sub New(Optional ByVal directControllerPort As Integer = 0)
        If directControllerPort = 0 Then
            mobjListener.Start()
            directControllerPort = CType(mobjListener.LocalEndpoint, IPEndPoint).Port
        End If
        Dim url = "http://127.0.0.1:" & FreePort() & "/"
        Server = New Server(url)
        Server.Start()
        Server.MarketWatches(1) = New Server.MarketWatch With {.Id = 1, .Name = "Spreads", .Legs = "Near^5^3,Far^5^3"}
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file,
            "<configuration><appSettings>" &
            "<add key=""UserId"" value=""9"" /><add key=""LoginId"" value=""RAVI"" /><add key=""LoginKey"" value=""K9"" />" &
            "<add key=""TransactionPassword"" value=""t"" /><add key=""UserType"" value=""2"" /><add key=""gstrMyTitle"" value=""FE"" />" &
            "<add key=""ExchangeMarketSegments"" value=""5:3:1"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & directControllerPort & """ />" &
            "<add key=""ServletServerURL"" value=""" & url & """ /></appSettings></configuration>")
        modMDI.Start(file)
        If mobjListener.Server.IsBound Then
            mobjRelay = mobjListener.AcceptTcpClient()
            mobjReader = New StreamReader(mobjRelay.GetStream())
            mobjRelay.ReceiveTimeout = 5000
            ReadLine()
        End If
        gfrmMDIMain.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Opens a market watch from the main window's menu.</summary>
    Public Function OpenMarketWatch() As Global.MultiLegMW.frmMultiLegMW
        Dim menu = gfrmMDIMain.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Market &Watch")
        menu.DropDownItems(0).PerformClick()
        Application.DoEvents()
        Return gfrmActiveMarketWatch
    End Function

    Public Function ReadLine() As String
        Return mobjReader.ReadLine()
    End Function

    ''' <summary>Sends a feed line as DirectController does and waits until the front end has handed it on.</summary>
    Public Sub Feed(ByVal line As String, ByVal arrived As Func(Of Boolean))
        Dim bytes = Text.Encoding.UTF8.GetBytes(line & vbLf)
        mobjRelay.GetStream().Write(bytes, 0, bytes.Length)
        WaitFor(arrived)
    End Sub

    ''' <summary>Runs the window's messages until arrived holds (10 s at most), doing feed each time round.</summary>
    Public Shared Sub WaitFor(ByVal arrived As Func(Of Boolean), Optional ByVal feed As Action = Nothing, Optional ByVal seconds As Double = 10)
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until arrived() OrElse DateTime.Now > deadline
            If feed IsNot Nothing Then feed()
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>A line 61 of a security of exchange 5, market 3, with its best buy (16) and sell (19) price.</summary>
    Public Shared Function Tick(ByVal token As String, ByVal buy As String, ByVal sell As String) As String
        Dim fields = Enumerable.Repeat("0", 58).ToArray()
        fields(0) = "61" : fields(2) = "5" : fields(3) = "3" : fields(4) = token : fields(16) = buy : fields(19) = sell
        Return String.Join("|", fields)
    End Function

    Public Sub AddRow(ByVal ParamArray tokens() As String)
        Dim watch = Server.MarketWatches(1)
        watch.Rows.Add(tokens.Select(Function(t, n) New Server.MarketWatchLeg With {.Id = 100 + watch.Rows.Count * 10 + n, .RowState = 1, .Key = t & "^5^3"}).ToList())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gfrmMDIMain.Close()
        gobjDirectControllerSocket.Close()
        If mobjRelay IsNot Nothing Then mobjRelay.Close()
        mobjListener.Stop()
        Server.Stop()
    End Sub
End Class
