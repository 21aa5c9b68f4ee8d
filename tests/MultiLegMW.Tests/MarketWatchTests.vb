Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports DataForStocks
Imports MultiLegMW
Imports ServletServer
Imports Xunit

''' <summary>
''' The market watch window against the servlet server stand-in, fed line 61 ticks as the front end
''' hands them on.
''' </summary>
Public Class MarketWatchTests

    Private Shared Function StartServer() As Server
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim url = "http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port & "/"
        listener.Stop()
        Dim server As New Server(url)
        server.Start()
        GetDataForStocks.GetInstance.ConnectionParameters.ServletServerURL = url
        Return server
    End Function

    ''' <summary>A line 61 of a security with its best buy (16) and sell (19) price.</summary>
    Private Shared Function Tick(ByVal token As String, ByVal buy As String, ByVal sell As String) As String
        Dim fields = Enumerable.Repeat("0", 58).ToArray()
        fields(0) = "61" : fields(2) = "5" : fields(3) = "3" : fields(4) = token : fields(16) = buy : fields(19) = sell
        Return String.Join("|", fields)
    End Function

    Private Shared Sub AddRow(ByVal server As Server, ByVal ParamArray tokens() As String)
        Dim watch = server.MarketWatches(1)
        watch.Rows.Add(tokens.Select(Function(t, n) New Server.MarketWatchLeg With {.Id = 100 + watch.Rows.Count * 10 + n, .RowState = 1, .Key = t & "^5^3"}).ToList())
    End Sub

    <Fact>
    Public Sub OpensWithColumnsAndRowsAndATickRecomputesTheFormulaColumn()
        Dim server = StartServer()
        Dim form As New frmMultiLegMW
        Try
            server.MarketWatches(1) = New Server.MarketWatch With {.Id = 1, .Name = "Spreads", .Legs = "Near^5^3,Far^5^3"}
            AddRow(server, "501", "502")
            server.Formulas.Add(New Server.SavedFormula With {.Id = 7, .Name = "Spread", .Formula = "1.SellPrice-0.BuyPrice", .NoOfLegs = 2})
            form.Show()
            Dim grid = form.MarketWatchControl
            Assert.Equal({"Near Token", "Near LTP", "Near Buy", "Near Sell", "Far Token", "Far LTP", "Far Buy", "Far Sell", "Spread"},
                         grid.MW_Columns_Array.Select(Function(c) c.Title).ToArray())
            Assert.Equal("501^5^3~502^5^3", grid.GetKeys(0, -1))

            form.ProcessBroadCast(Tick("501", "100.25", "100.5"))
            form.ProcessBroadCast(Tick("502", "101", "101.75"))
            Assert.Equal("100.25", grid.MWData_2D_Array(0)(2).Value)
            Assert.Equal("1.5000", grid.MWData_2D_Array(0)(8).Value)

            form.ProcessBroadCast(Tick("502", "101", "102"))
            Assert.Equal("1.7500", grid.MWData_2D_Array(0)(8).Value)
            Assert.Equal(Constant.GridConstants.CellState.Up, grid.MWData_2D_Array(0)(8).State)
        Finally
            form.Close()
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ARowAddedSendsItsOpenLineAndTakesTicksAndDeletingItSendsRemoveAndDropsItsTokens()
        Dim server = StartServer()
        Dim form As New frmMultiLegMW
        Dim lines As New List(Of String)
        Dim handler As MarketWatchHelper.SendOpenCloseMessageToServerEventHandler = Sub(ByRef line As String) lines.Add(line)
        AddHandler MarketWatchHelper.SendOpenCloseMessageToServer, handler
        Try
            server.MarketWatches(1) = New Server.MarketWatch With {.Id = 1, .Name = "Spreads", .Legs = "Near^5^3,Far^5^3"}
            AddRow(server, "501", "502")
            form.Show()
            GetDataForStocks.GetInstance.UserId = 9
            Dim reply = GetDataForStocks.GetInstance.GetDataFromServer(Constants.MarketwatchConstants.URL_ADD_ARBITRAGE_MARKET_WATCH_TOKENS,
                {"MWTMWID", "rowcount", "MWTToken0", "MWTEXID0", "MWTSegmentId0", "MWTToken1", "MWTEXID1", "MWTSegmentId1"},
                {"1", "2", "601", "5", "3", "602", "5", "3"}, False, Nothing)
            form.AddRowToMW(reply)

            Dim grid = form.MarketWatchControl
            Assert.Equal(2, grid.MaxRow)
            Assert.Equal("Open|9||1|601^5^3~602^5^3", lines.Single())
            Dim row = Array.FindIndex(grid.MW_Rows_Array, Function(r) r.KeysTEM(0) = "601^5^3")
            form.ProcessBroadCast(Tick("602", "55.5", "56"))
            Assert.Equal("55.5", grid.MWData_2D_Array(row)(6).Value)

            grid.OnItemClicked(row, 0)
            Assert.True(form.DeleteCurrentRow())
            Assert.Equal("Remove|9||1|601^5^3~602^5^3", lines(1))
            Assert.Equal(1, grid.MaxRow)
            Assert.Equal("501^5^3~502^5^3", grid.GetKeys(0, -1))
            Dim deadline = DateTime.Now.AddSeconds(10)
            Do While server.MarketWatches(1).Rows.Count > 1 AndAlso DateTime.Now < deadline
                Threading.Thread.Sleep(50)
            Loop
            Assert.Equal({"501^5^3", "502^5^3"}, server.MarketWatches(1).Rows.Single().Select(Function(l) l.Key).ToArray())
        Finally
            RemoveHandler MarketWatchHelper.SendOpenCloseMessageToServer, handler
            form.Close()
            server.Stop()
        End Try
    End Sub

End Class
