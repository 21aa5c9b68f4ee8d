Imports System.Reflection
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

''' <summary>
''' The market watch opened from the front end's menu, against the servlet server stand-in, fed by
''' DirectController (or a listener in its place, to read the lines it is sent).
''' </summary>
Public Class MarketWatchTests

    <Fact>
    Public Sub OpensWithColumnsAndRowsAndATickRecomputesTheFormulaColumn()
        ' The controller starts first so its TcpPort can be given to the front end. Using disposes
        ' the two in reverse order.
        Using dc As New DirectControllerProcess, fe As New FrontEnd(dc.TcpPort)
            fe.AddRow("1100001", "1100002")
            ' A formula saved on the server before the watch opens appears as its last column.
            fe.Server.Formulas.Add(New ServletServer.Server.SavedFormula With {.Id = 7, .Name = "Spread", .Formula = "1.SellPrice-0.BuyPrice", .NoOfLegs = 2})
            Dim grid = fe.OpenMarketWatch().MarketWatchControl
            ' Four columns per leg, from the watch's Legs "Near^5^3,Far^5^3", then one per
            ' formula.
            Assert.Equal({"Near Token", "Near LTP", "Near Buy", "Near Sell", "Far Token", "Far LTP", "Far Buy", "Far Sell", "Spread"},
                         grid.MW_Columns_Array.Select(Function(c) c.Title).ToArray())
            ' GetKeys joins the row's leg keys with "~".
            Assert.Equal("1100001^5^3~1100002^5^3", grid.GetKeys(0, -1))

            ' The exchange's market pictures reach the watch through DirectController once it has subscribed the rows.
            FrontEnd.WaitFor(Function() grid.MWData_2D_Array(0)(2).Value = "100.25", Sub() dc.Feed(1100001, 10025, 10050))
            ' Spread = Far sell 101.75 − Near buy 100.25 = 1.5, shown with four decimals.
            FrontEnd.WaitFor(Function() grid.MWData_2D_Array(0)(8).Value = "1.5000", Sub() dc.Feed(1100002, 10100, 10175))
            Assert.Equal("1.5000", grid.MWData_2D_Array(0)(8).Value)
            ' Fed once: the same tick again would leave the cell unchanged rather than up.
            dc.Feed(1100002, 10100, 10200)
            ' Far sell 102.00 − 100.25 = 1.75. It rose from 1.5, so the cell is marked Up.
            FrontEnd.WaitFor(Function() grid.MWData_2D_Array(0)(8).Value = "1.7500")
            Assert.Equal("1.7500", grid.MWData_2D_Array(0)(8).Value)
            Assert.Equal(Constant.GridConstants.CellState.Up, grid.MWData_2D_Array(0)(8).State)
        End Using
    End Sub

    <Fact>
    Public Sub ARowAddedSendsItsOpenLineAndTakesTicksAndDeletingItSendsRemoveAndDropsItsTokens()
        ' No port is given, so a loopback listener stands in for DirectController, and the lines
        ' the front end sends can be read.
        Using fe As New FrontEnd
            fe.AddRow("501", "502")
            Dim form = fe.OpenMarketWatch()
            ' Discards the line sent when the watch opens, so the next ReadLine is the added row's
            ' line.
            fe.ReadLine()
            ' The scrip add screen of the main window's menu: a contract for each leg, then Enter.
            Dim scripAdd = gfrmMDIMain.OpenScripAdd()
            For Each pair In scripAdd.getctlScript.GetLegs().Zip({"GOLD", "SILVER"}, Function(l, s) Tuple.Create(l, s))
                Dim contract = CType(gobjUtilityScript.GetScript(5, 3, pair.Item2, "FUTCOM",
                    If(pair.Item2 = "GOLD", "1896564600", "1898983800"), "0", "XX"), Utilities.ContractBase)
                With pair.Item1.ctlContractSelector
                    ' The selector takes the contract's display expiry, so the scrip add screen
                    ' resolves the same contract.
                    .Symbol = pair.Item2 : .InstrumentName = "FUTCOM" : .ExpiryDate = contract.DisplayExpiryDate
                    .OptionType = "XX" : .DisplayStrikePrice = "0"
                End With
            Next
            ' ProcessCmdKey is protected, so Enter is delivered through reflection. No message may
            ' be shown.
            Assert.Empty(MessagesShownBy(Sub() GetType(Form).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(scripAdd, {New Message(), Keys.Enter})))

            Dim grid = form.MarketWatchControl
            Assert.Equal(2, grid.MaxRow)
            ' The line holds user id 9 and login key K9 from the settings file, watch 1, then each
            ' leg as key^token^0 joined by "~".
            Assert.Equal("Open|9|K9|1|1100001^5^3^1100001^0~1100002^5^3^1100002^0", fe.ReadLine())
            ' The new row is found by its first leg key rather than by an assumed index.
            Dim row = Array.FindIndex(grid.MW_Rows_Array, Function(r) r.KeysTEM(0) = "1100001^5^3")
            ' Tick puts the buy price in field 16. Token 1100002 is the Far leg, shown in column 6
            ' (Far Buy).
            fe.Feed(FrontEnd.Tick("1100002", "55.5", "56"), Function() grid.MWData_2D_Array(row)(6).Value = "55.5")
            Assert.Equal("55.5", grid.MWData_2D_Array(row)(6).Value)

            ' Selects the new row so that DeleteCurrentRow removes it.
            grid.OnItemClicked(row, 0)
            Assert.True(form.DeleteCurrentRow())
            Assert.Equal("Remove|9|K9|1|1100001^5^3^1100001^0~1100002^5^3^1100002^0", fe.ReadLine())
            Assert.Equal(1, grid.MaxRow)
            Assert.Equal("501^5^3~502^5^3", grid.GetKeys(0, -1))
            ' The server's rows change asynchronously, so the test polls for up to 10 s.
            Dim deadline = DateTime.Now.AddSeconds(10)
            Do While fe.Server.MarketWatches(1).Rows.Count > 1 AndAlso DateTime.Now < deadline
                Threading.Thread.Sleep(50)
            Loop
            Assert.Equal({"501^5^3", "502^5^3"}, fe.Server.MarketWatches(1).Rows.Single().Select(Function(l) l.Key).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BuyOnARowOpensTheTicketForThatLegsContractAtTheRowsPrice()
        Using fe As New FrontEnd
            fe.AddRow("1100001", "1100002")
            Dim grid = fe.OpenMarketWatch().MarketWatchControl
            ' Discards the open line, as above.
            fe.ReadLine()
            fe.Feed(FrontEnd.Tick("1100002", "101", "101.75"), Function() grid.MWData_2D_Array(0)(7).Value = "101.75")

            ' Column 7 is Far Sell, so the row's Far leg (SILVER) is the one traded.
            grid.OnItemClicked(0, 7)
            Assert.Empty(MessagesShownBy(Sub() grid.ContextMenuStrip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "&Buy").PerformClick()))
            Dim ticket = Application.OpenForms.OfType(Of frmFloatingOrder)().Single().Controls(0).Controls(0)
            Dim member = Function(name As String) ticket.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(ticket)
            Assert.Equal("SILVER", CType(member("ctlContractSelector"), ContractSelector.ContractSelector).Symbol)
            ' The ticket shows the row's sell price with four decimals.
            Assert.Equal("101.7500", CType(member("txtPrice"), TextBox).Text)
        End Using
    End Sub

    <Fact>
    Public Sub FastBuyOnTheMenuSendsTheSelectedRowsContractFromTheFastOrderPanel()
        Using fe As New FrontEnd
            fe.AddRow("1100001", "1100002")
            Dim grid = fe.OpenMarketWatch().MarketWatchControl
            fe.ReadLine()
            fe.Feed(FrontEnd.Tick("1100002", "101", "101.75"), Function() grid.MWData_2D_Array(0)(7).Value = "101.75")

            ' Selects the Far leg's cell, whose contract the fast order panel sends.
            grid.OnItemClicked(0, 7)
            Dim orders = gfrmMDIMain.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "&Orders")
            orders.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "&Fast Buy").PerformClick()
            Dim panel = Application.OpenForms.OfType(Of frmFastOrderEntryPanel)().Single()
            panel.Controls.Find("ctlBackOfficeId", True)(0).Controls(0).Text = "C1"
            panel.Controls.Find("txtVolume", True)(0).Text = "2"
            Assert.Empty(MessagesShownBy(Sub() CType(panel.Controls.Find("btnSend", True)(0), Button).PerformClick()))
            FrontEnd.WaitFor(Function() fe.Server.Orders.Count = 1)
            ' Keeps pumping messages for half a second after the first order, so that a second
            ' order would break Single.
            FrontEnd.WaitFor(Function() False, seconds:=0.5)
            Dim order = fe.Server.Orders.Values.Single()
            ' The order carries token 1100002, buy indicator "1", volume 2, and price 101.75
            ' unpadded.
            Assert.Equal({"1100002", "1", "2", "101.75"}, {order("OEToken"), order("OEBuySellIndicator"), order("OEVolume"), order("OEPrice")})
        End Using
    End Sub

End Class
