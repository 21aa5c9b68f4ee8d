''' <summary>A user the user search hands back.</summary>
Public Class SearchedUser
    Public Property Id As Long
    Public Property BackOfficeId As String
End Class

''' <summary>The users chosen in frmUserSearch: a Collection (from 1) of SearchedUser.</summary>
Public Class UserSearchEventArgs
    Inherits EventArgs

    Public ReadOnly Property Users As Collection

    Public Sub New(ByVal pobjUsers As Collection)
        Users = pobjUsers
    End Sub
End Class

''' <summary>
''' The user picker: hands the users chosen in its list to its caller through SelectionFinished.
''' The code names no source of users to search, so nothing fills the list yet.
''' </summary>
Public Class frmUserSearch
    Inherits GUI.cmpForm

    Public Event SelectionFinished(ByVal sender As Object, ByVal e As UserSearchEventArgs)

    Private WithEvents lstUsers As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .Dock = DockStyle.Fill}
    Private WithEvents btnOk As New Button With {.Text = "&OK", .Dock = DockStyle.Bottom}

    Public Sub New()
        lstUsers.Columns.Add("Id", 80)
        lstUsers.Columns.Add("Back Office Id", 120)
        Controls.Add(lstUsers)
        Controls.Add(btnOk)
        Text = "Search Users"
    End Sub

    Public Property MultiSelect As Boolean
        Get
            Return lstUsers.MultiSelect
        End Get
        Set(ByVal Value As Boolean)
            lstUsers.MultiSelect = Value
        End Set
    End Property

    Public Sub Clear()
        lstUsers.Items.Clear()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click, lstUsers.DoubleClick
        If lstUsers.SelectedItems.Count = 0 Then Exit Sub
        Dim objUsers As New Collection
        For Each objItem As ListViewItem In lstUsers.SelectedItems
            objUsers.Add(New SearchedUser With {.Id = CLng(Val(objItem.Text)), .BackOfficeId = objItem.SubItems(1).Text})
        Next
        RaiseEvent SelectionFinished(Me, New UserSearchEventArgs(objUsers))
    End Sub

End Class
