Partial Public Class frmFormulaBuilder

    Partial Public Class ListColoumn
        ''' <summary>
        ''' The broadcast columns a formula may name (FormulaContext.BroadCastColumns).
        ''' </summary>
        Public Shared ReadOnly Property listColumn() As Column()
            Get
                ' The array is built on the first read, and every later read returns the same
                ' cached array from the shared field.
                If mColumns Is Nothing Then
                    ' There is one Column per row of the two-dimensional BroadCastColumns. For
                    ' example, 12 rows give indexes 0 to 11, each from the row's slots 0 (through
                    ' CInt), 1 and 2.
                    Dim larrColumns(0 To FormulaContext.BroadCastColumns.GetLength(0) - 1) As Column
                    For lintIndex As Integer = 0 To larrColumns.Length - 1
                        larrColumns(lintIndex) = New Column(CInt(FormulaContext.BroadCastColumns(lintIndex, 0)), FormulaContext.BroadCastColumns(lintIndex, 1), FormulaContext.BroadCastColumns(lintIndex, 2))
                    Next
                    ' This is assigned only after every row has converted, so a CInt that throws
                    ' leaves mColumns Nothing and the next read tries again.
                    mColumns = larrColumns
                End If
                Return mColumns
            End Get
        End Property
    End Class

    Partial Private Class ListOpretar
        ''' <summary>
        ''' The operators the Evaluator knows; each is written into the formula as it is shown.
        ''' </summary>
        Public Shared ReadOnly Property listOpretar() As Column()
            Get
                If mOpretar Is Nothing Then
                    ' Each operator takes -1 where the column entries take a number from
                    ' BroadCastColumns, and repeats its symbol in both text slots.
                    mOpretar = New Column() {New Column(-1, "+", "+"), New Column(-1, "-", "-"), New Column(-1, "*", "*"), _
                                             New Column(-1, "/", "/"), New Column(-1, "(", "("), New Column(-1, ")", ")")}
                End If
                ' The same array goes to every caller, so changing an entry changes it for all
                ' callers.
                Return mOpretar
            End Get
        End Property
    End Class

End Class
