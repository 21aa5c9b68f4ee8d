''' <summary>
''' Holds a modified quantity, a Short BuySellIndicator and a Char IntrdayDeliver as plain
''' unvalidated properties.
''' </summary>
Public Class PartialTradeModification
    Public Property ModifiedQty() As Integer
    Public Property BuySellIndicator() As Short
    Public Property IntrdayDeliver() As Char
End Class
