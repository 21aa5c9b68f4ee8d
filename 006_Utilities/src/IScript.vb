''' <summary>
''' A security or contract of the contract master, as every screen and the script cache see it.
''' </summary>
Public Interface IScript
    Inherits ICloneable

    Property Id As Long
    Property Token As Long
    Property Symbol As String
    Property Name As String
    Property SequenceId As Long
    Property ExchangeId As Integer
    Property MarketId As Integer
    Property TickSize As Long
    Property BoardLotQuantity As Long
    Property ISIN As String
    Property Group As String
    Property CompanyName As String
    Property IsDefaultOrdSettings As Boolean
    Property defaultDQ As String
    Property defaultPrice As String
    Property defaultProtPer As String
    Property defaultQTY As String
    Property DecimalLocator As Long
    Property SpreadInstrumentId As Long
    Property Field4 As String

End Interface
