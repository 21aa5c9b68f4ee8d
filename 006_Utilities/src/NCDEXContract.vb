''' <summary>
''' A contract that is never a spread and shows its strike price divided by 100.
''' </summary>
Public Class NCDEXContract
    Inherits ContractBase
    Private Sub New()
        MyBase.New()
    End Sub
    Public Overrides ReadOnly Property DisplayStrikePrice() As Double
        Get
            ' Only positive strikes are scaled, so 250000 shows as 2500, while 0 or -1 is returned
            ' unchanged.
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
