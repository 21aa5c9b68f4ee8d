''' <summary>
''' One contract of a search reply as a row of the contract list: its columns in the list's order
''' (Id, Contract Code, Instrument, Expiry Date, Strike Price, Option Type, Token).
''' </summary>
Public Class ContractItem
    Inherits ListViewItem

    Private mlngId As Long

    Public Sub New(ByVal pstrId As String, ByVal pstrContractCode As String, ByVal pstrInstrument As String, ByVal pstrExpiryDate As String, ByVal pstrStrikePrice As String, ByVal pstrOptionType As String, ByVal pstrToken As String)
        MyBase.New(New String() {pstrId, pstrContractCode, pstrInstrument, pstrExpiryDate, pstrStrikePrice, pstrOptionType, pstrToken})
        mlngId = CLng(Val(pstrId))
    End Sub

    Public ReadOnly Property Id() As Long
        Get
            Return mlngId
        End Get
    End Property
End Class
