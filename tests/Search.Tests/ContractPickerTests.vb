Imports System.Reflection
Imports Search
Imports Xunit

''' <summary>
''' The picker is opened the way the multi-leg order entry opens it. Two rows are chosen, and the
''' test checks that SelectionFinished hands back those contracts.
''' </summary>
Public Class ContractPickerTests

    Private Shared Function Ctl(Of T)(ByVal pobjForm As Object, ByVal pstrName As String) As T
        ' Only non-public properties are searched, which is where the form's controls are.
        Return CType(pobjForm.GetType().GetProperty(pstrName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(pobjForm), T)
    End Function

    <Fact>
    Public Sub TheContractsChosenGoBackToTheCallerThroughSelectionFinished()
        ' As the multi-leg order entry opens it: exchange and market fixed, then a symbol searched.
        Dim objPicker As New frmSearchContracts()
        Dim objChosen As ScriptCollection = Nothing
        ' The handler keeps e.Script for the assertions made after OK.
        AddHandler objPicker.SelectionFinished, Sub(sender, e) objChosen = e.Script
        objPicker.MultiSelect = True
        objPicker.Show()
        ' Each id is set before its Fix call, exchange first and then market.
        objPicker.ExchangeId = 2
        objPicker.FixExchange()
        objPicker.MarketId = 2
        objPicker.FixMarket()
        objPicker.FindScrip("NIFTY", "", "", "", "", True)

        Dim lstScripts = Ctl(Of ListView)(objPicker, "lstScripts")
        ' The fourth column holds each listed contract's token.
        Assert.Equal({"35001", "35002", "35003", "35004"}, lstScripts.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text).ToArray())
        lstScripts.Items(0).Selected = True
        lstScripts.Items(2).Selected = True
        Ctl(Of Button)(objPicker, "btnOk").PerformClick()

        ' Rows 0 and 2 give tokens 35001 and 35003, in list order.
        Assert.Equal({35001L, 35003L}, objChosen.Select(Function(s) s.Token).ToArray())
        Assert.False(objPicker.Visible)
    End Sub

End Class
