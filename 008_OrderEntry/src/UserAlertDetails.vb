''' <summary>
''' One condition of a user alert. Value is in the scaled units UserAlertThread compares with
''' (message value x 10000); the arbitrage prices are the legs' last traded prices, unscaled.
''' NoOfTimesHit and LastHitAt are written by UserAlertThread on each hit.
''' </summary>
Public Class UserAlertDetails
    Public Property AlertID As String
    Public Property PriceType As String
    Public Property Type As String
    Public Property ValueType As String
    Public Property Value As Long
    Public Property NoOfTimesHit As Integer
    Public Property LastHitAt As Date
    Public Property ArbitragePrice1 As Double
    Public Property ArbitragePrice2 As Double
End Class
