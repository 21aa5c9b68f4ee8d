''' <summary>
''' One column of the market watch, from a record of the column section: 0 id, 1 name, 2 leg,
''' 3 position on screen, 4 field of line 61 it shows (-1: the name as fixed text), 5 formula
''' (blank for a leg column), 6 sort direction (above 0: the column the watch sorts on).
''' </summary>
Public Class MWColumn
    Public ID As String
    Public Name As String
    Public LegID As Int16
    Public Position As Int16
    Public PositionInMessage As Int16
    Public FormulaText As String
    Public SortDirection As Int16
    ''' <summary>
    ''' The header: a leg column's name after its leg's name, a formula column's name alone.
    ''' </summary>
    Public Title As String

    Public Sub New(ByVal parrRecord() As String, ByVal plstLegNames As ArrayList)
        ID = parrRecord(0)
        Name = parrRecord(1)
        LegID = CShort(Val(parrRecord(2)))
        Position = CShort(Val(parrRecord(3)))
        PositionInMessage = CShort(Val(parrRecord(4)))
        FormulaText = parrRecord(5)
        SortDirection = CShort(Val(parrRecord(6)))
        If FormulaText.Trim = "" AndAlso plstLegNames IsNot Nothing AndAlso LegID < plstLegNames.Count Then
            Title = plstLegNames(LegID) & " " & Name
        Else
            Title = Name
        End If
    End Sub
End Class
