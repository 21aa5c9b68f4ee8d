Public Class BSESecurity
    Inherits SecurityBase
    ''' <summary>
    ''' Private, so only the contract master's loader creates it.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub
End Class
