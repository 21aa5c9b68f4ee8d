<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMulticastSettings
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tlpMulticastMain = New System.Windows.Forms.TableLayoutPanel()
        Me.grpINXMulticastSettings = New GUI.cmpGroupBox(Me.components)
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCurrInterfaceIP = New GUI.cmpLabel(Me.components)
        Me.txtCurrMulticastPort = New GUI.cmpTextbox(Me.components)
        Me.lblCurrMulticastIP = New GUI.cmpLabel(Me.components)
        Me.lblCurrMulticastPort = New GUI.cmpLabel(Me.components)
        Me.txtCurrMulticastIP = New GUI.cmpTextbox(Me.components)
        Me.cboCurrInterfaceIP = New GUI.cmpCombobox(Me.components)
        Me.lblClientListenSetting = New GUI.cmpLabel(Me.components)
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblClientListenPort = New GUI.cmpLabel(Me.components)
        Me.lblClientListenIP = New GUI.cmpLabel(Me.components)
        Me.txtClientListenIP = New GUI.cmpTextbox(Me.components)
        Me.txtClientListenPort = New GUI.cmpTextbox(Me.components)
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New GUI.cmpButton(Me.components)
        Me.btnUpdate = New GUI.cmpButton(Me.components)
        Me.ckbBSEINXMulticast = New GUI.cmpCheckbox(Me.components)
        Me.tlpMulticastMain.SuspendLayout()
        Me.grpINXMulticastSettings.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpMulticastMain
        '
        Me.tlpMulticastMain.ColumnCount = 2
        Me.tlpMulticastMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpMulticastMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMulticastMain.Controls.Add(Me.grpINXMulticastSettings, 1, 0)
        Me.tlpMulticastMain.Controls.Add(Me.lblClientListenSetting, 0, 1)
        Me.tlpMulticastMain.Controls.Add(Me.TableLayoutPanel4, 1, 1)
        Me.tlpMulticastMain.Controls.Add(Me.TableLayoutPanel6, 1, 2)
        Me.tlpMulticastMain.Controls.Add(Me.ckbBSEINXMulticast, 0, 0)
        Me.tlpMulticastMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMulticastMain.Location = New System.Drawing.Point(0, 0)
        Me.tlpMulticastMain.Margin = New System.Windows.Forms.Padding(3, 3, 8, 3)
        Me.tlpMulticastMain.Name = "tlpMulticastMain"
        Me.tlpMulticastMain.RowCount = 3
        Me.tlpMulticastMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 49.99999!))
        Me.tlpMulticastMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.tlpMulticastMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpMulticastMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpMulticastMain.Size = New System.Drawing.Size(328, 198)
        Me.tlpMulticastMain.TabIndex = 1
        '
        'grpINXMulticastSettings
        '
        Me.grpINXMulticastSettings.BackColor = System.Drawing.SystemColors.Control
        Me.grpINXMulticastSettings.Controls.Add(Me.TableLayoutPanel3)
        Me.grpINXMulticastSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpINXMulticastSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpINXMulticastSettings.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.grpINXMulticastSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpINXMulticastSettings.Location = New System.Drawing.Point(103, 3)
        Me.grpINXMulticastSettings.Margin = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.grpINXMulticastSettings.Name = "grpINXMulticastSettings"
        Me.grpINXMulticastSettings.Size = New System.Drawing.Size(219, 107)
        Me.grpINXMulticastSettings.SkipBackColorOverride = False
        Me.grpINXMulticastSettings.SkipFontOverride = False
        Me.grpINXMulticastSettings.SkipForeColorOverride = False
        Me.grpINXMulticastSettings.TabIndex = 5
        Me.grpINXMulticastSettings.TabStop = False
        Me.grpINXMulticastSettings.Text = "INDIAINX MulticastSettings"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblCurrInterfaceIP, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.txtCurrMulticastPort, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lblCurrMulticastIP, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblCurrMulticastPort, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.txtCurrMulticastIP, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.cboCurrInterfaceIP, 1, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(213, 87)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'lblCurrInterfaceIP
        '
        Me.lblCurrInterfaceIP.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblCurrInterfaceIP.AutoSize = True
        Me.lblCurrInterfaceIP.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrInterfaceIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCurrInterfaceIP.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCurrInterfaceIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrInterfaceIP.Location = New System.Drawing.Point(28, 66)
        Me.lblCurrInterfaceIP.Name = "lblCurrInterfaceIP"
        Me.lblCurrInterfaceIP.Size = New System.Drawing.Size(75, 13)
        Me.lblCurrInterfaceIP.SkipBackColorOverride = False
        Me.lblCurrInterfaceIP.SkipFontOverride = False
        Me.lblCurrInterfaceIP.SkipForeColorOverride = False
        Me.lblCurrInterfaceIP.TabIndex = 5
        Me.lblCurrInterfaceIP.Text = "Interface IP"
        '
        'txtCurrMulticastPort
        '
        Me.txtCurrMulticastPort.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCurrMulticastPort.BackColor = System.Drawing.Color.White
        Me.txtCurrMulticastPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrMulticastPort.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtCurrMulticastPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtCurrMulticastPort.Location = New System.Drawing.Point(109, 33)
        Me.txtCurrMulticastPort.MaxLength = 6
        Me.txtCurrMulticastPort.Name = "txtCurrMulticastPort"
        Me.txtCurrMulticastPort.Size = New System.Drawing.Size(97, 21)
        Me.txtCurrMulticastPort.TabIndex = 3
        '
        'lblCurrMulticastIP
        '
        Me.lblCurrMulticastIP.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblCurrMulticastIP.AutoSize = True
        Me.lblCurrMulticastIP.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrMulticastIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCurrMulticastIP.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCurrMulticastIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrMulticastIP.Location = New System.Drawing.Point(31, 8)
        Me.lblCurrMulticastIP.Name = "lblCurrMulticastIP"
        Me.lblCurrMulticastIP.Size = New System.Drawing.Size(72, 13)
        Me.lblCurrMulticastIP.SkipBackColorOverride = False
        Me.lblCurrMulticastIP.SkipFontOverride = False
        Me.lblCurrMulticastIP.SkipForeColorOverride = False
        Me.lblCurrMulticastIP.TabIndex = 0
        Me.lblCurrMulticastIP.Text = "Multicast IP"
        '
        'lblCurrMulticastPort
        '
        Me.lblCurrMulticastPort.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblCurrMulticastPort.AutoSize = True
        Me.lblCurrMulticastPort.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrMulticastPort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCurrMulticastPort.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCurrMulticastPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrMulticastPort.Location = New System.Drawing.Point(20, 37)
        Me.lblCurrMulticastPort.Name = "lblCurrMulticastPort"
        Me.lblCurrMulticastPort.Size = New System.Drawing.Size(83, 13)
        Me.lblCurrMulticastPort.SkipBackColorOverride = False
        Me.lblCurrMulticastPort.SkipFontOverride = False
        Me.lblCurrMulticastPort.SkipForeColorOverride = False
        Me.lblCurrMulticastPort.TabIndex = 1
        Me.lblCurrMulticastPort.Text = "Multicast Port"
        '
        'txtCurrMulticastIP
        '
        Me.txtCurrMulticastIP.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCurrMulticastIP.BackColor = System.Drawing.Color.White
        Me.txtCurrMulticastIP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrMulticastIP.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtCurrMulticastIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtCurrMulticastIP.Location = New System.Drawing.Point(109, 4)
        Me.txtCurrMulticastIP.MaxLength = 15
        Me.txtCurrMulticastIP.Name = "txtCurrMulticastIP"
        Me.txtCurrMulticastIP.Size = New System.Drawing.Size(97, 21)
        Me.txtCurrMulticastIP.TabIndex = 2
        '
        'cboCurrInterfaceIP
        '
        Me.cboCurrInterfaceIP.BackColor = System.Drawing.Color.White
        Me.cboCurrInterfaceIP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCurrInterfaceIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboCurrInterfaceIP.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCurrInterfaceIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboCurrInterfaceIP.FormattingEnabled = True
        Me.cboCurrInterfaceIP.IS_ReadOnly = False
        Me.cboCurrInterfaceIP.Location = New System.Drawing.Point(109, 61)
        Me.cboCurrInterfaceIP.Name = "cboCurrInterfaceIP"
        Me.cboCurrInterfaceIP.Size = New System.Drawing.Size(97, 21)
        Me.cboCurrInterfaceIP.TabIndex = 6
        '
        'lblClientListenSetting
        '
        Me.lblClientListenSetting.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblClientListenSetting.AutoSize = True
        Me.lblClientListenSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientListenSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblClientListenSetting.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblClientListenSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClientListenSetting.Location = New System.Drawing.Point(16, 127)
        Me.lblClientListenSetting.Name = "lblClientListenSetting"
        Me.lblClientListenSetting.Size = New System.Drawing.Size(81, 26)
        Me.lblClientListenSetting.SkipBackColorOverride = False
        Me.lblClientListenSetting.SkipFontOverride = False
        Me.lblClientListenSetting.SkipForeColorOverride = False
        Me.lblClientListenSetting.TabIndex = 7
        Me.lblClientListenSetting.Text = "Client Listen Setting"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.lblClientListenPort, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.lblClientListenIP, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.txtClientListenIP, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.txtClientListenPort, 1, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(103, 116)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(222, 49)
        Me.TableLayoutPanel4.TabIndex = 8
        '
        'lblClientListenPort
        '
        Me.lblClientListenPort.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblClientListenPort.AutoSize = True
        Me.lblClientListenPort.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientListenPort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblClientListenPort.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblClientListenPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClientListenPort.Location = New System.Drawing.Point(41, 30)
        Me.lblClientListenPort.Name = "lblClientListenPort"
        Me.lblClientListenPort.Size = New System.Drawing.Size(67, 13)
        Me.lblClientListenPort.SkipBackColorOverride = False
        Me.lblClientListenPort.SkipFontOverride = False
        Me.lblClientListenPort.SkipForeColorOverride = False
        Me.lblClientListenPort.TabIndex = 7
        Me.lblClientListenPort.Text = "Listen Port"
        '
        'lblClientListenIP
        '
        Me.lblClientListenIP.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblClientListenIP.AutoSize = True
        Me.lblClientListenIP.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientListenIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblClientListenIP.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblClientListenIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClientListenIP.Location = New System.Drawing.Point(52, 5)
        Me.lblClientListenIP.Name = "lblClientListenIP"
        Me.lblClientListenIP.Size = New System.Drawing.Size(56, 13)
        Me.lblClientListenIP.SkipBackColorOverride = False
        Me.lblClientListenIP.SkipFontOverride = False
        Me.lblClientListenIP.SkipForeColorOverride = False
        Me.lblClientListenIP.TabIndex = 6
        Me.lblClientListenIP.Text = "Listen IP"
        '
        'txtClientListenIP
        '
        Me.txtClientListenIP.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtClientListenIP.BackColor = System.Drawing.Color.White
        Me.txtClientListenIP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtClientListenIP.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtClientListenIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtClientListenIP.Location = New System.Drawing.Point(114, 3)
        Me.txtClientListenIP.MaxLength = 15
        Me.txtClientListenIP.Name = "txtClientListenIP"
        Me.txtClientListenIP.Size = New System.Drawing.Size(100, 21)
        Me.txtClientListenIP.TabIndex = 8
        '
        'txtClientListenPort
        '
        Me.txtClientListenPort.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtClientListenPort.BackColor = System.Drawing.Color.White
        Me.txtClientListenPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtClientListenPort.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtClientListenPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtClientListenPort.Location = New System.Drawing.Point(114, 27)
        Me.txtClientListenPort.Name = "txtClientListenPort"
        Me.txtClientListenPort.Size = New System.Drawing.Size(100, 21)
        Me.txtClientListenPort.TabIndex = 9
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.btnUpdate, 0, 0)
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(103, 171)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(166, 24)
        Me.TableLayoutPanel6.TabIndex = 11
        '
        'btnCancel
        '
        Me.btnCancel.ChangeBackGroundImageAtRunTime = False
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(86, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.OverrideForeColor = False
        Me.btnCancel.Size = New System.Drawing.Size(77, 18)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.ChangeBackGroundImageAtRunTime = False
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnUpdate.Location = New System.Drawing.Point(3, 3)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.OverrideForeColor = False
        Me.btnUpdate.Size = New System.Drawing.Size(77, 18)
        Me.btnUpdate.TabIndex = 6
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'ckbBSEINXMulticast
        '
        Me.ckbBSEINXMulticast.AutoSize = True
        Me.ckbBSEINXMulticast.BackColor = System.Drawing.SystemColors.Control
        Me.ckbBSEINXMulticast.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.ckbBSEINXMulticast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckbBSEINXMulticast.Location = New System.Drawing.Point(3, 3)
        Me.ckbBSEINXMulticast.Name = "ckbBSEINXMulticast"
        Me.ckbBSEINXMulticast.Size = New System.Drawing.Size(82, 17)
        Me.ckbBSEINXMulticast.SkipBackColorOverride = False
        Me.ckbBSEINXMulticast.SkipFontOverride = False
        Me.ckbBSEINXMulticast.SkipForeColorOverride = False
        Me.ckbBSEINXMulticast.TabIndex = 2
        Me.ckbBSEINXMulticast.Text = "INDIAINX"
        Me.ckbBSEINXMulticast.UseVisualStyleBackColor = False
        '
        'frmMulticastSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 198)
        Me.Controls.Add(Me.tlpMulticastMain)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMulticastSettings"
        Me.Text = "MulticastSettings"
        Me.tlpMulticastMain.ResumeLayout(False)
        Me.tlpMulticastMain.PerformLayout()
        Me.grpINXMulticastSettings.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpMulticastMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ckbBSEINXMulticast As GUI.cmpCheckbox
    Friend WithEvents lblClientListenSetting As GUI.cmpLabel
    Friend WithEvents grpINXMulticastSettings As GUI.cmpGroupBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCurrInterfaceIP As GUI.cmpLabel
    Friend WithEvents txtCurrMulticastPort As GUI.cmpTextbox
    Friend WithEvents lblCurrMulticastIP As GUI.cmpLabel
    Friend WithEvents lblCurrMulticastPort As GUI.cmpLabel
    Friend WithEvents txtCurrMulticastIP As GUI.cmpTextbox
    Friend WithEvents cboCurrInterfaceIP As GUI.cmpCombobox
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblClientListenPort As GUI.cmpLabel
    Friend WithEvents lblClientListenIP As GUI.cmpLabel
    Friend WithEvents txtClientListenIP As GUI.cmpTextbox
    Friend WithEvents txtClientListenPort As GUI.cmpTextbox
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As GUI.cmpButton
    Friend WithEvents btnUpdate As GUI.cmpButton
End Class
