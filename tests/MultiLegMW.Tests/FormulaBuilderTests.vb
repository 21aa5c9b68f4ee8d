Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The formula builder opened from a market watch of the front end, saving to the servlet server
''' stand-in.
''' </summary>
Public Class FormulaBuilderTests

    Private Shared Function Save(ByVal builder As Form, ByVal name As String, ByVal formula As String) As List(Of String)
        builder.Controls.Find("txtFormulaName", True)(0).Text = name
        builder.Controls.Find("txtFormula", True)(0).Text = formula
        Return MessagesShownBy(Sub() CType(builder.Controls.Find("btnSave", True)(0), Button).PerformClick())
    End Function

    <Fact>
    Public Sub AFormulaIsCheckedSavedShownAsAColumnAndEditedAndOneNamingAnUnknownColumnIsRefused()
        Using fe As New FrontEnd
            fe.AddRow("501", "502")
            Dim form = fe.OpenMarketWatch()

            Assert.Empty(Save(form.OpenFormulaBuilder(), "Spread", "(1.SellPrice-0.BuyPrice)*2"))
            Dim saved = fe.Server.Formulas.Single()
            Assert.Equal({"Spread", "(1.SellPrice-0.BuyPrice)*2", "2"}, {saved.Name, saved.Formula, saved.NoOfLegs.ToString()})
            Assert.Equal("Spread", form.MarketWatchControl.MW_Columns_Array.Last().Title)

            ' Edited from its column: the builder shows the formula as saved and saves the change under its id.
            form.MarketWatchControl.OnItemClicked(0, 8)
            Dim builder = form.EditFormula()
            Assert.Equal("(1.SellPrice-0.BuyPrice)*2", builder.Controls.Find("txtFormula", True)(0).Text)
            Assert.Empty(Save(builder, "Spread", "1.SellPrice-0.BuyPrice"))
            Assert.Equal("1.SellPrice-0.BuyPrice", fe.Server.Formulas.Single().Formula)
            Assert.Equal(fe.Server.Formulas.Single().Id.ToString(), fe.Server.Received.Last(Function(r) r.Servlet = Constants.UserConstants.URL_EDIT_FORMULA)("FormulaId"))

            Dim messages = Save(form.OpenFormulaBuilder(), "Bad", "0.Bid-1.SellPrice")
            Assert.Equal("Column is not Proper Bid", messages.First())
            Assert.Single(fe.Server.Formulas)
        End Using
    End Sub

End Class
