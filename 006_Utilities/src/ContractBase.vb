''' <summary>
''' A derivative contract. ExpiryDate counts seconds from the exchange's epoch: 1970-01-01 for
''' INDIAINX and DGCX, 1980-01-01 for the others (the order entry's expiry check counts the same
''' way). StrikePrice is stored in the exchange's units; each contract type scales it for display.
''' </summary>
Public MustInherit Class ContractBase
    Inherits SecurityBase

    Protected Sub New()
        MyBase.New()
    End Sub

    Public Property InstrumentName As String
    Public Property ExpiryDate As Long
    Public Property StrikePrice As Long
    Public Property OptionType As String

    Public MustOverride ReadOnly Property DisplayStrikePrice() As Double

    Public Overridable ReadOnly Property IsSpreadContract() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The expiry day as the screens show it, e.g. "31-Jan-2030"; "" when the contract has no
    ''' expiry.
    ''' </summary>
    Public ReadOnly Property DisplayExpiryDate() As String
        Get
            If Me.ExpiryDate <= 0 Then Return ""
            Return GetExpiryEpoch(Me.ExchangeId).AddSeconds(Me.ExpiryDate).ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    Public Shared Function GetExpiryEpoch(ByVal pintExchangeId As Integer) As Date
        If pintExchangeId = CInt(Constants.General.EX_INDIAINX_VALUE) OrElse pintExchangeId = CInt(Constants.General.EX_DGCX_VALUE) Then
            Return New Date(1970, 1, 1)
        End If
        Return New Date(1980, 1, 1)
    End Function

End Class
