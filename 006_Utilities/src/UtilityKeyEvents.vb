''' <summary>
''' Key filters the screens attach to their text boxes.
''' </summary>
Public Class UtilityKeyEvents

    ''' <summary>
    ''' The characters the feed lines and server requests use as separators; MapSpecialKeyPressEvent
    ''' keeps them out of typed text.
    ''' </summary>
    Private Shared ReadOnly mchrSpecialKeys As Char() = {"|"c, "^"c, "~"c}

    ''' <summary>
    ''' Lets through digits, backspace, tab and a single "."; every other key is refused. A key an
    ''' earlier handler refused stays refused.
    ''' </summary>
    Public Shared Sub TextBox_Numeric_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.Handled Then Exit Sub
        e.Handled = True
        If Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ControlChars.Back OrElse e.KeyChar = ControlChars.Tab Then
            e.Handled = False
        ElseIf e.KeyChar = "."c Then
            Dim lobjTextBox As TextBoxBase = TryCast(sender, TextBoxBase)
            e.Handled = lobjTextBox IsNot Nothing AndAlso lobjTextBox.Text.Contains(".")
        End If
    End Sub

    ''' <summary>
    ''' Refuses the separator characters in every text box and combo box of the collection and of the
    ''' controls inside them.
    ''' </summary>
    Public Shared Sub MapSpecialKeyPressEvent(ByRef pobjControls As Control.ControlCollection)
        For Each lobjControl As Control In pobjControls
            If TypeOf lobjControl Is TextBoxBase OrElse TypeOf lobjControl Is ComboBox Then
                RemoveHandler lobjControl.KeyPress, AddressOf SpecialKey_KeyPress
                AddHandler lobjControl.KeyPress, AddressOf SpecialKey_KeyPress
            End If
            Dim lobjChildren As Control.ControlCollection = lobjControl.Controls
            MapSpecialKeyPressEvent(lobjChildren)
        Next
    End Sub

    Private Shared Sub SpecialKey_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Array.IndexOf(mchrSpecialKeys, e.KeyChar) >= 0 Then e.Handled = True
    End Sub

End Class
