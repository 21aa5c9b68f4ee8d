''' <summary>
''' Carries the tab page that a SelectedTabPageChangeEventHandler reports.
''' </summary>
Public Class TabPageChangeEventArgs
    Inherits EventArgs

    Public Property TabPage As TabPage

    Public Sub New(ByVal page As TabPage)
        TabPage = page
    End Sub

End Class
