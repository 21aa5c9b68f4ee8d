''' <summary>
''' Shows an order's fields (names and values, side by side) for review; on a modification the
''' fields at the changed indices are shown in bold red.
''' </summary>
Public Class frmOrderDetails
    Inherits GUI.cmpForm

    Private mlvwDetails As New ListView

    Public Sub New(ByVal pstrNames() As String, ByVal pstrValues() As String, ByVal pintChanged() As Integer)
        Me.Text = "Order Details"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.Manual
        mlvwDetails.View = View.Details
        mlvwDetails.FullRowSelect = True
        mlvwDetails.Dock = DockStyle.Fill
        mlvwDetails.Columns.Add("Field")
        mlvwDetails.Columns.Add("Value")
        For intIndex As Integer = 0 To pstrNames.Length - 1
            If String.IsNullOrEmpty(pstrNames(intIndex)) Then Continue For
            Dim objItem As ListViewItem = mlvwDetails.Items.Add(pstrNames(intIndex))
            objItem.SubItems.Add(If(pstrValues(intIndex), ""))
            If pintChanged IsNot Nothing AndAlso Array.IndexOf(pintChanged, intIndex) >= 0 Then
                objItem.ForeColor = Color.Red
                objItem.Font = New Font(mlvwDetails.Font, FontStyle.Bold)
            End If
        Next
        Me.Controls.Add(mlvwDetails)
    End Sub

    ''' <summary>Fits the window to the fields it lists.</summary>
    Public Sub SetSize()
        mlvwDetails.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        Dim intWidth As Integer = 20
        For Each objColumn As ColumnHeader In mlvwDetails.Columns
            intWidth += objColumn.Width
        Next
        Me.ClientSize = New Size(Math.Max(intWidth, 200), 20 * (mlvwDetails.Items.Count + 2))
    End Sub
End Class
