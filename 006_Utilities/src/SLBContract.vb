''' <summary>
''' A contract that is never a spread, shows positive strikes divided by 100 and adds a free-text
''' RollOver value.
''' </summary>
Public Class SLBContract
    Inherits ContractBase
    Private Sub New()
        MyBase.New()
    End Sub
    Public Overrides ReadOnly Property DisplayStrikePrice() As Double
        Get
            ' For example, 5000 shows as 50, and a strike of 0 is returned as 0.
            If Me.StrikePrice > 0 Then
                Return Me.StrikePrice / 100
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
    Public Property RollOver As String
End Class
