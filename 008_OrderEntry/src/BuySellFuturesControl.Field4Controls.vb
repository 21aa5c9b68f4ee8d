' Adds the WithEvents fields lblField4 and txtField4, so Handles clauses elsewhere in this partial
' class can attach to their events.
Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

    Private WithEvents lblField4 As GUI.cmpLabel
    Private WithEvents txtField4 As GUI.cmpTextbox
End Class
