''' <summary>
''' One condition of a user alert. Value (and the arbitrage prices) are in the scaled units
''' UserAlertThread compares with (message value x 10000). NoOfTimesHit and LastHitAt are written by
''' UserAlertThread on each hit.
''' </summary>
Public Class UserAlertDetails
    Public Property AlertID As String
    Public Property PriceType As String
    Public Property Type As String
    Public Property ValueType As String
    Public Property Value As Long
    Public Property NoOfTimesHit As Integer
    Public Property LastHitAt As Date
    Public Property ArbitragePrice1 As Long
    Public Property ArbitragePrice2 As Long
End Class
