Imports Constant.GridConstants

''' <summary>
''' One cell of the market watch. The leg cells are the very objects of their security's MWRef, so a
''' tick written there shows in every row of that security.
''' </summary>
Public Class MWData
    Public Value As String = ""
    Public State As CellState = CellState.None
    Public PreviousState As CellState = CellState.None
    Public Type As DataType = DataType.MON

    Public Sub New()
    End Sub

    Public Sub New(ByVal pstrValue As String, ByVal penmType As DataType)
        Value = pstrValue
        Type = penmType
    End Sub
End Class
