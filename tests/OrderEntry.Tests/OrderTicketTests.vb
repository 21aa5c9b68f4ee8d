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
''' entered in its ticket and saved (the first save validates, the second, the confirm key's, sends),
''' and the servlet server stand-in receives it.
''' </summary>
Public Class OrderTicketTests
    Implements IDisposable

    ''' <summary>
    ''' Orders sent by the front end arrive in Received, which Orders(pintCount) reads under the
    ''' list's own lock.
    ''' </summary>
    Private ReadOnly mobjServer As ServletServer.Server
    ' The message boxes the program shows are closed (OK) as they appear; mlstMessages keeps their texts.
    Private ReadOnly mobjMessageBoxes As New MessageBoxCatcher()
    Private ReadOnly mlstMessages As List(Of String) = mobjMessageBoxes.Texts
    ' The entered password as the start left it, the settings file naming gstrTransactionPwd.
    Private ReadOnly mstrTransactionPwdAtStart As String

    ' The servlet server stand-in's port, which the settings also give as DirectController's.
    Private ReadOnly mintPort As Integer = FreePort()

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a fresh server on its own port
    ''' and a freshly started front end.
    ''' </summary>
    Public Sub New()
        mobjServer = New ServletServer.Server("http://127.0.0.1:" & mintPort & "/")
        mobjServer.Start()
        AddISSOR()
        ' The password is cleared before the start and the value the start leaves is recorded. It
        ' is then set to "t7", the settings' transaction password, for the other tests. The
        ' password test puts back the recorded value so that it gets prompted.
        gstrTransactionPwd = ""   ' a new session
        StartFrontEnd("2:1:1,2:2:2", "")
        mstrTransactionPwdAtStart = gstrTransactionPwd
        gstrTransactionPwd = "t7"
        ' Off, saving opens no frmOrderDetails. The modify test turns it on and expects that
        ' window.
        gblnShowOrderDetails = False
    End Sub

    ''' <summary>Starts the front end from a settings file of the user's exchange, market and segment ids and the settings added.</summary>
    Private Sub StartFrontEnd(ByVal pstrExchangeMarketSegments As String, ByVal pstrMoreSettings As String)
        ' DirectControllerPort and ServletServerURL both use mintPort, so the front end's HTTP
        ' requests reach mobjServer.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        IO.File.WriteAllText(file,
            "<configuration><appSettings>" &
            "<add key=""UserId"" value=""7"" /><add key=""LoginId"" value=""ASHA"" /><add key=""LoginKey"" value=""K7"" />" &
            "<add key=""TransactionPassword"" value=""t7"" /><add key=""UserType"" value=""2"" /><add key=""gstrMyTitle"" value=""FE"" />" &
            "<add key=""ExchangeMarketSegments"" value=""" & pstrExchangeMarketSegments & """ /><add key=""DirectControllerIP"" value=""127.0.0.1"" />" &
            "<add key=""DirectControllerPort"" value=""" & mintPort & """ /><add key=""ServletServerURL"" value=""http://127.0.0.1:" & mintPort & "/"" />" &
            "<add key=""gstrTransactionPwd"" value=""t7"" /><add key=""SEGMENT_VALUES"" value=""1|Normal~2|Delivery"" />" &
            pstrMoreSettings & "</appSettings></configuration>")
        ' Show and DoEvents after Start let the main form load before its menus are clicked.
        modMDI.Start(file)
        gfrmMDIMain.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The cash ticket reads ISSOR through AppSettingsReader, from the settings of the process (the
    ''' test runner's here), so the key is added to them.
    ''' </summary>
    Friend Shared Sub AddISSOR()
        ' The process's configuration is reached through the non-public configSystem field of
        ' ConfigurationManager and its non-public Configuration property. The key is then added to
        ' the in-memory appSettings section.
        Dim objConfigSystem = GetType(System.Configuration.ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim objSettings = CType(CType(objConfigSystem.GetType().GetProperty("Configuration", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objConfigSystem), System.Configuration.Configuration).GetSection("appSettings"), System.Configuration.AppSettingsSection).Settings
        ' The key is added only when absent, because every test constructor and
        ' WindowPlacementTests call this again.
        If objSettings("ISSOR") Is Nothing Then objSettings.Add("ISSOR", "False")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pumping comes first so that late replies are handled while the forms they update still
        ' exist.
        Pump(500)   ' the replies of the servlet server arrive on other threads
        mobjMessageBoxes.Dispose()
        ' A floating window stays in OpenForms, hidden, after its order is sent, so each one is
        ' disposed here. ToList takes a copy because disposing changes OpenForms during the loop.
        For Each objForm In Application.OpenForms.OfType(Of frmFloatingOrder).ToList()
            objForm.Dispose()
        Next
        gfrmMDIMain.Close()
        mobjServer.Stop()
    End Sub

    ''' <summary>
    ''' The loop runs the message loop for the given time, so work handed to the UI thread from
    ''' other threads gets done. Sleep(10) keeps it from spinning.
    ''' </summary>
    Private Shared Sub Pump(ByVal pintMilliseconds As Integer)
        Dim objWatch = Diagnostics.Stopwatch.StartNew()
        While objWatch.ElapsedMilliseconds < pintMilliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Runs the Orders menu entry of that text; returns the ticket the floating window shows.</summary>
    Private Shared Function OpenTicket(ByVal pstrMenu As String) As Control
        ' Menu items are matched by their text, including the "&" accelerator. First throws when
        ' no item matches.
        Dim menu = DirectCast(gfrmMDIMain.MainMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "&Orders"), ToolStripMenuItem)
        menu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = pstrMenu).PerformClick()
        Application.DoEvents()
        Return TicketOf(Floating())
    End Function

    Private Shared Function Floating() As frmFloatingOrder
        ' Single fails when none or more than one floating order window is open.
        Return Application.OpenForms.OfType(Of frmFloatingOrder).Single()
    End Function

    Private Shared Function TicketOf(ByVal pfrmFloating As frmFloatingOrder) As Control
        ' The ticket is found by position, as the first child of the floating window's first
        ' child.
        Return pfrmFloating.Controls(0).Controls(0)
    End Function

    Private Shared Function Field(ByVal pobjTicket As Object, ByVal pstrName As String) As Object
        ' WithEvents controls in VB are properties, and Public or NonPublic finds them however
        ' they are declared. A misspelled name makes GetProperty return Nothing and the call fail.
        Return pobjTicket.GetType().GetProperty(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(pobjTicket)
    End Function

    ''' <summary>Enters an NSE equity order for RELIANCE in the cash ticket.</summary>
    Private Shared Sub EnterCashOrder(ByVal ticket As Control, ByVal pstrQuantity As String)
        DirectCast(Field(ticket, "cboExchange"), ComboBox).SelectedItem = "NSE"
        DirectCast(Field(ticket, "txtSymbolNse"), ComboBox).SelectedItem = "RELIANCE"
        ' Index 1 is the second entry of SEGMENT_VALUES "1|Normal~2|Delivery", so the order is
        ' sent with OESegment "2".
        DirectCast(Field(ticket, "CmbSegment"), ComboBox).SelectedIndex = 1
        DirectCast(Field(ticket, "txtSeries"), TextBox).Text = "EQ"
        ' This is a late-bound property set on the back office id control, returned from Field as
        ' Object.
        Field(ticket, "ctlBackOfficeId").SetTxtBackOfficeId = "C1001"
        DirectCast(Field(ticket, "txtVolume"), TextBox).Text = pstrQuantity
        DirectCast(Field(ticket, "txtPrice"), TextBox).Text = "2500.50"
    End Sub

    ''' <summary>Validates and confirms, as Enter and then the confirm key do.</summary>
    Private Shared Function Save(ByVal ticket As Control) As Boolean
        ' The first call validates and the second sends. Only the sending pass's result is
        ' returned.
        DirectCast(ticket, IBuySellControl).SaveOrder()
        Return DirectCast(ticket, IBuySellControl).SaveOrder()
    End Function

    ''' <summary>
    ''' The method polls up to 200 times, pumping 20 ms each time, about four seconds in all, until
    ''' pintCount requests have arrived. It then returns a copy whether or not the count was
    ''' reached, so callers check the count themselves. With pintCount 0 it returns at once.
    ''' </summary>
    Private Function Orders(ByVal pintCount As Integer) As List(Of ServletServer.ServletRequest)
        For i = 1 To 200
            ' The server adds requests from its own threads, so reads take the same lock.
            SyncLock mobjServer.Received
                If mobjServer.Received.Count >= pintCount Then Exit For
            End SyncLock
            Pump(20)
        Next
        SyncLock mobjServer.Received
            Return mobjServer.Received.ToList()
        End SyncLock
    End Function

    <Fact>
    Public Sub CashBuyReachesTheServletServer()
        Dim ticket = OpenTicket("&Buy")
        Assert.IsType(Of BuySellCashControl)(ticket)
        EnterCashOrder(ticket, "10")
        Assert.True(Save(ticket))
        Dim order = Orders(1).Single()
        Assert.Equal("AddOrder", order.Servlet)
        ' Buy sends indicator "1". The token 2885 is not typed in: it comes from choosing
        ' RELIANCE.
        Assert.Equal({"RELIANCE", "EQ", "10", "2500.50", "C1001", "1", "2885", "2"},
                     {order("OESymbol"), order("OESeries"), order("OEVolume"), order("OEPrice"), order("UserBackOfficeId"), order("OEBuySellIndicator"), order("OEToken"), order("OESegment")})
        ' A sent order hides the floating window.
        Assert.False(Floating().Visible)
    End Sub

    <Fact>
    Public Sub CashSellCarriesTheSellIndicatorAndColour()
        Dim ticket = OpenTicket("&Sell")
        Assert.Equal(Drawing.Color.Red, ticket.BackColor)
        EnterCashOrder(ticket, "5")
        Assert.True(Save(ticket))
        Assert.Equal("2", Orders(1).Single()("OEBuySellIndicator"))
    End Sub

    <Fact>
    Public Sub EmptyQuantityIsRefusedWithItsMessage()
        Dim ticket = OpenTicket("&Buy")
        EnterCashOrder(ticket, "")
        ' Only one SaveOrder is made, since the validating pass must refuse the empty volume.
        Assert.False(DirectCast(ticket, IBuySellControl).SaveOrder())
        ' The pump lets the message box appear and be caught before its text is checked.
        Pump(300)
        Assert.StartsWith("Volume : ", mlstMessages.Single())
        Assert.Empty(Orders(0))
    End Sub

    ''' <summary>Pro ticked and unticked again gives back the account entered, not the previous order's.</summary>
    <Fact>
    Public Sub ProClientTickedAndUntickedGivesBackTheEnteredAccount()
        Dim ticket = OpenTicket("&Buy")
        EnterCashOrder(ticket, "10")
        ' A previous order's account is set before Pro is ticked, so unticking has "C0999" on
        ' offer. The send must still carry the "C1001" that was typed.
        BuySellCashControl.BACKOFFICE_ID_OF_PREVIOUS_ORDER = "C0999"
        DirectCast(Field(ticket, "chkProClient"), CheckBox).Checked = True
        DirectCast(Field(ticket, "chkProClient"), CheckBox).Checked = False
        Assert.True(Save(ticket))
        Assert.Equal("C1001", Orders(1).Single()("UserBackOfficeId"))
    End Sub

    <Fact>
    Public Sub DerivativesOrderLoadsTheContractOfTheChosenExpiry()
        Dim ticket = OpenTicket("&Derivatives Buy")
        Assert.IsType(Of BuySellFuturesControl)(ticket)
        Assert.Equal("NSE", DirectCast(Field(ticket, "cboExchange"), ComboBox).Text)   ' the first exchange traded in the derivative market
        Dim selector = DirectCast(Field(ticket, "ctlContractSelector"), ContractSelector.ContractSelector)
        selector.InstrumentName = "FUTIDX"
        selector.Symbol = "NIFTY"
        selector.OptionType = "XX"
        Assert.Equal({"31-Jan-2030", "28-Feb-2030"}, selector.ExpiryDates)
        ' The expiry combo is the third child of the selector's first child. Index 1 picks
        ' "28-Feb-2030", whose contract id is 35002.
        DirectCast(selector.Controls(0).Controls(2), ComboBox).SelectedIndex = 1   ' the user picks the second expiry
        Assert.Equal("35002", Field(ticket, "OrderInfo").ContractInfo.Id.ToString())
        Field(ticket, "ctlBackOfficeId").SetTxtBackOfficeId = "C1001"
        DirectCast(Field(ticket, "txtVolume"), TextBox).Text = "50"
        DirectCast(Field(ticket, "txtPrice"), TextBox).Text = "12000"
        Save(ticket)   ' (the derivatives order returns False once sent: the sending pass validates nothing)
        Dim order = Orders(1).Single()
        Assert.Equal({"AddOrder", "35002", "FUTIDX", "NIFTY", "50"}, {order.Servlet, order("OEToken"), order("OEInstrumentType"), order("OESymbol"), order("OEVolume")})
    End Sub

    ''' <summary>
    ''' With the default exchange set, Derivatives Buy opens on it and lists its contracts, though the user trades
    ''' the derivative market on IIBX first.
    ''' </summary>
    <Fact>
    Public Sub TheDefaultExchangeOfTheSettingsOpensTheDerivativesTicketOnIt()
        ' The front end is restarted with other settings inside the test. Dispose then closes this
        ' second main form.
        gfrmMDIMain.Close()
        StartFrontEnd("1:2:2,2:2:2", "<add key=""ALWAYS_USE_DEFAULT_EXCHANGE"" value=""True"" /><add key=""DEFAULT_EXCHANGE"" value=""NSE"" />")
        Dim ticket = OpenTicket("&Derivatives Buy")
        Dim selector = DirectCast(Field(ticket, "ctlContractSelector"), ContractSelector.ContractSelector)
        selector.InstrumentName = "FUTIDX"
        selector.Symbol = "NIFTY"
        selector.OptionType = "XX"
        Assert.Equal("NSE", DirectCast(Field(ticket, "cboExchange"), ComboBox).Text)
        Assert.Equal({"31-Jan-2030", "28-Feb-2030"}, selector.ExpiryDates)
    End Sub

    <Fact>
    Public Sub AStopLossDerivativesOrderStillNeedsItsTriggerPrice()
        ' The order window is opened straight from GetCurrentlySelectedScript's first result, not
        ' through the Orders menu.
        Dim ticket = TicketOf(gfrmMDIMain.OpenOrderWindow(gfrmMDIMain.GetCurrentlySelectedScript("35001^2^2", 1, 0, False, "35001^2^2", False)(0), "BUY"))
        DirectCast(Field(ticket, "cboBookType"), ComboBox).SelectedItem = Constants.General.ORDER_TYPE_SL
        Field(ticket, "ctlBackOfficeId").SetTxtBackOfficeId = "C1001"
        DirectCast(Field(ticket, "txtVolume"), TextBox).Text = "50"
        DirectCast(Field(ticket, "txtPrice"), TextBox).Text = "12000"
        ' A single SaveOrder is enough here, because the validating pass refuses an SL order with
        ' no trigger price.
        Assert.False(DirectCast(ticket, IBuySellControl).SaveOrder())
        Pump(300)
        Assert.Equal("Please enter TriggerPrice for StopLoss order.", mlstMessages.Single())
    End Sub

    ''' <summary>On BSE a limit order's price below one is a price: the protection percent stays closed.</summary>
    <Fact>
    Public Sub ALimitPriceBelowOneOnBSEKeepsTheProtectionPercentClosed()
        gfrmMDIMain.Close()
        StartFrontEnd("1:2:2", "")
        Dim ticket = TicketOf(gfrmMDIMain.OpenOrderWindow(gfrmMDIMain.GetCurrentlySelectedScript("860001^1^2", 1, 0, False, "860001^1^2", False)(0), "BUY"))
        Dim objBookType = DirectCast(Field(ticket, "cboBookType"), ComboBox)
        ' The price is entered while SL is selected, and the book type is then switched back to
        ' limit. The trigger field must be disabled after that switch.
        objBookType.SelectedItem = Constants.General.ORDER_TYPE_SL
        DirectCast(Field(ticket, "txtPrice"), TextBox).Text = "0.40"
        objBookType.SelectedItem = Constants.General.ORDER_TYPE_LIMIT
        Assert.False(DirectCast(Field(ticket, "txtTriggerPrice"), TextBox).Enabled)
    End Sub

    ''' <summary>As a market watch row's Buy opens it: the contract's order at the row's price, shown with four decimals.</summary>
    <Fact>
    Public Sub ATicketOpenedAtAPriceSendsItUnchanged()
        Dim objOrder = DirectCast(gfrmMDIMain.GetCurrentlySelectedScript("35001^2^2", 1, 0, False, "35001^2^2", True)(0), OrderInfo)
        objOrder.Price = "12000"
        Dim ticket = TicketOf(gfrmMDIMain.OpenOrderWindow(objOrder, "BUY"))
        ' The row's "12000" is shown with four decimals, and that text is what gets sent.
        Assert.Equal("12000.0000", DirectCast(Field(ticket, "txtPrice"), TextBox).Text)
        Field(ticket, "ctlBackOfficeId").SetTxtBackOfficeId = "C1001"
        DirectCast(Field(ticket, "txtVolume"), TextBox).Text = "50"
        Save(ticket)
        Assert.Equal({"35001", "12000.0000"}, {Orders(1).Single()("OEToken"), Orders(1).Single()("OEPrice")})
    End Sub

    <Fact>
    Public Sub ModifyOfAHeldOrderSendsTheChangeAndShowsIt()
        EnterCashOrder(OpenTicket("&Buy"), "10")
        ' The order is first sent once, so the server holds it. Its volume and price are then read
        ' back for the edit.
        Save(TicketOf(Floating()))
        Dim held = Orders(1).Single()
        gblnShowOrderDetails = True
        Dim objOrder As New CashOrderInfo With {.Exchange = "NSE", .Market = Constants.General.MKT_EQUITY, .Symbol = "RELIANCE", .Series = "EQ",
            .Token = 2885, .Volume = held("OEVolume"), .Price = held("OEPrice"), .BookType = "RL", .BackOfficeId = "C1001", .BuySellIndicator = "BUY", .OrderId = "1", .OrderNumber = "1", .Mode = 2}
        Floating().EditOrder(objOrder)
        Dim ticket = TicketOf(Floating())
        DirectCast(Field(ticket, "txtPrice"), TextBox).Text = "2490"
        ' This first SaveOrder opens frmOrderDetails, because gblnShowOrderDetails is on. Changed
        ' rows are drawn in red, with the new value in SubItems(1).
        DirectCast(ticket, IBuySellControl).SaveOrder()
        Dim details = Application.OpenForms.OfType(Of frmOrderDetails).Single()
        Dim changed = DirectCast(details.Controls(0), ListView).Items.Cast(Of ListViewItem).Where(Function(i) i.ForeColor = Drawing.Color.Red)
        Assert.Equal("2490", changed.Single().SubItems(1).Text)
        Assert.True(DirectCast(ticket, IBuySellControl).SaveOrder())
        ' The second request received is the edit, after the first AddOrder.
        Dim edit = Orders(2)(1)
        Assert.Equal({"EditOrder", "1", "2490"}, {edit.Servlet, edit("OEID"), edit("OEPrice")})
        ' The pump lets the server apply the edit before its stored order "1" is read.
        Pump(300)
        Assert.Equal("2490", mobjServer.Orders("1")("OEPrice"))
    End Sub

    <Fact>
    Public Sub ModifyOfAnOrderTheServerDoesNotHoldShowsItsAnswer()
        ' The window is opened for an empty equity order, and EditOrder then loads order 99.
        Dim floating = DirectCast(gfrmMDIMain.OpenOrderWindow(New CashOrderInfo With {.Market = Constants.General.MKT_EQUITY}, "BUY"), frmFloatingOrder)
        floating.EditOrder(New CashOrderInfo With {.Exchange = "NSE", .Market = Constants.General.MKT_EQUITY, .Symbol = "RELIANCE", .Series = "EQ",
            .Token = 2885, .Volume = "10", .Price = "2500", .BackOfficeId = "C1001", .BuySellIndicator = "BUY", .OrderId = "99", .OrderNumber = "99", .Mode = 2})
        Assert.True(Save(TicketOf(floating)))
        Dim broadcast = gfrmMDIMain.Controls.Find("txtBroadcast", True)(0)
        ' The server's answer arrives later. The loop polls txtBroadcast up to 100 times, pumping
        ' 20 ms each time.
        For i = 1 To 100
            If broadcast.Text <> "" Then Exit For
            Pump(20)
        Next
        Assert.Equal("No order 99 to modify", broadcast.Text)
    End Sub

    <Fact>
    Public Sub TransactionPasswordIsAskedWhatTheSettingsHoldAndAWrongOneStopsTheOrder()
        ' The value the start left is put back so that SaveOrder asks for the password.
        gstrTransactionPwd = mstrTransactionPwdAtStart
        Dim ticket = OpenTicket("&Buy")
        EnterCashOrder(ticket, "10")
        ' The first prompt gets "wrong". Nothing then stands for pressing the fourth control,
        ' which ends the prompting.
        Dim lstrTyped As New Queue(Of String)({"wrong", Nothing})
        Dim lstrPrompts As New List(Of String)
        ' SaveOrder blocks while the prompt is open, so a UI timer running inside that modal loop
        ' answers the prompt.
        Dim tmrPrompt As New Timer With {.Interval = 50, .Enabled = True}
        AddHandler tmrPrompt.Tick, Sub()
                                       Dim objPrompt = Application.OpenForms.OfType(Of frmLockTerminal).FirstOrDefault()
                                       ' The handler does nothing until a prompt is open, and
                                       ' nothing more once the queue is used up.
                                       If objPrompt Is Nothing OrElse lstrTyped.Count = 0 Then Exit Sub
                                       Dim objControls = objPrompt.Controls.Cast(Of Control).ToList()
                                       ' The first control's text is recorded as the prompt shown,
                                       ' then the second control gets the typed text and the third
                                       ' is pressed.
                                       lstrPrompts.Add(objControls(0).Text)
                                       Dim strTyped = lstrTyped.Dequeue()
                                       If strTyped Is Nothing Then DirectCast(objControls(3), Button).PerformClick() : Exit Sub
                                       objControls(1).Text = strTyped
                                       DirectCast(objControls(2), Button).PerformClick()
                                   End Sub
        Assert.False(DirectCast(ticket, IBuySellControl).SaveOrder())
        ' The timer is disposed so that it cannot tick into later tests.
        tmrPrompt.Dispose()
        Assert.Equal({"Enter the transaction password", "Invalid transaction password"}, lstrPrompts)
        ' After a wrong password and the prompt ended, the stored password is empty and no order
        ' is sent.
        Assert.Equal("", gstrTransactionPwd)
        Pump(200)
        Assert.Empty(Orders(0))
    End Sub
End Class
