''' <summary>
''' The transaction-password prompt. With TransactionPwdValidation set, the password entered must
''' equal the user's transaction password (gstrUserTransactionPwd, from the settings file); it is
''' then held in gstrTransactionPwd for the session. A wrong password is refused and the prompt stays
''' open; Cancel closes it with no password held.
''' </summary>
Public Class frmLockTerminal
    Inherits GUI.cmpForm

    Public Property TransactionPwdValidation As Boolean

    Private WithEvents txtPassword As New GUI.cmpTextbox
    Private WithEvents btnOk As New GUI.cmpButton
    Private WithEvents btnCancel As New GUI.cmpButton
    Private lblMessage As New GUI.cmpLabel

    Public Sub New()
        Me.Text = "Transaction Password"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(260, 90)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        lblMessage.SetBounds(10, 8, 240, 16)
        lblMessage.Text = "Enter the transaction password"
        txtPassword.SetBounds(10, 28, 240, 20)
        txtPassword.UseSystemPasswordChar = True
        btnOk.SetBounds(94, 58, 75, 24)
        btnOk.Text = "OK"
        btnCancel.SetBounds(175, 58, 75, 24)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblMessage, txtPassword, btnOk, btnCancel})
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        If TransactionPwdValidation Then
            If gstrUserTransactionPwd = "" OrElse txtPassword.Text <> gstrUserTransactionPwd Then
                lblMessage.Text = "Invalid transaction password"
                txtPassword.Clear()
                txtPassword.Focus()
                Exit Sub
            End If
            gstrTransactionPwd = txtPassword.Text
        End If
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
