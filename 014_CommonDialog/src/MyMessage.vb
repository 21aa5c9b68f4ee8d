''' <summary>
''' The front end's message box. Callers pass the message, the application title and the caption of
''' the screen that shows it; the box has an OK button and returns what was pressed.
''' </summary>
Public Class MyMessage

    Public Shared Function Show(ByVal pstrMessage As String, Optional ByVal pstrTitle As String = "", Optional ByVal pstrCaption As String = "", Optional ByVal penmIcon As CustomDialogIcons = CustomDialogIcons.Ok) As DialogResult
        Return MessageBox.Show(pstrMessage, GetBoxTitle(pstrTitle, pstrCaption), MessageBoxButtons.OK, GetIcon(penmIcon))
    End Function

    ''' <summary>
    ''' The heading is shown above the message.
    ''' </summary>
    Public Shared Function Show(ByVal pstrMessage As String, ByVal pstrHeading As String, ByVal pstrTitle As String, ByVal pstrCaption As String, ByVal penmIcon As CustomDialogIcons) As DialogResult
        If pstrHeading IsNot Nothing AndAlso pstrHeading.Trim.Length > 0 Then
            pstrMessage = pstrHeading & Environment.NewLine & Environment.NewLine & pstrMessage
        End If
        Return Show(pstrMessage, pstrTitle, pstrCaption, penmIcon)
    End Function

    Private Shared Function GetBoxTitle(ByVal pstrTitle As String, ByVal pstrCaption As String) As String
        If String.IsNullOrEmpty(pstrTitle) Then Return pstrCaption
        If String.IsNullOrEmpty(pstrCaption) Then Return pstrTitle
        Return pstrTitle & " - " & pstrCaption
    End Function

    Private Shared Function GetIcon(ByVal penmIcon As CustomDialogIcons) As MessageBoxIcon
        Select Case penmIcon
            Case CustomDialogIcons.Error, CustomDialogIcons.CriticalError, CustomDialogIcons.smiError
                Return MessageBoxIcon.Error
            Case CustomDialogIcons.Exclamation, CustomDialogIcons.DialogExclamation, CustomDialogIcons.cdiExclamation, CustomDialogIcons.smiExclamation
                Return MessageBoxIcon.Exclamation
            Case Else
                Return MessageBoxIcon.Information
        End Select
    End Function

End Class
