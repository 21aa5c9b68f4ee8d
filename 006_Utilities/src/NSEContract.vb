''' <summary>
''' A contract whose spread flag comes from its ProductType text and which holds a private
''' ban-period flag, exposed as a Boolean; positive strikes are shown divided by 100.
''' </summary>
Public Class NSEContract
    Inherits ContractBase
    Public Overrides ReadOnly Property DisplayStrikePrice() As Double
        Get
            If Me.StrikePrice > 0 Then
                Return Me.StrikePrice / 100
            Else
                Return Me.StrikePrice
            End If
        End Get
    End Property
    Private Sub New()
        MyBase.New()
    End Sub
    Public Overrides ReadOnly Property IsSpreadContract() As Boolean
        Get
            ' The check ignores case, so "s" or "S" marks a spread, while Nothing or any other
            ' text, such as "SP", does not.
            If Me.ProductType IsNot Nothing AndAlso Me.ProductType.ToUpper() = "S" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Property ProductType As String
    ''' <summary>
    ''' Private, so only code in this class can set the raw flag that IsInBannedPeroid reads.
    ''' </summary>
    Private Property InBannedPeriod() As String
    Public ReadOnly Property IsInBannedPeroid() As Boolean
        Get
            ' The match is exact and case-sensitive: only "Y" gives True, while "y", Nothing or
            ' any other value gives False.
            If Me.InBannedPeriod = "Y" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

End Class
