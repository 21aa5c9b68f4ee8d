''' <summary>
''' The front end's main MDI window: the menu that opens each screen and the broadcast line at
''' the bottom.
''' </summary>
Public Class frmMDI

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cuts (does not round) the value to the given number of decimals.
    ''' </summary>
    Public Shared Function TruncateNumber(ByVal pdblValue As Double, ByVal pintDigits As Integer) As String
        Dim ldecFactor As Decimal = CDec(Math.Pow(10, pintDigits))
        Return (Decimal.Truncate(CDec(pdblValue) * ldecFactor) / ldecFactor).ToString()
    End Function

    ''' <summary>
    ''' The global shortcuts: a key that a screen does not use itself runs the menu entry it is the
    ''' shortcut of.
    ''' </summary>
    Public Sub frmMDI_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        For Each lobjMenu As ToolStripMenuItem In mnuMain.Items
            For Each lobjItem As ToolStripItem In lobjMenu.DropDownItems
                If TypeOf lobjItem Is ToolStripMenuItem AndAlso DirectCast(lobjItem, ToolStripMenuItem).ShortcutKeys = e.KeyData _
                   AndAlso e.KeyData <> Keys.None AndAlso lobjItem.Enabled Then
                    lobjItem.PerformClick()
                    e.Handled = True
                    Exit Sub
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Ctrl+Tab on an order form: focus goes back to the window behind it.
    ''' </summary>
    Public Sub setFocusToOrdFormParent()
        If Me.ActiveMdiChild IsNot Nothing AndAlso Me.ActiveMdiChild.Visible Then
            Me.ActiveMdiChild.Activate()
        Else
            Me.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Shows a message about an order in the broadcast line, blue for a buy ("1") and red for a
    ''' sell. May be called from any thread.
    ''' </summary>
    Public Sub OrderSentShowBroadCastMsg(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)
        ' A reply that arrives after the window has closed has nowhere to show.
        If Me.IsDisposed OrElse Me.Disposing Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String, String)(AddressOf OrderSentShowBroadCastMsg), pstrMessage, pstrBuySellIndicator)
            Exit Sub
        End If
        txtBroadcast.ForeColor = If(pstrBuySellIndicator = "1", Color.Blue, Color.Red)
        txtBroadcast.Text = pstrMessage
    End Sub

    Private Sub mnuMulticastSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMulticastSettings.Click
        Dim lfrmSettings As New frmMulticastSettings()
        lfrmSettings.ShowDialog(Me)
        lfrmSettings.Dispose()
    End Sub

    Private Sub mnuContractAFX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuContractAFX.Click
        Dim lfrmContractAFX As New Search.frmContractAFX()
        lfrmContractAFX.MdiParent = Me
        lfrmContractAFX.Show()
    End Sub

End Class
