Imports System.Reflection
Imports System.Windows.Forms
Imports OrderEntry
Imports Xunit

''' <summary>
''' The multi-leg order window of the main window's menu: legs picked in the contract search, sent
''' to the servlet server stand-in, touchlines from the feed.
''' </summary>
Public Class MultiLegOrderTests

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Add Leg, then the contract of that symbol chosen in the search it opens.</summary>
    Private Shared Sub AddLeg(ByVal panel As Form, ByVal symbol As String)
        Find(Of Button)(panel, "btnAddLeg").PerformClick()
        Dim picker = Application.OpenForms.OfType(Of Search.frmSearchContracts)().Last()
        picker.FindScrip(symbol, "FUTCOM", "", "", "", True)
        Dim member = Function(name As String) picker.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(picker)
        CType(member("lstScripts"), ListView).Items(0).Selected = True
        CType(member("btnOk"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub TwoLegsPickedAndSubmittedReachTheServerAndASubmitWithOneLegIsRefused()
        Using fe As New FrontEnd
            Dim panel = gfrmMDIMain.OpenMultiLegOrderEntry()
            AddLeg(panel, "GOLD")
            Assert.Equal("OPENMBP|9|K9|1100001^5^3^1100001^0", fe.ReadLine())
            Assert.Equal({"Minimum Two Leg Required."}, MessagesShownBy(Sub() Find(Of Button)(panel, "btnSubmit").PerformClick()).ToArray())

            AddLeg(panel, "SILVER")
            fe.ReadLine()
            Dim legs = Find(Of Panel)(panel, "pnlBase").Controls.OfType(Of MultiLegOrderEntryControl)().ToArray()
            Assert.Equal({"BUY", "SELL"}, legs.Select(Function(l) l.BuySell).ToArray())
            ' The touchline of a leg follows the feed's line 60 of its contract: a buy leg shows the best sell price.
            Dim picture = Enumerable.Repeat("0", 40).ToArray()
            picture(0) = "60" : picture(2) = "5" : picture(3) = "3" : picture(4) = "1100001" : picture(16) = "100.25" : picture(31) = "100.50"
            fe.Feed(String.Join("|", picture), Function() legs(0).lblTouchLine.Text = "100.50")
            Assert.Equal("100.50", legs(0).lblTouchLine.Text)

            legs(0).txtqty.Text = "2" : legs(0).txtrate.Text = "100.50"
            legs(1).txtqty.Text = "3" : legs(1).txtrate.Text = "101.25"
            Find(Of CheckBox)(panel, "chkProClient").Checked = True
            panel.Controls.Find("ctlbackofficeid", True)(0).Controls.OfType(Of TextBox)().First().Text = "C1"
            Assert.Empty(MessagesShownBy(Sub() Find(Of Button)(panel, "btnSubmit").PerformClick()))
            FrontEnd.WaitFor(Function() fe.Server.MultiLegOrders.Count = 1)
            ' The reply reaches the window (on a pool thread) before the front end closes.
            FrontEnd.WaitFor(Function() False, seconds:=0.5)
            Dim order = fe.Server.MultiLegOrders.Single()
            Assert.Equal({"2", "1100001", "1", "2", "100.50", "1100002", "2", "3", "101.25"},
                         {order("TotalMultiLegOrders"), order("OEToken"), order("OEBuySellIndicator"), order("OEVolume"), order("OEPrice"),
                          order("OEToken2"), order("OEBuySellIndicator2"), order("OEVolume2"), order("OEPrice2")})
            Assert.Equal("", order("OESolicitorPeriod"))
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowMovedAndClosedOpensWhereItWasLeftAfterANewStart()
        ' The user's store (UserScreenFields.db beside the program) in a file of the test's own.
        Dim programStore = gobjSQLLiteUserScreenFieldsCon
        Dim store = IO.Path.GetTempFileName()
        gobjSQLLiteUserScreenFieldsCon = New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & store)
        Dim panels As New List(Of Form)
        Try
            Dim left As Drawing.Point
            Using fe As New FrontEnd
                panels.Add(gfrmMDIMain.OpenMultiLegOrderEntry())
                left = panels(0).Location + New Drawing.Size(41, 29)
                panels(0).Location = left
                panels(0).Close()
            End Using
            Using fe As New FrontEnd
                panels.Add(gfrmMDIMain.OpenMultiLegOrderEntry())
                Assert.Equal(left, panels(1).Location)
            End Using
        Finally
            panels.ForEach(Sub(p) p.Dispose())
            gobjSQLLiteUserScreenFieldsCon.Dispose()
            gobjSQLLiteUserScreenFieldsCon = programStore
            Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
            IO.File.Delete(store)
        End Try
    End Sub

End Class
