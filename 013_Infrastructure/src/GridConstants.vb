Namespace Constant

    ''' <summary>
    ''' Grid settings of the market watch: how a grid sorts, the kind of value a column shows and how
    ''' a cell's value moved since the last tick.
    ''' </summary>
    Public Class GridConstants

        Public Enum SortType
            None
            SortOnColumn
            AutoFreq
        End Enum

        Public Enum DataType
            STR
            MON
            MARKETDEPTH
            PROGRESSBAR
        End Enum

        Public Enum CellState
            None
            NoChange
            Up
            Down
        End Enum

    End Class

End Namespace
