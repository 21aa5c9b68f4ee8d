Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

Public Class FastOrderNLTMulticastAlertTests

#Region " Helpers "
    ''' <summary>
    ''' Folder of the test assembly; the feed program is started from here.
    ''' </summary>
    Private Shared ReadOnly mstrBin As String = Path.GetDirectoryName(GetType(FastOrderNLTMulticastAlertTests).Assembly.Location)

    ''' <summary>The exchange feed stand-in multicasting one MBP tick (LTP 105.50 on instrument 1001) every 100 ms.</summary>
    Private Shared Function StartFeed(ByVal pstrGroup As String, ByVal pintUdpPort As Integer) As Process
        Dim lstrFolder = NewFolder()
        ' DecimalLocator=2 gives the integer prices two decimals, so LTP=10550 is the 105.50 that
        ' the multicast test reads from field 8.
        File.WriteAllText(Path.Combine(lstrFolder, "ticks.txt"), "MBP InstrumentCode=1001 DecimalLocator=2 LTP=10550 Volume=1500 Buy=10545x50x3 Sell=10555x45x2" & vbLf)
        Return Run(Path.Combine(mstrBin, "ExchangeFeed.exe"), "ticks.txt " & pstrGroup & " " & pintUdpPort & " 127.0.0.1 100", lstrFolder)
    End Function

    Private Shared Sub StopAll(ByVal ParamArray pobjProcesses() As Process)
        For Each lobjProcess In pobjProcesses
            ' Skips processes that were never started (Nothing) or have already exited, so Finally
            ' blocks can pass every variable even when a start failed.
            If lobjProcess IsNot Nothing AndAlso Not lobjProcess.HasExited Then lobjProcess.Kill()
        Next
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal pfrmForm As Form, ByVal pstrName As String) As T
        ' Find with True also searches nested containers. Index 0 throws when no control has that
        ' name, which fails the test.
        Return DirectCast(pfrmForm.Controls.Find(pstrName, True)(0), T)
    End Function
#End Region

#Region " Fast order entry panel "
    ''' <summary>The start with its servlet server at the stand-in (DirectController down), the main window shown.</summary>
    Private Shared Function StartWithServletServer() As ServletServer.Server
        ' The server listens on one free TCP port. A second free port becomes DirectControllerPort
        ' below, and no listener is started on it.
        Dim lstrURL = "http://127.0.0.1:" & FreePort(SocketType.Stream, ProtocolType.Tcp) & "/"
        Dim lobjServer As New ServletServer.Server(lstrURL)
        lobjServer.Start()
        Dim lstrSettings = Path.Combine(NewFolder(), "FrontEnd.config")
        File.WriteAllText(lstrSettings,
            "<configuration><appSettings><add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""gstrMyTitle"" value=""FE"" /><add key=""ExchangeMarketSegments"" value=""1:1:1,2:2:2"" /><add key=""gblnAllowNLTOrders"" value=""True"" />" &
            "<add key=""DirectControllerIP"" value=""127.0.0.1"" /><add key=""DirectControllerPort"" value=""" & FreePort(SocketType.Stream, ProtocolType.Tcp) & """ />" &
            "<add key=""ServletServerURL"" value=""" & lstrURL & """ /></appSettings></configuration>")
        modMDI.Start(lstrSettings)
        gfrmMDIMain.Show()
        gstrTransactionPwd = "t7"   ' as when the user has entered it this session
        Return lobjServer
    End Function

    Private Shared Function Received(ByVal pobjServer As ServletServer.Server, ByVal pintCount As Integer) As ServletServer.ServletRequest
        Dim lobjWatch = Stopwatch.StartNew()
        ' Waits up to 10 s for pintCount requests, pumping messages meanwhile. pintCount is
        ' 1-based, and indexing throws if fewer requests arrived.
        While pobjServer.Received.Count < pintCount AndAlso lobjWatch.Elapsed.TotalSeconds < 10
            Application.DoEvents() : Threading.Thread.Sleep(20)
        End While
        Return pobjServer.Received(pintCount - 1)
    End Function

    Private Shared Function CashOrder() As CashOrderInfo
        Dim lobjOrder As New CashOrderInfo()
        ' The script found for these arguments must be a SecurityBase, or DirectCast throws before
        ' any panel opens.
        lobjOrder.SecurityInfo = DirectCast(gobjUtilityScript.GetScript(1, 500325, 1), Utilities.SecurityBase)
        lobjOrder.Mode = 1 : lobjOrder.BuySellIndicator = "BUY" : lobjOrder.Exchange = "BSE" : lobjOrder.Market = "EQUITY"
        lobjOrder.Token = 500325 : lobjOrder.Symbol = "RELIANCE" : lobjOrder.Series = "A"
        ' Volume is left unset; the tests type it into txtVolume.
        lobjOrder.Price = "2500" : lobjOrder.DisclosedVolume = ""
        Return lobjOrder
    End Function

    Private Shared Function DerivativesOrder(ByVal pintMode As Integer) As DerivativesOrderInfo
        Dim lobjOrder As New DerivativesOrderInfo()
        lobjOrder.ContractInfo = DirectCast(gobjUtilityScript.GetScript(2, 35001, 2), Utilities.ContractBase)
        ' The tests use Mode 1 for a new order, which the server sees as AddOrder, and Mode 2 for
        ' a modification, which it sees as EditOrder.
        lobjOrder.Mode = pintMode : lobjOrder.BuySellIndicator = "SELL" : lobjOrder.Exchange = "NSE" : lobjOrder.Market = "DERIVATIVE"
        lobjOrder.Token = 35001 : lobjOrder.Symbol = "NIFTY" : lobjOrder.InstrumentName = "FUTIDX"
        lobjOrder.Price = "24000" : lobjOrder.Volume = "50" : lobjOrder.DisclosedVolume = ""
        ' OrderId 99 is the number that the refusal message "No order 99 to modify" names.
        lobjOrder.OrderId = "99" : lobjOrder.OrderNumber = "99" : lobjOrder.BackOfficeId = "C2"
        Return lobjOrder
    End Function

    <Fact>
    Public Sub FastOrderPanelSendsCashAndDerivativesOrdersAndShowsAFailedReply()
        Dim lobjServer = StartWithServletServer()
        Try
            Dim lfrmPanel = gfrmMDIMain.OpenFastOrderEntryPanel(CashOrder())
            ' The first child of ctlBackOfficeId holds the back office id, which reaches the
            ' server as UserBackOfficeId.
            lfrmPanel.Controls.Find("ctlBackOfficeId", True)(0).Controls(0).Text = "C1"
            Find(Of TextBox)(lfrmPanel, "txtVolume").Text = "10"
            ' An empty result means the click raised no validation message.
            Assert.Empty(MessagesShownBy(Sub() Find(Of Button)(lfrmPanel, "btnSend").PerformClick()))
            Dim lobjCash = Received(lobjServer, 1)
            Assert.Equal({"AddOrder", "RELIANCE", "10", "2500", "C1"}, {lobjCash.Servlet, lobjCash("OESymbol"), lobjCash("OEVolume"), lobjCash("OEPrice"), lobjCash("UserBackOfficeId")})

            lfrmPanel = gfrmMDIMain.OpenFastOrderEntryPanel(DerivativesOrder(1))
            lfrmPanel.Controls.Find("ctlBackOfficeId", True)(0).Controls(0).Text = "C2"
            Assert.Empty(MessagesShownBy(Sub() Find(Of Button)(lfrmPanel, "btnSend").PerformClick()))
            ' The server keeps every request, so the second order is entry 2.
            Dim lobjDerivatives = Received(lobjServer, 2)
            Assert.Equal({"AddOrder", "35001", "50", "24000"}, {lobjDerivatives.Servlet, lobjDerivatives("OEToken"), lobjDerivatives("OEVolume"), lobjDerivatives("OEPrice")})

            ' A modification of an order the server does not hold fails; its message shows in the main window.
            lfrmPanel = gfrmMDIMain.OpenFastOrderEntryPanel(DerivativesOrder(2))
            ' The send itself shows nothing; the failure comes back later as a reply and is
            ' written to txtBroadcast.
            Assert.Empty(MessagesShownBy(Sub() Find(Of Button)(lfrmPanel, "btnSend").PerformClick()))
            Assert.Equal("EditOrder", Received(lobjServer, 3).Servlet)
            Dim lobjBroadcast = gfrmMDIMain.Controls.Find("txtBroadcast", True)(0)
            Dim lobjWatch = Stopwatch.StartNew()
            ' Polls for up to 10 s because the reply is handled asynchronously.
            While lobjBroadcast.Text = "" AndAlso lobjWatch.Elapsed.TotalSeconds < 10
                Application.DoEvents() : Threading.Thread.Sleep(20)
            End While
            Assert.Equal("No order 99 to modify", lobjBroadcast.Text)
        Finally
            lobjServer.Stop()
            gfrmMDIMain.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FastBuyOnAnEquityRowOfTheMarketWatchSendsACashOrder()
        Dim lobjServer = StartWithServletServer()
        Try
            ' Watch 1 has the leg BSE^1^1 and one row keyed 500325^1^1, the same token that
            ' CashOrder uses.
            lobjServer.MarketWatches(1) = New ServletServer.Server.MarketWatch With {.Id = 1, .Name = "Cash", .Legs = "BSE^1^1"}
            lobjServer.MarketWatches(1).Rows.Add(New List(Of ServletServer.Server.MarketWatchLeg) From {New ServletServer.Server.MarketWatchLeg With {.Id = 1, .RowState = 1, .Key = "500325^1^1"}})
            ChartFromMainWindowTests.ClickMenu("Market &Watch", "&Multi-leg Market Watch")
            ' Clicking row 0, column 0 makes that row current, and Fast Buy takes its order from
            ' it.
            gfrmActiveMarketWatch.MarketWatchControl.OnItemClicked(0, 0)
            ChartFromMainWindowTests.ClickMenu("&Orders", "&Fast Buy")
            ' Fast Buy opens the panel as a form owned by the main window, not as an MDI child.
            Dim lfrmPanel = gfrmMDIMain.OwnedForms.OfType(Of frmFastOrderEntryPanel)().Single()
            lfrmPanel.Controls.Find("ctlBackOfficeId", True)(0).Controls(0).Text = "C1"
            Find(Of TextBox)(lfrmPanel, "txtVolume").Text = "10"
            Find(Of TextBox)(lfrmPanel, "txtPrice").Text = "2500"
            Assert.Empty(MessagesShownBy(Sub() Find(Of Button)(lfrmPanel, "btnSend").PerformClick()))
            ' The order is expected as the server's second request, so Received waits for two.
            Dim lobjCash = Received(lobjServer, 2)
            ' OEBuySellIndicator "1" is what Fast Buy sends for this buy.
            Assert.Equal({"AddOrder", "RELIANCE", "A", "1", "10", "C1"}, {lobjCash.Servlet, lobjCash("OESymbol"), lobjCash("OESeries"), lobjCash("OEBuySellIndicator"), lobjCash("OEVolume"), lobjCash("UserBackOfficeId")})
        Finally
            lobjServer.Stop()
            gfrmMDIMain.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FastOrderPanelRefusesAnEmptyQuantity()
        Dim lobjServer = StartWithServletServer()
        Try
            Dim lfrmPanel = gfrmMDIMain.OpenFastOrderEntryPanel(CashOrder())
            lfrmPanel.Controls.Find("ctlBackOfficeId", True)(0).Controls(0).Text = "C1"
            Find(Of TextBox)(lfrmPanel, "txtVolume").Text = ""
            ' Exactly one message, starting "Quantity : ", must come from the click, and the panel
            ' must stay open.
            Dim lobjShown = MessagesShownBy(Sub() Find(Of Button)(lfrmPanel, "btnSend").PerformClick())
            Assert.Equal(1, lobjShown.Count)
            Assert.StartsWith("Quantity : ", lobjShown(0))
            Assert.True(lfrmPanel.Visible)
            ' Gives any request time to arrive before checking that none was sent.
            Threading.Thread.Sleep(200)
            Assert.Empty(lobjServer.Received)
        Finally
            lobjServer.Stop()
            gfrmMDIMain.Close()
        End Try
    End Sub
#End Region

#Region " Multicast settings "
    <Fact>
    Public Sub MulticastSettingsShowTheConfigAndSaveWhereDirectControllerThenListensAndJoins()
        ' The settings form reads DirectController.exe.config from the startup folder. The test
        ' writes it itself and deletes it in Finally.
        Dim lstrConfigFile = Path.Combine(Application.StartupPath, "DirectController.exe.config")
        Dim lintTcpPort = FreePort(SocketType.Stream, ProtocolType.Tcp), lintUdpPort = FreePort(SocketType.Dgram, ProtocolType.Udp)
        Dim lobjController As Process = Nothing, lobjFeed As Process = Nothing
        File.WriteAllText(lstrConfigFile, DirectControllerConfig(1, "239.255.7.1", 2))
        Try
            Using lfrmSettings As New frmMulticastSettings()
                lfrmSettings.Show()
                Assert.Equal("239.255.7.1", Find(Of TextBox)(lfrmSettings, "txtCurrMulticastIP").Text)
                Assert.Equal("2", Find(Of TextBox)(lfrmSettings, "txtCurrMulticastPort").Text)
                Assert.Equal("127.0.0.1", Find(Of ComboBox)(lfrmSettings, "cboCurrInterfaceIP").Text)
                Assert.Equal("127.0.0.1", Find(Of TextBox)(lfrmSettings, "txtClientListenIP").Text)
                Assert.Equal("1", Find(Of TextBox)(lfrmSettings, "txtClientListenPort").Text)
                Assert.True(Find(Of CheckBox)(lfrmSettings, "ckbBSEINXMulticast").Checked)

                ' Group, UDP port and listen port are replaced with free ones, so that a
                ' controller started from the saved file can run.
                Find(Of TextBox)(lfrmSettings, "txtCurrMulticastIP").Text = "239.255.7.2"
                Find(Of TextBox)(lfrmSettings, "txtCurrMulticastPort").Text = CStr(lintUdpPort)
                Find(Of TextBox)(lfrmSettings, "txtClientListenPort").Text = CStr(lintTcpPort)
                Assert.Equal({"Setting save successfully"}, MessagesShownBy(Sub() Find(Of Button)(lfrmSettings, "btnUpdate").PerformClick()))
            End Using

            ' The controller runs from the text the form saved, so its listening and joining prove
            ' the save.
            lobjController = StartDirectController(File.ReadAllText(lstrConfigFile))
            Using lobjClient = ConnectWhenListening(lintTcpPort), lobjReader As New StreamReader(lobjClient.GetStream())
                ' CONNECT, then OPENMBP for 1001^5^3, subscribes to the instrument the feed
                ' multicasts.
                Dim lbytLines = Text.Encoding.UTF8.GetBytes("CONNECT|7|K7" & vbLf & "OPENMBP|7|K7|1001^5^3^1001^X" & vbLf)
                lobjClient.GetStream().Write(lbytLines, 0, lbytLines.Length)
                ' The feed starts only after the subscription is sent.
                lobjFeed = StartFeed("239.255.7.2", lintUdpPort)
                lobjClient.ReceiveTimeout = 15000
                Dim lstrLine As String
                Do
                    lstrLine = lobjReader.ReadLine()
                Loop Until lstrLine.StartsWith("60|")
                Assert.StartsWith("60|", lstrLine)
                ' Field 8 carries the traded price: 10550 with two decimals gives "105.50".
                Assert.Equal("105.50", lstrLine.Split("|"c)(8))
            End Using
        Finally
            StopAll(lobjController, lobjFeed)
            File.Delete(lstrConfigFile)
        End Try
    End Sub

    <Fact>
    Public Sub MulticastSettingsRefuseABadAddressAndLeaveTheFile()
        Dim lstrConfigFile = Path.Combine(Application.StartupPath, "DirectController.exe.config")
        ' Kept so the file can be compared after the refused save.
        Dim lstrConfig = DirectControllerConfig(1, "239.255.7.1", 2)
        File.WriteAllText(lstrConfigFile, lstrConfig)
        Try
            Using lfrmSettings As New frmMulticastSettings()
                lfrmSettings.Show()
                ' 300 is out of range for an IPv4 octet, so the address is refused.
                Find(Of TextBox)(lfrmSettings, "txtClientListenIP").Text = "127.0.0.300"
                Assert.Equal({"Enter valid Client Listen Address!"}, MessagesShownBy(Sub() Find(Of Button)(lfrmSettings, "btnUpdate").PerformClick()))
                Assert.True(lfrmSettings.Visible)
            End Using
            ' The refused save must leave the file exactly as written.
            Assert.Equal(lstrConfig, File.ReadAllText(lstrConfigFile))
        Finally
            File.Delete(lstrConfigFile)
        End Try
    End Sub
#End Region

#Region " NLT square-off "
    ''' <summary>
    ''' Controls declared WithEvents are properties in Visual Basic, so GetProperty reaches them,
    ''' public or not. DirectCast throws if the property's type differs from T.
    ''' </summary>
    Private Shared Function Field(Of T)(ByVal pobjTicket As Object, ByVal pstrName As String) As T
        Return DirectCast(pobjTicket.GetType().GetProperty(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(pobjTicket), T)
    End Function

    <Fact>
    Public Sub NLTSquareOffFromTheFuturesTicketCarriesQuantityPriceAndBrokerIntoTheOrder()
        Dim lobjServer = StartWithServletServer()
        Try
            ' A derivative-market order opened as SELL; the futures ticket is the first child of
            ' the form's first child.
            Dim lfrmFloating = DirectCast(gfrmMDIMain.OpenOrderWindow(New DerivativesOrderInfo With {.Market = Constants.General.MKT_DERIVATIVE}, "SELL"), frmFloatingOrder)
            ' Pumping messages lets the ticket finish loading before its controls are set.
            Application.DoEvents()
            Dim lctlTicket = DirectCast(lfrmFloating.Controls(0).Controls(0), BuySellFuturesControl)
            Field(Of ComboBox)(lctlTicket, "cboExchange").SelectedItem = "NSE"
            Dim lctlSelector = Field(Of ContractSelector.ContractSelector)(lctlTicket, "ctlContractSelector")
            lctlSelector.InstrumentName = "FUTIDX" : lctlSelector.Symbol = "NIFTY" : lctlSelector.OptionType = "XX"
            DirectCast(lctlSelector.Controls(0).Controls(2), ComboBox).SelectedIndex = 1   ' the second expiry: contract 35002
            ' Field(Of Object) makes this a late-bound property set on the back office control.
            Field(Of Object)(lctlTicket, "ctlBackOfficeId").SetTxtBackOfficeId = "C1"
            Field(Of TextBox)(lctlTicket, "txtVolume").Text = "100"
            Field(Of TextBox)(lctlTicket, "txtPrice").Text = "24000"
            Field(Of TextBox)(lctlTicket, "txtTriggerPrice").Text = "0"

            Dim lchkNLT = Field(Of CheckBox)(lctlTicket, "chkBlockDeal")
            ' Calling OnClick raises the checkbox's Click as a user click would, which opens the
            ' NLT form. The second lambda receives that form, checks it was filled from the ticket
            ' (100, 24000), then enters 50, 23990 and broker 321.
            Assert.Empty(MessagesShownBy(Sub() GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lchkNLT, {EventArgs.Empty}),
                                         Sub(nlt)
                                             Assert.Equal("100", Find(Of TextBox)(nlt, "txtQty").Text)
                                             Assert.Equal("24000", Find(Of TextBox)(nlt, "txtPrice").Text)
                                             Find(Of TextBox)(nlt, "txtQty").Text = "50"
                                             Find(Of TextBox)(nlt, "txtPrice").Text = "23990"
                                             Find(Of TextBox)(nlt, "txtBrokerId").Text = "321"
                                             Find(Of Button)(nlt, "btnSend").PerformClick()
                                         End Sub))
            ' After the NLT send, the ticket keeps the box checked and carries the NLT values: 50,
            ' 23990, and 321 in txtBrokerCode.
            Assert.True(lchkNLT.Checked)
            Assert.Equal({"50", "23990", "321"}, {Field(Of TextBox)(lctlTicket, "txtVolume").Text, Field(Of TextBox)(lctlTicket, "txtPrice").Text, Field(Of TextBox)(lctlTicket, "txtBrokerCode").Text})

            ' Enter validates, the confirm key sends.
            Assert.Empty(MessagesShownBy(Sub()
                                             ' A single call would only validate, and Received
                                             ' below would time out.
                                             DirectCast(lctlTicket, IBuySellControl).SaveOrder()
                                             DirectCast(lctlTicket, IBuySellControl).SaveOrder()
                                         End Sub))
            Dim lobjSent = Received(lobjServer, 1)
            ' The token 35002 comes from the second expiry; volume and price come from the NLT
            ' form, not the ticket's original 100 and 24000.
            Assert.Equal({"AddOrder", "35002", "50", "23990"}, {lobjSent.Servlet, lobjSent("OEToken"), lobjSent("OEVolume"), lobjSent("OEPrice")})
            Dim lobjOrder = Field(Of DerivativesOrderInfo)(lctlTicket, "OrderInfo")
            Assert.Equal("321", lobjOrder.NLTBrokerID)
            ' The order records both the NLT broker and the block-deal flag.
            Assert.True(lobjOrder.BlockDeal)
            Dim lobjWatch = Stopwatch.StartNew()
            While lobjWatch.ElapsedMilliseconds < 500   ' the reply arrives on another thread
                Application.DoEvents() : Threading.Thread.Sleep(20)
            End While
            lfrmFloating.Dispose()
        Finally
            lobjServer.Stop()
            gfrmMDIMain.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NLTSquareOffRefusesAQuantityAboveThePosition()
        Dim lobjDetails As New List(Of NLTSquareoffDetail)
        ' The position is -10, so the form offers 10, its size without the sign.
        Using lfrmNLT As New frmNLTSquareOff(-10, 105D)
            AddHandler lfrmNLT.NLTDetail, Sub(d) lobjDetails.Add(d)
            lfrmNLT.Show()
            Assert.Equal("10", Find(Of TextBox)(lfrmNLT, "txtQty").Text)
            Find(Of TextBox)(lfrmNLT, "txtQty").Text = "11"
            Find(Of TextBox)(lfrmNLT, "txtBrokerId").Text = "77"
            ' 11 is above the position of 10, so the send is refused and no detail is raised.
            Assert.Equal({"Please Select a Quantity Smaller or equal to 10"}, MessagesShownBy(Sub() Find(Of Button)(lfrmNLT, "btnSend").PerformClick()))
            Assert.True(lfrmNLT.Visible)
            Assert.Empty(lobjDetails)
            Find(Of Button)(lfrmNLT, "btnCancel").PerformClick()
            ' Cancel raises NLTDetail once, with Nothing.
            Assert.Equal({CType(Nothing, NLTSquareoffDetail)}, lobjDetails)
        End Using
    End Sub
#End Region

#Region " User alerts "
    <Fact>
    Public Sub LastTradedPriceAlertFiresAtItsValueAtMostCountTimesIntervalApart()
        Dim lintTcpPort = FreePort(SocketType.Stream, ProtocolType.Tcp), lintUdpPort = FreePort(SocketType.Dgram, ProtocolType.Udp)
        Dim lobjController = StartDirectController(DirectControllerConfig(lintTcpPort, "239.255.7.3", lintUdpPort))
        Dim lobjFeed As Process = Nothing
        Dim lstrFolder = NewFolder()
        File.WriteAllText(Path.Combine(lstrFolder, "FrontEnd.config"),
            "<configuration><appSettings><add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""ExchangeMarketSegments"" value=""5:3:5"" /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & lintTcpPort & """ /></appSettings></configuration>")
        ' The user's alert (105.50 reaches 105.00, twice at most, 1 s apart) and another user's.
        File.WriteAllText(Path.Combine(lstrFolder, frmMDI.USER_ALERTS_FILE),
            "7|1001|5|3|INXFUT|2|1|watch|11|1|2|1|1050000" & vbLf & "8|1001|5|3|INXFUT|9|0|other|12|1|2|1|1000000" & vbLf)
        Try
            ' Connecting once and closing ensures the controller accepts connections before Start
            ' connects to it.
            ConnectWhenListening(lintTcpPort).Close()
            modMDI.Start(Path.Combine(lstrFolder, "FrontEnd.config"))
            gfrmMDIMain.Show()
            lobjFeed = StartFeed("239.255.7.3", lintUdpPort)
            Dim lobjShown As New List(Of String), lobjAt As New List(Of Double)
            Dim lobjWatch = Stopwatch.StartNew()
            Dim lobjBroadcast = gfrmMDIMain.Controls.Find("txtBroadcast", True)(0)
            ' Stops after 15 s, or 4 s after the first hit. That leaves room for a second hit 1 s
            ' later and for showing that a third never comes.
            While lobjWatch.Elapsed.TotalSeconds < 15 AndAlso (lobjShown.Count = 0 OrElse lobjWatch.Elapsed.TotalSeconds < lobjAt(0) + 4)
                Application.DoEvents()
                ' Text is recorded only when it changes. The two hits differ in "(1 of 2" and "(2
                ' of 2", so each counts.
                If lobjBroadcast.Text <> "" AndAlso (lobjShown.Count = 0 OrElse lobjShown(lobjShown.Count - 1) <> lobjBroadcast.Text) Then
                    lobjShown.Add(lobjBroadcast.Text) : lobjAt.Add(lobjWatch.Elapsed.TotalSeconds)
                End If
                Threading.Thread.Sleep(20)
            End While
            Assert.Equal(2, lobjShown.Count)
            Assert.StartsWith("Alert 11 : INXFUT at 105.5 reached 105 (1 of 2", lobjShown(0))
            Assert.StartsWith("Alert 11 : INXFUT at 105.5 reached 105 (2 of 2", lobjShown(1))
            ' The second hit must wait at least the alert's 1 s interval.
            Assert.True(lobjAt(1) - lobjAt(0) >= 1, "hits " & (lobjAt(1) - lobjAt(0)) & " s apart")
        Finally
            StopAll(lobjController, lobjFeed)
            gobjDirectControllerSocket.Close()
            gfrmMDIMain.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Hands the lines, each after its key (key, line, key, line ...), to the thread of an alert on
    ''' pstrAlertKey with the one condition given; returns the hits.
    ''' </summary>
    Private Shared Function AlertHits(ByVal pstrAlertKey As String, ByVal pstrPriceType As String, ByVal pstrType As String, ByVal plngValue As Long, ByVal ParamArray pstrKeysAndLines() As String) As Integer
        ' One alert on the key, with a count of 1 and exactly one condition.
        Dim lobjAlert As New UserAlert(pstrAlertKey)
        lobjAlert.Count = 1
        lobjAlert.UserAlertDetails.Add(New UserAlertDetails With {.AlertID = "1", .PriceType = pstrPriceType, .Type = pstrType, .Value = plngValue})
        Dim lobjThread As New UserAlertThread(lobjAlert)
        Dim lintHits As Integer
        ' The handler ignores its twelve arguments and only counts.
        AddHandler lobjThread.AlertHit, Sub(a, b, c, d, e, f, g, h, i, j, k, l) lintHits += 1
        ' Arguments are taken in pairs, key then line; an odd count makes i + 1 throw.
        For i = 0 To pstrKeysAndLines.Length - 1 Step 2
            lobjThread.CheckValues(pstrKeysAndLines(i), pstrKeysAndLines(i + 1))
        Next
        Return lintHits
    End Function

    ''' <summary>
    ''' Against an LTP of 105.50: type 1 hits at 1055000 but not at 1050000. At 1060000, type 3 hits
    ''' and type 2 does not. A 0.00 price gives no hit, and an alert keyed 1002^5^3 ignores the 1001
    ''' line.
    ''' </summary>
    <Theory>
    <InlineData("1", 1055000L, "1001^5^3", "105.50", True)>
    <InlineData("1", 1050000L, "1001^5^3", "105.50", False)>
    <InlineData("2", 1060000L, "1001^5^3", "105.50", False)>
    <InlineData("3", 1060000L, "1001^5^3", "105.50", True)>
    <InlineData("3", 1060000L, "1001^5^3", "0.00", False)>
    <InlineData("2", 1000000L, "1002^5^3", "105.50", False)>
    Public Sub AlertComparesTheLastTradedPriceOfItsOwnScriptOnly(ByVal pstrType As String, ByVal plngValue As Long, ByVal pstrKey As String, ByVal pstrLTP As String, ByVal pblnHit As Boolean)
        Assert.Equal(If(pblnHit, 1, 0), AlertHits(pstrKey, "1", pstrType, plngValue, "1001^5^3", "60|t|5|3|1001|||1500|" & pstrLTP & "|"))
    End Sub

    ''' <summary>An absolute arbitrage alert on legs at 100.25 and 100.00 is hit by their 0.25 difference.</summary>
    <Fact>
    Public Sub ArbitrageAlertComparesTheLegsWithTheirDecimals()
        ' The difference 100.25 - 100.00 = 0.25 matches 2500 with four implied decimals, so there
        ' is one hit.
        Assert.Equal(1, AlertHits("1001^5^3", "10", "1", 2500L, "1001^5^3", "60|t|5|3|1001|||1500|100.25|", "1002^5^3", "60|t|5|3|1002|||800|100.00|"))
    End Sub

    ''' <summary>
    ''' An index at 955.50 up 44.50 has changed by 44.50 / 1000 = 4.45%, scaled like every alert value.
    ''' </summary>
    <Fact>
    Public Sub IndexChangePercentageAlertComparesThePercentToTwoDecimals()
        Assert.Equal(1, AlertHits("INDEX", "14", "1", 44500L, "INDEX", "69|INDEX|955.50|44.50|"))
    End Sub
#End Region

End Class
