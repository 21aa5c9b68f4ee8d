Imports System.Reflection
Imports DataForStocks
Imports Search
Imports ServletServer
Imports Xunit

''' <summary>
''' These tests drive frmContractAFX against a local HTTP server. They check the requests it sends
''' and the form state the replies leave.
''' </summary>
Public Class ContractSearchTests

    ''' <summary>A control of the form (its Friend WithEvents fields).</summary>
    Private Shared Function Ctl(Of T)(ByVal pobjForm As Object, ByVal pstrName As String) As T
        ' Both public and non-public properties are searched, so every control of the form can be
        ' reached by name.
        Return CType(pobjForm.GetType().GetProperty(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(pobjForm), T)
    End Function

    Private Shared Function StartServer() As Server
        Dim url = "http://127.0.0.1:" & FreePort() & "/"
        Dim server As New Server(url)
        server.Start()
        ' This sets the shared GetDataForStocks instance's URL, so every later request from the
        ' forms goes to this server.
        GetDataForStocks.GetInstance.ConnectionParameters.ServletServerURL = url
        Return server
    End Function

    <Fact>
    Public Sub FindListsTheContractsOfTheCodeTypedAndADoubleClickFillsTheContractsDetails()
        Dim server = StartServer()
        Dim objMDI As New OrderEntry.frmMDI
        Try
            objMDI.Show()
            Dim mnuSearch = CType(objMDI.MainMenuStrip.Items("mnuSearch"), ToolStripMenuItem)
            ' The menu items are found by name, not by text.
            mnuSearch.DropDownItems("mnuContractAFX").PerformClick()
            Dim objForm = objMDI.MdiChildren.OfType(Of frmContractAFX).Single()
            Dim txtSymbol = Ctl(Of GUI.AutoCompleteTextBox)(objForm, "txtSymbol")
            Assert.Contains("ABCITP", txtSymbol.Choices)

            txtSymbol.Text = "ABCITP"
            Ctl(Of Button)(objForm, "btnFind").PerformClick()
            Dim lstContract = Ctl(Of ListView)(objForm, "lstContract")
            Dim objItem = Assert.IsType(Of ContractItem)(Assert.Single(lstContract.Items.Cast(Of ListViewItem)))
            Assert.Equal(870001L, objItem.Id)
            Assert.Equal("ABC ITP", objItem.SubItems(1).Text)
            ' The find sends the typed code as Symbol in the first request.
            Assert.Equal("ABCITP", server.Received(0)("Symbol"))

            objItem.Selected = True
            ' OnDoubleClick is protected, so it is called by reflection. It raises the
            ' double-click with the item selected.
            GetType(ListView).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lstContract, {EventArgs.Empty})
            ' The double-click sends a second request carrying the chosen contract's id under
            ' f_Id.
            Assert.Equal("870001", server.Received(1)(Constants.AFXContractBean.f_Id))
            Assert.Equal("870001", Ctl(Of TextBox)(objForm, "txtBINXToken").Text)
            Assert.Equal("ITPINS", Ctl(Of TextBox)(objForm, "txtBINXInstrumentName").Text)
            ' The token, instrument name and lot are filled from that reply.
            Assert.Equal("1000", Ctl(Of TextBox)(objForm, "txtBINXTradableLot").Text)
        Finally
            objMDI.Close()
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub FindWithNoContractCodeIsRefusedWithItsMessageAndAskNothingOfTheServer()
        Dim server = StartServer()
        Dim objForm As New frmContractAFX
        Try
            objForm.Show()
            Ctl(Of GUI.AutoCompleteTextBox)(objForm, "txtSymbol").Text = ""
            ' An empty symbol is refused with a message before any request, so Received stays
            ' empty.
            Assert.Equal({"Please enter the Symbol"}, MessagesShownBy(Sub() Ctl(Of Button)(objForm, "btnFind").PerformClick()))
            Assert.Empty(server.Received)

            ' A search the server finds nothing for, after one that listed a contract, shows the
            ' server's message and lists nothing.
            Ctl(Of GUI.AutoCompleteTextBox)(objForm, "txtSymbol").Text = "ABCITP"
            ' This find lists the one contract, so the following check shows that the list is
            ' cleared.
            Ctl(Of Button)(objForm, "btnFind").PerformClick()
            Assert.Single(Ctl(Of ListView)(objForm, "lstContract").Items)
            Ctl(Of TextBox)(objForm, "txtOptionType").Text = "CE"
            Assert.Equal({"No contract found"}, MessagesShownBy(Sub() Ctl(Of Button)(objForm, "btnFind").PerformClick()))
            ' The second find is Received(1) and carries the option type CE.
            Assert.Equal("CE", server.Received(1)("OptionType"))
            Assert.Empty(Ctl(Of ListView)(objForm, "lstContract").Items)
        Finally
            ' The form is closed and the server stopped even when an assertion fails.
            objForm.Close()
            server.Stop()
        End Try
    End Sub

End Class
