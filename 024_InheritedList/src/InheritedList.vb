''' <summary>
''' A list view whose rows a column click sorts through SortClass.
''' </summary>
Public Class InheritedList
    Inherits ListView

    ''' <summary>
    ''' Orders list view rows by the text of one column: as numbers when both are numbers, else as
    ''' text; AltSort turns the order round.
    ''' </summary>
    Public Class SortClass
        Implements IComparer

        Public column As Integer
        Public AltSort As Boolean

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim strX As String = CellText(CType(x, ListViewItem))
            Dim strY As String = CellText(CType(y, ListViewItem))
            Dim dblX, dblY As Double
            Dim intResult As Integer
            If Double.TryParse(strX, dblX) AndAlso Double.TryParse(strY, dblY) Then
                intResult = dblX.CompareTo(dblY)
            Else
                intResult = String.Compare(strX, strY, StringComparison.CurrentCultureIgnoreCase)
            End If
            If AltSort Then intResult = -intResult
            Return intResult
        End Function

        Private Function CellText(ByVal pobjItem As ListViewItem) As String
            If column < pobjItem.SubItems.Count Then Return pobjItem.SubItems(column).Text
            Return ""
        End Function
    End Class

End Class
