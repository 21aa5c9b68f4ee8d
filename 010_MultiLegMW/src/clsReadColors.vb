''' <summary>
''' The market watch's colours, read from the first line of its colour file: 20 colours separated by
''' ";" (a name or #RRGGBB each) in the order of the properties below, then the font as name,size.
''' </summary>
Public Class clsReadColors
    Public RowSelectBGColor, CellSelectColor, GridBGColor, GridFGColor, GridLinesColor As Color
    Public CellUpFillBGColor, CellUpBorderBGColor, CellUpFillFGColor, CellUpBorderFGColor, CellUpFontColor As Color
    Public CellDownFillBGColor, CellDownBorderBGColor, CellDownFillFGColor, CellDownBorderFGColor, CellDownFontColor As Color
    Public CellNochangeFillBGColor, CellNochangeBorderBGColor, CellNochangeFillFGColor, CellNochangeBorderFGColor, CellNoChangeFontColor As Color
    Public GridFont As Font

    Public Sub New(ByVal pstrLine As String)
        ' Each line needs at least 21 ";"-separated parts: parts 0 to 19 are the colours and part
        ' 20 is the font. A shorter line makes the indexing below throw, and any parts after the
        ' 21st are ignored.
        Dim larrParts() As String = pstrLine.Split(";"c)
        Dim larrColors(0 To 19) As Color
        For lintIndex As Integer = 0 To 19
            ' Trim allows spaces around each ";". FromHtml takes a colour name or #RRGGBB, and a
            ' name it does not know throws.
            larrColors(lintIndex) = ColorTranslator.FromHtml(larrParts(lintIndex).Trim)
        Next
        RowSelectBGColor = larrColors(0) : CellSelectColor = larrColors(1) : GridBGColor = larrColors(2)
        GridFGColor = larrColors(3) : GridLinesColor = larrColors(4)
        CellUpFillBGColor = larrColors(5) : CellUpBorderBGColor = larrColors(6) : CellUpFillFGColor = larrColors(7)
        CellUpBorderFGColor = larrColors(8) : CellUpFontColor = larrColors(9)
        CellDownFillBGColor = larrColors(10) : CellDownBorderBGColor = larrColors(11) : CellDownFillFGColor = larrColors(12)
        CellDownBorderFGColor = larrColors(13) : CellDownFontColor = larrColors(14)
        CellNochangeFillBGColor = larrColors(15) : CellNochangeBorderBGColor = larrColors(16) : CellNochangeFillFGColor = larrColors(17)
        CellNochangeBorderFGColor = larrColors(18) : CellNoChangeFontColor = larrColors(19)
        ' The font part is name,size. For example, "Tahoma, 8.25" splits into "Tahoma" and "
        ' 8.25". Without a comma, larrFont(1) is out of range and throws.
        Dim larrFont() As String = larrParts(20).Split(","c)
        ' Val skips the leading blank and reads 8.25, so "9pt" gives 9. A size that reads as 0
        ' makes the Font constructor throw.
        GridFont = New Font(larrFont(0).Trim, CSng(Val(larrFont(1))))
    End Sub
End Class
