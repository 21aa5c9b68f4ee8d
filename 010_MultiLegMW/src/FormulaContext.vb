''' <summary>
''' The variables a row's formulas read: "leg.Column", where leg is the row's leg number and Column
''' one of the broadcast columns below. Each leg is joined to the MWRef of its security, so a
''' variable is that security's current cell for the column's field of the line 61.
''' </summary>
Public Class FormulaContext

    ''' <summary>
    ''' The broadcast columns a formula may name: field position in line 61, name used in formulas,
    ''' text the formula builder shows. The formula builder's column list is built from it.
    ''' </summary>
    Public Shared ReadOnly BroadCastColumns(,) As String = { _
        {"8", "LastTradePrice", "Last Trade Price"}, _
        {"16", "BuyPrice", "Buy Price"}, _
        {"19", "SellPrice", "Sell Price"}, _
        {"15", "BuyQuantity", "Buy Quantity"}, _
        {"18", "SellQuantity", "Sell Quantity"}, _
        {"12", "LastTradeQuantity", "Last Trade Quantity"}, _
        {"14", "AverageTradePrice", "Average Trade Price"}, _
        {"21", "ClosePrice", "Close Price"}, _
        {"22", "OpenPrice", "Open Price"}, _
        {"23", "HighPrice", "High Price"}, _
        {"24", "LowPrice", "Low Price"}, _
        {"10", "NetChange", "Net Change"}, _
        {"7", "VolumeTradedToday", "Volume"}}

    Private mdctLegs As New Dictionary(Of Integer, MWRef)

    Public Sub SetLeg(ByVal pintLegId As Integer, ByVal pobjMWRef As MWRef)
        mdctLegs(pintLegId) = pobjMWRef
    End Sub

    ''' <summary>
    ''' The MWData of "leg.Column", or Nothing for a leg not joined, an unknown column or a field the
    ''' security's data does not hold.
    ''' </summary>
    Public Function GetVarValue(ByVal pstrName As String) As Object
        Dim larrParts() As String = pstrName.Split("."c)
        Dim lintLeg As Integer
        Dim lobjMWRef As MWRef = Nothing
        If larrParts.Length <> 2 OrElse Not Integer.TryParse(larrParts(0), lintLeg) Then Return Nothing
        If Not mdctLegs.TryGetValue(lintLeg, lobjMWRef) OrElse lobjMWRef.MWDataArray Is Nothing Then Return Nothing
        For lintRow As Integer = 0 To BroadCastColumns.GetLength(0) - 1
            If BroadCastColumns(lintRow, 1) = larrParts(1).Trim Then
                Dim lintField As Integer = CInt(BroadCastColumns(lintRow, 0))
                If lintField >= lobjMWRef.MWDataArray.Length Then Return Nothing
                Return lobjMWRef.MWDataArray(lintField)
            End If
        Next
        Return Nothing
    End Function

End Class
