''' <summary>
''' The docking manager of a cmpForm (IS_DockObjReq): holds the panels docked into the form as
''' contents, each under its title, and shows or hides them all at once.
''' </summary>
Public Class DockingManager
    Private ReadOnly mobjContents As New List(Of Control)

    Public Sub Add(ByVal pobjContent As Control, ByVal pstrTitle As String)
        pobjContent.Text = pstrTitle
        If Not mobjContents.Contains(pobjContent) Then mobjContents.Add(pobjContent)
    End Sub

    Public Sub ShowAllContents()
        For Each objContent As Control In mobjContents
            objContent.Visible = True
        Next
    End Sub

    Public Sub HideAllContents()
        For Each objContent As Control In mobjContents
            objContent.Visible = False
        Next
    End Sub
End Class
