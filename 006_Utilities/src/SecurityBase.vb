
''' <summary>
''' Abstract base that supplies the IScript members as plain auto-properties, plus a Series property
''' that is not part of IScript. Derived classes inherit storage for identifiers, exchange and
''' market codes, and lot and tick data. The default order values (DQ, price, protection percent,
''' quantity) are all kept as strings. Clone satisfies ICloneable.Clone. Because the class lists
''' only IScript, IScript must itself inherit ICloneable.
''' </summary>
Public MustInherit Class SecurityBase

    Implements IScript

    Public Property Id As Long Implements IScript.Id

    Public Property Token As Long Implements IScript.Token

    Public Property Symbol As String Implements IScript.Symbol

    Public Property Name As String Implements IScript.Name

    Public Property SequenceId As Long Implements IScript.SequenceId

    Public Property ExchangeId As Integer Implements IScript.ExchangeId

    Public Property MarketId As Integer Implements IScript.MarketId

    Public Property TickSize As Long Implements IScript.TickSize

    Public Property BoardLotQuantity As Long Implements IScript.BoardLotQuantity

    Public Property ISIN As String Implements IScript.ISIN

    Public Property Group As String Implements IScript.Group

    Public Property CompanyName As String Implements IScript.CompanyName

    Public Property IsDefaultOrdSettings As Boolean Implements IScript.IsDefaultOrdSettings

    Public Property defaultDQ As String Implements IScript.defaultDQ
    Public Property defaultPrice As String Implements IScript.defaultPrice
    Public Property defaultProtPer As String Implements IScript.defaultProtPer
    Public Property defaultQTY As String Implements IScript.defaultQTY

    Public Property DecimalLocator As Long Implements IScript.DecimalLocator

    Public Property SpreadInstrumentId As Long Implements IScript.SpreadInstrumentId

    Public Property Field4 As String Implements IScript.Field4

    Public Property Series As String

    ''' <summary>
    ''' Returns a shallow copy: value-type members are duplicated, and reference-type members added
    ''' by subclasses are shared with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

End Class
