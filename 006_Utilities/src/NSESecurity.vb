''' <summary>
''' A security type with only a private constructor and no added members.
''' </summary>
Public Class NSESecurity
    Inherits SecurityBase
    Private Sub New()
        MyBase.New()
    End Sub
End Class
