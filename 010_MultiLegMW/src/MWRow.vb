''' <summary>
''' One row of the market watch, from a record of the row section: 0 position on screen, 1 number
''' of legs, then for each leg its row id, its row state and its key token^exchange^market.
''' </summary>
Public Class MWRow
    Public PositionOnScreen As Int16
    Public YPosition As Integer
    Public KeysTEM() As String
    Public IDs() As Integer
    Public RowStates() As Integer
    Public FormulaContext As New FormulaContext

    Public Sub New(ByVal parrRecord() As String)
        PositionOnScreen = CShort(Val(parrRecord(0)))
        Dim lintLegs As Integer = CInt(parrRecord(1))
        ReDim KeysTEM(0 To lintLegs - 1)
        ReDim IDs(0 To lintLegs - 1)
        ReDim RowStates(0 To lintLegs - 1)
        For lintLeg As Integer = 0 To lintLegs - 1
            IDs(lintLeg) = CInt(parrRecord(2 + lintLeg * 3))
            RowStates(lintLeg) = CInt(parrRecord(3 + lintLeg * 3))
            KeysTEM(lintLeg) = parrRecord(4 + lintLeg * 3)
        Next
    End Sub

    ''' <summary>
    ''' Joins a leg to its security's data, for the row's formulas.
    ''' </summary>
    Public Sub FillRowData(ByVal pintLegId As Int16, ByVal pobjMWRef As MWRef)
        FormulaContext.SetLeg(pintLegId, pobjMWRef)
    End Sub
End Class
