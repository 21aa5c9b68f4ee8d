''' <summary>
''' A BSE contract of the contract master that scales positive strikes down by 100 for display and
''' reports a banned-period flag.
''' </summary>
Public Class BSEContract
    Inherits ContractBase
    Private Sub New()
        MyBase.New()
    End Sub
    Public Overrides ReadOnly Property DisplayStrikePrice() As Double
        Get
            ' Positive strikes are divided by 100; zero or negative values pass through.
            If Me.StrikePrice > 0 Then
                ' A stored strike of 250000 shows as 2500.
                Return Me.StrikePrice / 100
            Else
                Return Me.StrikePrice
            End If
        End Get
    End Property
    ''' <summary>
    ''' Filled only by the contract master's reflection loader.
    ''' </summary>
    Private Property InBannedPeriod() As String
    Public ReadOnly Property IsInBannedPeroid() As Boolean
        Get
            ' Only an exact, case-sensitive "Y" counts; Nothing gives False.
            Return Me.InBannedPeriod = "Y"
        End Get
    End Property
End Class
