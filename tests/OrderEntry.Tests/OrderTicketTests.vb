Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The order jobs from the main window: the Orders menu opens the floating order window, the order is
''' entered in its ticket and saved (Enter validates, the confirm key sends), and the servlet server
''' stand-in receives it.
''' </summary>
Public Class OrderTicketTests
    Implements IDisposable

    Private ReadOnly mobjServer As ServletServer.Server

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim url = "http://127.0.0.1:" & port & "/"
        mobjServer = New ServletServer.Server(url)
        mobjServer.Start()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file,
            "<configuration><appSettings>" &
            "<add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""TransactionPassword"" value=""t7"" /><add key=""UserType"" value=""2"" /><add key=""gstrMyTitle"" value=""FE"" />" &
            "<add key=""ExchangeMarketSegments"" value=""1:1:1,1:2:2,2:1:1"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & port & """ /><add key=""ServletServerURL"" value=""" & url & """ />" &
            "<add key=""ISSOR"" value=""False"" /></appSettings></configuration>")
        ' The cash ticket reads ISSOR through AppSettingsReader, from the settings of the process (the
        ' test runner's here), so the key is added to them.
        Dim objConfigSystem = GetType(System.Configuration.ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim objSettings = CType(CType(objConfigSystem.GetType().GetProperty("Configuration", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objConfigSystem), System.Configuration.Configuration).GetSection("appSettings"), System.Configuration.AppSettingsSection).Settings
        If objSettings("ISSOR") Is Nothing Then objSettings.Add("ISSOR", "False")
        modMDI.Start(file)
        gfrmMDIMain.Show()
        Application.DoEvents()
    End Sub

    ' The texts of the message boxes the program showed; each is closed (OK) as it appears.
    Private ReadOnly mlstMessages As New List(Of String)
    Private WithEvents mtmrMessages As New Timer With {.Interval = 200, .Enabled = True}

    Private Sub CloseMessageBoxes() Handles mtmrMessages.Tick
        For Each objForm In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            mlstMessages.Add(CStr(objForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objForm)))
            objForm.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrMessages.Dispose()
        gfrmMDIMain.Close()
        mobjServer.Stop()
    End Sub

    ''' <summary>Runs the Orders menu entry of that text; returns the ticket the floating window shows.</summary>
    Private Shared Function OpenTicket(ByVal pstrMenu As String) As Control
        Dim menu = DirectCast(gfrmMDIMain.MainMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "&Orders"), ToolStripMenuItem)
        menu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = pstrMenu).PerformClick()
        Application.DoEvents()
        Dim floating = Application.OpenForms.OfType(Of frmFloatingOrder).First()
        Return floating.Controls(0).Controls(0)
    End Function

    Private Shared Function Field(ByVal pobjTicket As Object, ByVal pstrName As String) As Object
        Return pobjTicket.GetType().GetProperty(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(pobjTicket)
    End Function

    Private Function WaitForOrder(ByVal pintCount As Integer) As ServletServer.ServletRequest
        For i = 1 To 100
            SyncLock mobjServer.Received
                If mobjServer.Received.Count >= pintCount Then Return mobjServer.Received(pintCount - 1)
            End SyncLock
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub CashBuyReachesTheServletServer()
        gstrTransactionPwd = "t7"
        Dim ticket = OpenTicket("&Buy")
        Console.WriteLine("opened")
        DirectCast(Field(ticket, "cboExchange"), ComboBox).SelectedItem = "NSE"
        DirectCast(Field(ticket, "txtSymbolNse"), ComboBox).Text = "RELIANCE"
        DirectCast(Field(ticket, "txtSeries"), TextBox).Text = "EQ"
        Field(ticket, "ctlBackOfficeId").SetTxtBackOfficeId = "C1001"
        DirectCast(Field(ticket, "txtVolume"), TextBox).Text = "10"
        DirectCast(Field(ticket, "txtPrice"), TextBox).Text = "2500.50"
        Dim objTicket As IBuySellControl = DirectCast(ticket, IBuySellControl)
        Console.WriteLine("save1 " & objTicket.SaveOrder())
        Console.WriteLine("save2 " & objTicket.SaveOrder())
        Dim order = WaitForOrder(1)
        Console.WriteLine("MSGS " & String.Join(",", mlstMessages))
        Assert.NotNull(order)
        Assert.Equal("AddOrder", order.Servlet)
        Assert.Equal("10", order("OEVolume"))
        Console.WriteLine(String.Join(",", mlstMessages))
        For Each kv In order.Pairs
            Console.Write(kv.Key & "=" & kv.Value & " ")
        Next
    End Sub
End Class
