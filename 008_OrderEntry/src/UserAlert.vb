''' <summary>
''' A user's alert on one script: its conditions, how many times each may fire (Count) and the
''' seconds between two hits (Interval). ToString gives the feed key of the script
''' (token^exchange^market), the key UserAlertThread.CheckValues is handed with each line.
''' </summary>
Public Class UserAlert
    Private mstrKey As String
    Private mobjUserAlertDetails As New List(Of UserAlertDetails)

    Public Sub New(ByVal pstrKey As String)
        mstrKey = pstrKey
    End Sub

    Public ReadOnly Property UserAlertDetails() As List(Of UserAlertDetails)
        Get
            Return mobjUserAlertDetails
        End Get
    End Property

    Public Property Count As Integer
    Public Property Interval As Integer
    Public Property Remarks As String
    Public Property Symbol As String

    Public Overrides Function ToString() As String
        Return mstrKey
    End Function
End Class
