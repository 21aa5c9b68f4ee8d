''' <summary>
''' What a request to the servlet server needs: the server's address, read from the appSettings key
''' ServletServerURL of the program's settings file (the servlet name is appended to it), and the
''' login key the front end was given.
''' </summary>
Public Class ConnectionParameters
    Public Const SETTING_SERVLET_SERVER_URL As String = "ServletServerURL"
    Private Const mstrDefaultServletServerURL As String = "http://127.0.0.1:8090/"

    Private mstrServletServerURL As String
    Private mstrLoginKeyValue As String = ""

    Public Sub New()
        mstrServletServerURL = ConfigurationManager.AppSettings(SETTING_SERVLET_SERVER_URL)
        If String.IsNullOrEmpty(mstrServletServerURL) Then mstrServletServerURL = mstrDefaultServletServerURL
    End Sub

    Public Property ServletServerURL() As String
        Get
            Return mstrServletServerURL
        End Get
        Set(ByVal Value As String)
            mstrServletServerURL = Value
        End Set
    End Property

    Public Property LoginKeyValue() As String
        Get
            Return mstrLoginKeyValue
        End Get
        Set(ByVal Value As String)
            mstrLoginKeyValue = Value
        End Set
    End Property
End Class
