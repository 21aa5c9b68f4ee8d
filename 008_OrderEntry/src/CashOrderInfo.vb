Imports Utilities

''' <summary>
''' Equity order details on top of OrderInfo: the security of the contract master and the cash
''' ticket's own fields. String properties start empty rather than Nothing.
''' </summary>
Public Class CashOrderInfo
    Inherits OrderInfo

    Public Property SecurityInfo As SecurityBase = New EmptySecurity()
    Public Property Symbol As String = ""
    Public Property Series As String = ""
    ' The first two characters of the security's token.
    Public Property AlphaChar As String = ""
    Public Property ProClientIndicator As Boolean
    Public Property Delivery As Boolean
    Public Property BlockDeal As Boolean
    Public Property BatchOrder As Boolean
    Public Property ParticipantCode As String = ""
    ' The client-type text (institution, special client, other).
    Public Property InstitutionalClient As String = ""
    Public Property SegmentValue As String = ""
    Public Property ActualApproverId As String = ""
    Public Property DisclosedVolumeRemaining As String = ""
    Public Property Reason As String = ""

    ' To show a fake message from stack: "<Exchange> :  Order Submitted " for a new order and
    ' "<Exchange> :  Order Submitted For Modification " for a modification.
    Public Function GetFakeMessage() As String
        Dim objSb As New System.Text.StringBuilder
        objSb.Append(Me.Exchange)
        objSb.Append(" : ")
        If Me.Mode = enuMode.ADD Or Me.Mode = enuMode.MULTIORDADD Then
            objSb.Append(" Order Submitted ")
        ElseIf Me.Mode = enuMode.MODIFY Then
            objSb.Append(" Order Submitted For Modification ")
        End If
        Return objSb.ToString()
    End Function

    ''' <summary>The security of an order that names none yet: every member empty (Id 0).</summary>
    Private Class EmptySecurity
        Inherits SecurityBase
    End Class
End Class
