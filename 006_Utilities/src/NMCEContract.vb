''' <summary>
''' A contract that shows its strike at one hundredth of the stored value and is never treated as a
''' spread.
''' </summary>
Public Class NMCEContract
    Inherits ContractBase
    ''' <summary>
    ''' Private, so New cannot be called from outside this class.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub
    Public Overrides ReadOnly Property DisplayStrikePrice() As Double
        Get
            ' Non-positive strikes skip the division, so 0 stays 0, while 12345 becomes 123.45.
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
End Class
