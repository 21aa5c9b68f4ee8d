Imports Constant.GridConstants

''' <summary>
''' The multi-leg market watch grid. MarketWatchHelper fills its columns, rows and cells; the grid
''' draws them (a header line, then one line of 20 pixels per row at the row's YPosition), keeps
''' the selected row and cell, moves and sorts rows, and repaints what a tick changed.
''' </summary>
Public Class MultiLegMW
    Inherits UserControl

    ''' <summary>
    ''' The header line and every row share this height; RowTop, mouse hit-testing and the scroll
    ''' size all multiply or divide by it.
    ''' </summary>
    Private Const mintRowHeight As Integer = 20
    ''' <summary>
    ''' Headers are placed by each column's Position, while cells are placed by their index in a
    ''' row's array.
    ''' </summary>
    Private Const mintColumnWidth As Integer = 110

    Public MW_Columns_Array() As MWColumn
    Public MW_Rows_Array() As MWRow
    ''' <summary>
    ''' Row i's cells are MWData_2D_Array(i), parallel to MW_Rows_Array; ReorderRows and RemoveRow
    ''' change both arrays in step.
    ''' </summary>
    Public MWData_2D_Array()() As MWData
    ''' <summary>
    ''' -1 means no row is selected; FillData(True) resets it to this.
    ''' </summary>
    Public CurRow As Integer = -1
    Public CurCol As Integer = 0
    ''' <summary>
    ''' Each tick calls AutoShort.
    ''' </summary>
    Public WithEvents AutoSortTimer As New Timer
    ''' <summary>
    ''' The column AutoShort sorts on, -1 for none.
    ''' </summary>
    Public mintSortableColumn As Int16 = -1
    Public IsActive As Boolean = True
    Public SearchColumn As String

    ''' <summary>
    ''' The selection colours are drawn only on cells whose state is neither Up nor Down.
    ''' </summary>
    Public RowSelectBGColor As Color = Color.Navy
    Public CellSelectBGColor As Color = Color.RoyalBlue
    Public GridBGColor As Color = Color.Black
    Public GridFGColor As Color = Color.White
    Public GridLinesColor As Color = Color.DimGray
    Public CellUpFillBGColor As Color = Color.Blue
    Public CellUpBorderBGColor As Color = Color.Blue
    Public CellUpFillFGColor As Color = Color.White
    Public CellUpBorderFGColor As Color = Color.White
    Public CellUpFontColor As Color = Color.White
    Public CellDownFillBGColor As Color = Color.Red
    Public CellDownBorderBGColor As Color = Color.Red
    Public CellDownFillFGColor As Color = Color.White
    Public CellDownBorderFGColor As Color = Color.White
    Public CellDownFontColor As Color = Color.White
    Public CellNochangeFillBGColor As Color = Color.Black
    Public CellNochangeBorderBGColor As Color = Color.Black
    Public CellNochangeFillFGColor As Color = Color.White
    Public CellNochangeBorderFGColor As Color = Color.White
    Public CellNoChangeFontColor As Color = Color.White
    Public GridFont As Font = New Font(FontFamily.GenericSansSerif, 8.25F)

    ''' <summary>
    ''' Held late-bound as Object, and only stored and handed back by the accessors in the Excel
    ''' region.
    ''' </summary>
    Private mobjExcelWorkSheet As Object
    Private mobjExcelApplication As Object

    Public Sub New()
        MyBase.New()
        ' Paints are drawn off-screen first, so a tick's repaint doesn't flicker.
        DoubleBuffered = True
        AutoScroll = True
        ' The background takes GridBGColor's value at construction; a later change of GridBGColor
        ' recolours the cells but not the control.
        BackColor = GridBGColor
    End Sub

    Public ReadOnly Property MaxRow() As Integer
        Get
            ' Returns 0 before rows are set, so loops bounded by MaxRow run no times.
            If MW_Rows_Array Is Nothing Then Return 0
            Return MW_Rows_Array.Length
        End Get
    End Property

    Public ReadOnly Property MaxCol() As Integer
        Get
            If MW_Columns_Array Is Nothing Then Return 0
            Return MW_Columns_Array.Length
        End Get
    End Property

    ''' <summary>
    ''' The row's keys joined by "~" for pintLeg -1, else that leg's key; "" for no such row.
    ''' </summary>
    Public Function GetKeys(ByVal pintRow As Integer, ByVal pintLeg As Integer) As String
        If pintRow < 0 OrElse pintRow >= MaxRow OrElse MW_Rows_Array(pintRow) Is Nothing Then Return ""
        ' Each key already uses "^", so "~" separates the legs' keys.
        If pintLeg = -1 Then Return Join(MW_Rows_Array(pintRow).KeysTEM, "~")
        ' pintLeg must be below the row's leg count, or the array index throws.
        Return MW_Rows_Array(pintRow).KeysTEM(pintLeg)
    End Function

    Public Function GetCurrentKey() As String
        ' Gives "" when no row is selected, since -1 fails GetKeys' range check.
        Return GetKeys(CurRow, -1)
    End Function

    Public Sub ShowMW()
        ' One extra row height holds the header line: 5 columns and 10 rows give 550 by 220.
        AutoScrollMinSize = New Size(MaxCol * mintColumnWidth, (MaxRow + 1) * mintRowHeight)
        Invalidate()
    End Sub

    Public Sub FillData(ByVal pblnResetSelection As Boolean)
        If pblnResetSelection Then CurRow = -1
        ShowMW()
    End Sub

    Public Sub RePaintRow(ByVal pintRow As Integer)
        ' RowTop turns the row index into a client y that includes the header offset and the
        ' scroll offset.
        Invalidate(New Rectangle(0, RowTop(pintRow), Width, mintRowHeight))
    End Sub

    Public Function RePaintCell(ByVal pintRow As Integer, ByVal pintCol As Integer) As Boolean
        If pintRow < 0 OrElse pintRow >= MaxRow Then Return False
        ' Only the row is range-checked; the column gives the cell's x directly.
        Invalidate(New Rectangle(pintCol * mintColumnWidth + AutoScrollPosition.X, RowTop(pintRow), mintColumnWidth, mintRowHeight))
        Return True
    End Function

    Public Sub OnItemClicked(ByVal pintRow As Integer, ByVal pintCol As Integer)
        ' Rows out of range are ignored, so arrow keys stop at the first and last rows; Down from
        ' -1 selects row 0.
        If pintRow < 0 OrElse pintRow >= MaxRow Then Exit Sub
        CurRow = pintRow
        CurCol = pintCol
        Invalidate()
    End Sub

    ''' <summary>
    ''' Moves the row at pintFrom to pintTo, the rows between moving up or down by one.
    ''' </summary>
    Public Sub OnRowShifted(ByVal pintFrom As Integer, ByVal pintTo As Integer)
        If pintFrom < 0 OrElse pintFrom >= MaxRow OrElse pintTo < 0 OrElse pintTo >= MaxRow Then Exit Sub
        Dim llstOrder As New List(Of Integer)
        For lintRow As Integer = 0 To MaxRow - 1
            If lintRow <> pintFrom Then llstOrder.Add(lintRow)
        Next
        ' With 4 rows, moving 0 to 2 gives 1,2,3, then 1,2,0,3 once 0 is inserted at index 2.
        llstOrder.Insert(pintTo, pintFrom)
        ReorderRows(llstOrder)
    End Sub

    ''' <summary>
    ''' Takes a deleted row out of the grid; the rows below it move up.
    ''' </summary>
    Public Sub RemoveRow(ByVal pintRow As Integer)
        ' pintRow must be in range, or RemoveAt throws; both parallel arrays lose the same index.
        Dim llstRows As New List(Of MWRow)(MW_Rows_Array)
        Dim llstData As New List(Of MWData())(MWData_2D_Array)
        llstRows.RemoveAt(pintRow)
        llstData.RemoveAt(pintRow)
        MW_Rows_Array = llstRows.ToArray()
        MWData_2D_Array = llstData.ToArray()
        Renumber()
        ' If the last row went, the selection moves to the new last row, or to -1 when the grid is
        ' empty.
        If CurRow >= MaxRow Then CurRow = MaxRow - 1
        ShowMW()
    End Sub

    ''' <summary>
    ''' Sorts the rows on mintSortableColumn, highest value first.
    ''' </summary>
    Public Sub AutoShort()
        If mintSortableColumn < 0 OrElse MaxRow = 0 OrElse MWData_2D_Array Is Nothing Then Exit Sub
        Dim llstOrder As New List(Of Integer)
        For lintRow As Integer = 0 To MaxRow - 1
            llstOrder.Add(lintRow)
        Next
        ' Missing or non-numeric cells rank as Double.MinValue, so they sink to the bottom;
        ' OrderByDescending is stable, so equal values keep their current order.
        llstOrder = llstOrder.OrderByDescending(Function(r) CellNumber(r, mintSortableColumn)).ToList()
        ReorderRows(llstOrder)
    End Sub

    Private Sub AutoSortTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles AutoSortTimer.Tick
        AutoShort()
    End Sub

    Private Function CellNumber(ByVal pintRow As Integer, ByVal pintCol As Integer) As Double
        ' mintSortableColumn indexes each row's own cell array, so it must lie inside every row's
        ' array.
        Dim lobjData As MWData = MWData_2D_Array(pintRow)(pintCol)
        If lobjData Is Nothing OrElse Not IsNumeric(lobjData.Value) Then Return Double.MinValue
        Return CDbl(lobjData.Value)
    End Function

    Private Sub ReorderRows(ByVal plstOrder As List(Of Integer))
        ' The selected row object is kept so the selection follows it to its new index.
        Dim lstrCurrent As MWRow = If(CurRow >= 0 AndAlso CurRow < MaxRow, MW_Rows_Array(CurRow), Nothing)
        ' ToArray runs over the old array before the field is reassigned, so the lambda reads the
        ' rows in their old order.
        MW_Rows_Array = plstOrder.Select(Function(r) MW_Rows_Array(r)).ToArray()
        MWData_2D_Array = plstOrder.Select(Function(r) MWData_2D_Array(r)).ToArray()
        Renumber()
        If lstrCurrent IsNot Nothing Then CurRow = Array.IndexOf(MW_Rows_Array, lstrCurrent)
        Invalidate()
    End Sub

    Private Sub Renumber()
        For lintRow As Integer = 0 To MaxRow - 1
            If MW_Rows_Array(lintRow) IsNot Nothing Then
                ' Position and y equal the index after every reorder; YPosition leaves out the
                ' header line and the scroll offset.
                MW_Rows_Array(lintRow).PositionOnScreen = CShort(lintRow)
                MW_Rows_Array(lintRow).YPosition = lintRow * mintRowHeight
            End If
        Next
    End Sub

    Private Function RowTop(ByVal pintRow As Integer) As Integer
        ' The +1 skips the header: row 2, unscrolled, starts at y 60.
        Return (pintRow + 1) * mintRowHeight + AutoScrollPosition.Y
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        ' This is the inverse of RowTop: y 45 unscrolled gives 45\20-1 = 1, and a click on the
        ' header gives -1 and is ignored.
        Dim lintRow As Integer = (e.Y - AutoScrollPosition.Y) \ mintRowHeight - 1
        Dim lintCol As Integer = (e.X - AutoScrollPosition.X) \ mintColumnWidth
        If lintRow >= 0 AndAlso lintCol < MaxCol Then OnItemClicked(lintRow, lintCol)
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        ' Arrow keys are claimed here, so they reach OnKeyDown instead of moving focus.
        If keyData = Keys.Up OrElse keyData = Keys.Down OrElse keyData = Keys.Left OrElse keyData = Keys.Right Then Return True
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up : OnItemClicked(CurRow - 1, CurCol)
            Case Keys.Down : OnItemClicked(CurRow + 1, CurCol)
            ' Left and Right bound the column here, because OnItemClicked checks only the row.
            Case Keys.Left : If CurCol > 0 Then OnItemClicked(CurRow, CurCol - 1)
            Case Keys.Right : If CurCol < MaxCol - 1 Then OnItemClicked(CurRow, CurCol + 1)
        End Select
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If MW_Columns_Array Is Nothing Then Exit Sub
        Dim lobjGraphics As Graphics = e.Graphics
        ' Headers and cells both draw their text right-aligned and vertically centred.
        Using lobjLinePen As New Pen(GridLinesColor), lobjFormat As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
            For Each lobjColumn As MWColumn In MW_Columns_Array
                Dim lobjHeader As New Rectangle(lobjColumn.Position * mintColumnWidth + AutoScrollPosition.X, 0, mintColumnWidth, mintRowHeight)
                lobjGraphics.FillRectangle(SystemBrushes.Control, lobjHeader)
                lobjGraphics.DrawRectangle(lobjLinePen, lobjHeader)
                lobjGraphics.DrawString(lobjColumn.Title, GridFont, SystemBrushes.ControlText, lobjHeader, lobjFormat)
            Next
            If MWData_2D_Array Is Nothing Then Exit Sub
            ' Min keeps the loop inside both arrays if their lengths differ.
            For lintRow As Integer = 0 To Math.Min(MaxRow, MWData_2D_Array.Length) - 1
                Dim larrCells() As MWData = MWData_2D_Array(lintRow)
                If larrCells Is Nothing Then Continue For
                For lintCol As Integer = 0 To larrCells.Length - 1
                    Dim lobjCell As New Rectangle(lintCol * mintColumnWidth + AutoScrollPosition.X, RowTop(lintRow), mintColumnWidth, mintRowHeight)
                    ' Cells outside the invalidated area are skipped, so RePaintCell and
                    ' RePaintRow redraw only their own rectangles.
                    If Not e.ClipRectangle.IntersectsWith(lobjCell) Then Continue For
                    Dim lobjData As MWData = larrCells(lintCol)
                    Dim lobjBack As Color = GridBGColor
                    Dim lobjFore As Color = GridFGColor
                    ' An Up or Down state takes priority over the selection colours, so a moved
                    ' cell in the selected row still shows its move.
                    If lobjData IsNot Nothing AndAlso lobjData.State = CellState.Up Then
                        lobjBack = CellUpFillBGColor : lobjFore = CellUpFontColor
                    ElseIf lobjData IsNot Nothing AndAlso lobjData.State = CellState.Down Then
                        lobjBack = CellDownFillBGColor : lobjFore = CellDownFontColor
                    ElseIf lintRow = CurRow Then
                        lobjBack = If(lintCol = CurCol, CellSelectBGColor, RowSelectBGColor)
                    End If
                    Using lobjBrush As New SolidBrush(lobjBack), lobjText As New SolidBrush(lobjFore)
                        lobjGraphics.FillRectangle(lobjBrush, lobjCell)
                        If lobjData IsNot Nothing Then lobjGraphics.DrawString(lobjData.Value, GridFont, lobjText, lobjCell, lobjFormat)
                    End Using
                    ' The border is drawn after the fill, so the fill doesn't cover the grid line.
                    lobjGraphics.DrawRectangle(lobjLinePen, lobjCell)
                Next
            Next
        End Using
    End Sub

#Region "Excel"
    ''' <summary>
    ''' The sheet is passed ByRef but only stored.
    ''' </summary>
    Public Sub setExcelWorkSheet(ByRef pobjSheet As Object)
        mobjExcelWorkSheet = pobjSheet
    End Sub

    Public Function getExcelWorkSheet() As Object
        Return mobjExcelWorkSheet
    End Function

    Public Sub setExcelApplication(ByRef pobjExcel As Object)
        mobjExcelApplication = pobjExcel
    End Sub

    Public Function getExcelApplication() As Object
        Return mobjExcelApplication
    End Function
#End Region

End Class
