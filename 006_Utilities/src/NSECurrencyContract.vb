''' <summary>
''' A currency contract that is never a spread, shows strikes at a finer scale than the others and
''' carries a Multiplier.
''' </summary>
Public Class NSECurrencyContract
    Inherits ContractBase
    Public Property Multiplier() As Long
    Private Sub New()
        MyBase.New()
    End Sub
    Public Overrides ReadOnly Property DisplayStrikePrice() As Double
        Get
            If Me.StrikePrice > 0 Then
                ' The divisor here is 10000, not 100, so 745000 shows as 74.5, and zero or
                ' negative values pass through.
                Return Me.StrikePrice / 10000
            Else
                Return Me.StrikePrice
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property IsSpreadContract() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
