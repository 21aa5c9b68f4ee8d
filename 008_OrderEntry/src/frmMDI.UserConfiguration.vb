Partial Class frmMDI

    ''' <summary>
    ''' Tools, User Configuration: the list of users (the logged-in user, the one user the front end
    ''' knows); the user chosen in it opens in frmUserConfigurationDetails, which closes with the list.
    ''' </summary>
    Private Sub mnuUserConfiguration_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUserConfiguration.Click
        Dim lfrmList As New UserConfiguration.ListUserConfiguration()
        lfrmList.AddUser(gobjUtilityLoginDetails.UserLoginId)
        AddHandler lfrmList.UserChosen, AddressOf UserConfigurationChosen
        lfrmList.MdiParent = Me
        lfrmList.Show()
    End Sub

    Private Sub UserConfigurationChosen(ByVal sender As Object, ByVal e As EventArgs)
        Dim lfrmList As UserConfiguration.ListUserConfiguration = CType(sender, UserConfiguration.ListUserConfiguration)
        Dim lfrmDetails As New frmUserConfigurationDetails()
        lfrmDetails.ListUserConfiguration = lfrmList
        ' Under Mono the trading rights load before their form does: they are handed the form first.
        lfrmDetails.ctlUserConfigurationDetails.GetParentForm = lfrmDetails
        lfrmDetails.ctlUserConfigurationDetails.LoginId = lfrmList.SelectedLoginId
        lfrmDetails.ctlUserConfigurationDetails.BackofficeId = gobjUtilityLoginDetails.UserBackOfficeId
        lfrmDetails.MdiParent = Me
        lfrmDetails.Show()
    End Sub

End Class
