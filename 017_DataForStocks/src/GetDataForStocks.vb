Imports HTTPRequestHelper
Imports RecordSplitter

''' <summary>
''' The one client of the servlet server: posts a servlet's name/value pairs to
''' ConnectionParameters.ServletServerURL followed by the servlet name, and gives back the reply
''' in the format RecordSplitter.RecordHelper reads.
''' </summary>
Public Class GetDataForStocks
    Private Shared ReadOnly mobjInstance As New GetDataForStocks()

    Private mlngUserId As Long
    Private mobjConnectionParameters As New ConnectionParameters()

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property GetInstance() As GetDataForStocks
        Get
            Return mobjInstance
        End Get
    End Property

    Public Property UserId() As Long
        Get
            Return mlngUserId
        End Get
        Set(ByVal Value As Long)
            mlngUserId = Value
        End Set
    End Property

    Public Property ConnectionParameters() As ConnectionParameters
        Get
            Return mobjConnectionParameters
        End Get
        Set(ByVal Value As ConnectionParameters)
            mobjConnectionParameters = Value
        End Set
    End Property

    ''' <summary>
    ''' Posts the pairs (form-encoded, in order; a slot whose name is Nothing is left out) and
    ''' returns the reply. With no server to reach it throws (a WebException). With a callback the
    ''' post runs on a pool thread and returns "" at once: the callback then gets the reply, or, when
    ''' the post fails, a failure status record carrying the error text. No caller passes True for
    ''' pblnFlag, and nothing in the code tells what it would ask for; it is not used.
    ''' </summary>
    Public Function GetDataFromServer(ByVal pstrServlet As String, ByVal pstrNames() As String, ByVal pstrValues() As String, Optional ByVal pblnFlag As Boolean = False, Optional ByVal pobjCallback As HTTPHelper.ResponseReturned = Nothing) As String
        Dim lstrURL As String = mobjConnectionParameters.ServletServerURL & pstrServlet
        Dim lobjBody As New StringBuilder()
        For lintIndex As Integer = 0 To pstrNames.Length - 1
            If pstrNames(lintIndex) Is Nothing Then Continue For
            If lobjBody.Length > 0 Then lobjBody.Append("&")
            lobjBody.Append(Uri.EscapeDataString(pstrNames(lintIndex))).Append("=").Append(Uri.EscapeDataString(If(pstrValues(lintIndex), "")))
        Next
        Dim lstrBody As String = lobjBody.ToString()

        If pobjCallback Is Nothing Then Return Post(lstrURL, lstrBody)

        ThreadPool.QueueUserWorkItem(Sub()
                                         Dim lstrReply As String
                                         Try
                                             lstrReply = Post(lstrURL, lstrBody)
                                         Catch exp As Exception
                                             lstrReply = RecordHelper.STATUS_FAILURE & RecordHelper.FIELD_SEPARATOR & exp.Message
                                         End Try
                                         pobjCallback(lstrReply)
                                     End Sub)
        Return ""
    End Function

    Private Shared Function Post(ByVal pstrURL As String, ByVal pstrBody As String) As String
        Using lobjClient As New WebClient()
            lobjClient.Encoding = Encoding.UTF8
            lobjClient.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
            Return lobjClient.UploadString(pstrURL, "POST", pstrBody)
        End Using
    End Function
End Class
