Public Class HTTPHelper
    ''' <summary>Receives a servlet server's reply when a request is sent with a callback.</summary>
    Public Delegate Sub ResponseReturned(ByVal pstrResponse As String)
End Class
