Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the message boxes a screen shows while an action runs, keeping their texts.
''' </summary>
Public Class Dialogs
    Public Shared Function Answer(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                       Dim field = form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).FirstOrDefault(Function(f) f.Name = "msgbox_text")
                                       texts.Add(If(field Is Nothing, form.Text, CStr(field.GetValue(form))))
                                       form.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
        Return texts
    End Function
End Class
