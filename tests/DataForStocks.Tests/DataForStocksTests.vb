Imports System.Net
Imports System.Threading
Imports DataForStocks
Imports RecordSplitter
Imports ServletServer
Imports Xunit

Public Class DataForStocksTests

    Private Shared Function FreeLoopbackURL() As String
        ' Builds a loopback HTTP URL ending in a slash, on the port FreePort gives. It serves a
        ' listening server here and, in the last test, a URL that nothing listens on.
        Return "http://127.0.0.1:" & FreePort() & "/"
    End Function

    <Fact>
    Public Sub PostsThePairsToTheServletAndTheReplyComesBackInRecordsAndFields()
        Dim url = FreeLoopbackURL()
        Dim server As New Server(url)
        ' A servlet that answers a table of the names and values it was posted.
        server.Servlets("ListAFXContracts") = Function(r) {New String() {"0", "ok"}, New String() {"1"},
            r.Pairs.Select(Function(p) p.Key).ToArray(), r.Pairs.Select(Function(p) p.Value).ToArray()}
        server.Start()
        Try
            ' GetInstance is shared, so each test points its ServletServerURL at its own URL
            ' before calling.
            GetDataForStocks.GetInstance.ConnectionParameters.ServletServerURL = url
            ' The third pair is Nothing in both arrays and does not reach the servlet. The token's
            ' space, & and = arrive unchanged.
            Dim reply = GetDataForStocks.GetInstance().GetDataFromServer("ListAFXContracts",
                New String() {"BINXID", "BINXToken", Nothing}, New String() {"42", "a b&c=d", Nothing}, False, Nothing)

            Dim received = server.Received.Single()
            Assert.Equal("ListAFXContracts", received.Servlet)
            Assert.Equal({"BINXID=42", "BINXToken=a b&c=d"}, received.Pairs.Select(Function(p) p.Key & "=" & p.Value).ToArray())

            ' The servlet's reply is four records: status "0","ok", then "1", then the posted
            ' names, then the posted values. Record 3 is therefore read by the column names in
            ' record 2.
            Dim records As New RecordHelper(reply)
            Assert.Equal(4, records.numberOfRecords())
            Assert.Equal("0", records.getField(0, 0))
            Assert.Equal("42", records.getFieldByName(3, "BINXID"))
            Assert.Equal("a b&c=d", records.getFieldByName(3, "BINXToken"))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SplitsRecordsAndFieldsAndFindsAFieldByItsColumnName()
        ' "~" splits records and "|" splits fields. "0|ok|" gives three fields with the last one
        ' empty, and "BINXID|BINXToken" names the columns. Record 3 ("7|") has an empty BINXToken,
        ' and record 4 ("8|T9") gives T9.
        Dim data = "0|ok|~2|~BINXID|BINXToken~7|~8|T9"
        Dim records As New RecordHelper(data)
        Assert.Equal(5, records.numberOfRecords())
        Assert.Equal({"0", "ok", ""}, records.getRecord(0))
        Assert.Equal("2", records.getField(1, 0))
        Assert.Equal("", records.getFieldByName(3, "BINXToken"))
        Assert.Equal("T9", records.getFieldByName(4, "BINXToken"))
        ' The unsplit input comes back as given.
        Assert.Equal(data, records.GetActualData())
    End Sub

    <Fact>
    Public Sub WithNoServerListeningTheCallThrowsAndACallbackGetsAFailureStatus()
        GetDataForStocks.GetInstance.ConnectionParameters.ServletServerURL = FreeLoopbackURL()
        Dim names = New String() {"BINXID"}
        Dim values = New String() {"42"}
        ' With no callback the call is synchronous, and the refused connection surfaces as a
        ' WebException.
        Assert.ThrowsAny(Of WebException)(Function() GetDataForStocks.GetInstance.GetDataFromServer("ListAFXContracts", names, values, False, Nothing))

        Dim reply As String = Nothing
        Dim arrived As New ManualResetEvent(False)
        ' With a callback the call returns "" at once. The failure arrives later as a reply whose
        ' first field is STATUS_FAILURE and whose second field is a non-empty message. The event
        ' lets the test wait up to 30 s for it.
        Assert.Equal("", GetDataForStocks.GetInstance.GetDataFromServer("ListAFXContracts", names, values, False,
            Sub(r)
                reply = r
                arrived.Set()
            End Sub))
        Assert.True(arrived.WaitOne(30000))
        Dim records As New RecordHelper(reply)
        Assert.Equal(RecordHelper.STATUS_FAILURE, records.getField(0, 0))
        Assert.NotEqual("", records.getField(0, 1))
    End Sub

End Class
