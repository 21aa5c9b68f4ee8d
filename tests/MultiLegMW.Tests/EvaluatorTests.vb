Imports MultiLegMW
Imports Xunit

Public Class EvaluatorTests

    Private Shared Function Leg(ByVal buy As String, ByVal sell As String) As MWRef
        ' All 22 fields are "0" except the buy price (index 16) and the sell price (index 19).
        Dim fields = Enumerable.Repeat("0", 22).ToArray()
        fields(16) = buy : fields(19) = sell
        Return New MWRef(fields)
    End Function

    <Fact>
    Public Sub FormulasFollowPrecedenceBracketsAndNegationOverTheRowsLegs()
        Dim context As New FormulaContext
        context.SetLeg(0, Leg("10", "12"))
        context.SetLeg(1, Leg("20", "21"))
        ' Legs: 0 is buy 10 / sell 12, 1 is buy 20 / sell 21. Then 21-10*2=1; (21-10)*2=22;
        ' -12+1=-11; 20/(12-12) gives 0, not an error; and the unset leg 2 counts as 0, giving
        ' 0.5.
        Dim results = New Evaluator({"1.SellPrice-0.BuyPrice*2", "(1.SellPrice-0.BuyPrice)*2", "-0.SellPrice+1", "1.BuyPrice/(0.SellPrice-12)", "2.BuyPrice+0.5"}).Evaluate(context)
        Assert.Equal({1.0, 22.0, -11.0, 0.0, 0.5}, results.Select(Function(r) r.DoubleValue).ToArray())
    End Sub

    <Theory>
    <InlineData("0.BuyPrice+")>
    <InlineData("(0.BuyPrice")>
    <InlineData("0.BuyPrice 1.SellPrice")>
    <InlineData("0.BuyPrice % 2")>
    Public Sub AFormulaThatDoesNotParseIsRefused(ByVal formula As String)
        ' Covered cases: a trailing operator, an unclosed bracket, two operands with no operator,
        ' and an unknown operator. Each one throws from the constructor, before any evaluation.
        Assert.ThrowsAny(Of Exception)(Function() New Evaluator({formula}))
    End Sub

    <Fact>
    Public Sub ATickMarksItsCellsUpOrDownAndLeavesTheGridsCellObjectsInPlace()
        Dim ref = Leg("10", "12")
        Dim cell = ref.MWDataArray(16)
        ' The buy price falls from 10 to 9, so cell 16 is marked Down while the sell cell is
        ' NoChange. The cell object stays the same, so the grid's references stay valid.
        Assert.True(ref.setAttributes(Leg("9", "12").MWDataArray.Select(Function(d) d.Value).ToArray(), ""))
        Assert.Same(cell, ref.MWDataArray(16))
        Assert.Equal(Constant.GridConstants.CellState.Down, cell.State)
        Assert.Equal(Constant.GridConstants.CellState.NoChange, ref.MWDataArray(19).State)
        ' getPrice(True) returns the sell price, 12; getPrice(False) returns the buy price, 9.
        Assert.Equal(12.0, ref.getPrice(True))
        Assert.Equal(9.0, ref.getPrice(False))
    End Sub

End Class
