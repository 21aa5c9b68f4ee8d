<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMDI
    Inherits GUI.cmpForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMulticastSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContractAFX = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtBroadcast = New GUI.cmpTextbox(Me.components)
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings, Me.mnuSearch})
        Me.mnuMain.Name = "mnuMain"
        '
        'mnuSettings
        '
        Me.mnuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMulticastSettings})
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Text = "&Settings"
        '
        'mnuMulticastSettings
        '
        Me.mnuMulticastSettings.Name = "mnuMulticastSettings"
        Me.mnuMulticastSettings.Text = "&Multicast Settings"
        '
        'mnuSearch
        '
        Me.mnuSearch.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContractAFX})
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.Text = "Sea&rch"
        '
        'mnuContractAFX
        '
        Me.mnuContractAFX.Name = "mnuContractAFX"
        Me.mnuContractAFX.Text = "&IIBX Contracts"
        '
        'txtBroadcast
        '
        Me.txtBroadcast.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtBroadcast.Name = "txtBroadcast"
        Me.txtBroadcast.ReadOnly = True
        Me.txtBroadcast.TabStop = False
        '
        'frmMDI
        '
        Me.ClientSize = New System.Drawing.Size(1000, 600)
        Me.Controls.Add(Me.txtBroadcast)
        Me.Controls.Add(Me.mnuMain)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMDI"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMulticastSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContractAFX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtBroadcast As GUI.cmpTextbox
End Class
