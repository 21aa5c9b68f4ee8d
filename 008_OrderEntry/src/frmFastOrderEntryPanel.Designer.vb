Partial Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CmpPanel1 = New System.Windows.Forms.Panel
        Me.pnlTriggerPrice = New System.Windows.Forms.Panel
        Me.txtTriggerPrice = New System.Windows.Forms.TextBox
        Me.lblTriggerPrice = New System.Windows.Forms.Label
        Me.pnlBookType = New System.Windows.Forms.Panel
        Me.cboBookType = New System.Windows.Forms.ComboBox
        Me.lblBookType = New System.Windows.Forms.Label
        Me.pnlDisclosedVolume = New System.Windows.Forms.Panel
        Me.txtDisclosedVolume = New System.Windows.Forms.TextBox
        Me.lblDisclosedVolume = New System.Windows.Forms.Label
        Me.pnlPrice = New System.Windows.Forms.Panel
        Me.txtPrice = New System.Windows.Forms.TextBox
        Me.lblPrice = New System.Windows.Forms.Label
        Me.pnlQuantity = New System.Windows.Forms.Panel
        Me.txtVolume = New System.Windows.Forms.TextBox
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.CmpPanel5 = New System.Windows.Forms.Panel
        Me.chkDelivery = New System.Windows.Forms.CheckBox
        Me.btnSend = New GUI.cmpButton(Me.components)
        Me.pnlBackOfficeId = New System.Windows.Forms.Panel
        Me.ctlBackOfficeId = New LoginBackOfficeIdControl.BackOffice
        Me.chkRetainClient = New System.Windows.Forms.CheckBox
        Me.pnlClientType = New System.Windows.Forms.Panel
        Me.cboClientType = New System.Windows.Forms.ComboBox
        Me.lblClientType = New System.Windows.Forms.Label
        Me.pnlPro = New System.Windows.Forms.Panel
        Me.chkProClient = New System.Windows.Forms.CheckBox
        Me.CmpPanel1.SuspendLayout()
        Me.pnlTriggerPrice.SuspendLayout()
        Me.pnlBookType.SuspendLayout()
        Me.pnlDisclosedVolume.SuspendLayout()
        Me.pnlPrice.SuspendLayout()
        Me.pnlQuantity.SuspendLayout()
        Me.CmpPanel5.SuspendLayout()
        Me.pnlBackOfficeId.SuspendLayout()
        Me.pnlClientType.SuspendLayout()
        Me.pnlPro.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmpPanel1
        '
        Me.CmpPanel1.BackColor = System.Drawing.Color.Transparent
        Me.CmpPanel1.Controls.Add(Me.pnlTriggerPrice)
        Me.CmpPanel1.Controls.Add(Me.pnlBookType)
        Me.CmpPanel1.Controls.Add(Me.pnlDisclosedVolume)
        Me.CmpPanel1.Controls.Add(Me.pnlPrice)
        Me.CmpPanel1.Controls.Add(Me.pnlQuantity)
        Me.CmpPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CmpPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CmpPanel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmpPanel1.Location = New System.Drawing.Point(0, 0)
        Me.CmpPanel1.Name = "CmpPanel1"
        Me.CmpPanel1.Size = New System.Drawing.Size(485, 33)
        Me.CmpPanel1.TabIndex = 0
        '
        'pnlTriggerPrice
        '
        Me.pnlTriggerPrice.BackColor = System.Drawing.Color.Transparent
        Me.pnlTriggerPrice.Controls.Add(Me.txtTriggerPrice)
        Me.pnlTriggerPrice.Controls.Add(Me.lblTriggerPrice)
        Me.pnlTriggerPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTriggerPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlTriggerPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlTriggerPrice.Location = New System.Drawing.Point(366, 0)
        Me.pnlTriggerPrice.Name = "pnlTriggerPrice"
        Me.pnlTriggerPrice.Size = New System.Drawing.Size(119, 33)
        Me.pnlTriggerPrice.TabIndex = 4
        '
        'txtTriggerPrice
        '
        Me.txtTriggerPrice.BackColor = System.Drawing.Color.White
        Me.txtTriggerPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTriggerPrice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.txtTriggerPrice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTriggerPrice.Location = New System.Drawing.Point(39, 8)
        Me.txtTriggerPrice.MaxLength = 10
        Me.txtTriggerPrice.Name = "txtTriggerPrice"
        Me.txtTriggerPrice.Size = New System.Drawing.Size(70, 21)
        Me.txtTriggerPrice.TabIndex = 0
        Me.txtTriggerPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTriggerPrice
        '
        Me.lblTriggerPrice.AutoSize = True
        Me.lblTriggerPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblTriggerPrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTriggerPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTriggerPrice.ForeColor = System.Drawing.Color.White
        Me.lblTriggerPrice.Location = New System.Drawing.Point(1, 11)
        Me.lblTriggerPrice.Name = "lblTriggerPrice"
        Me.lblTriggerPrice.Size = New System.Drawing.Size(42, 13)
        Me.lblTriggerPrice.TabIndex = 0
        Me.lblTriggerPrice.Text = "Trg Prc"
        Me.lblTriggerPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBookType
        '
        Me.pnlBookType.BackColor = System.Drawing.Color.Transparent
        Me.pnlBookType.Controls.Add(Me.cboBookType)
        Me.pnlBookType.Controls.Add(Me.lblBookType)
        Me.pnlBookType.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBookType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlBookType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlBookType.Location = New System.Drawing.Point(267, 0)
        Me.pnlBookType.Name = "pnlBookType"
        Me.pnlBookType.Size = New System.Drawing.Size(99, 33)
        Me.pnlBookType.TabIndex = 3
        '
        'cboBookType
        '
        Me.cboBookType.BackColor = System.Drawing.Color.White
        Me.cboBookType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBookType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboBookType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboBookType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboBookType.Location = New System.Drawing.Point(29, 8)
        Me.cboBookType.Name = "cboBookType"
        Me.cboBookType.Size = New System.Drawing.Size(70, 21)
        Me.cboBookType.TabIndex = 0
        '
        'lblBookType
        '
        Me.lblBookType.AutoSize = True
        Me.lblBookType.BackColor = System.Drawing.Color.Transparent
        Me.lblBookType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBookType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBookType.ForeColor = System.Drawing.Color.White
        Me.lblBookType.Location = New System.Drawing.Point(-1, 11)
        Me.lblBookType.Name = "lblBookType"
        Me.lblBookType.Size = New System.Drawing.Size(32, 13)
        Me.lblBookType.TabIndex = 0
        Me.lblBookType.Text = "Book"
        Me.lblBookType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlDisclosedVolume
        '
        Me.pnlDisclosedVolume.BackColor = System.Drawing.Color.Transparent
        Me.pnlDisclosedVolume.Controls.Add(Me.txtDisclosedVolume)
        Me.pnlDisclosedVolume.Controls.Add(Me.lblDisclosedVolume)
        Me.pnlDisclosedVolume.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDisclosedVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlDisclosedVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlDisclosedVolume.Location = New System.Drawing.Point(179, 0)
        Me.pnlDisclosedVolume.Name = "pnlDisclosedVolume"
        Me.pnlDisclosedVolume.Size = New System.Drawing.Size(88, 33)
        Me.pnlDisclosedVolume.TabIndex = 2
        '
        'txtDisclosedVolume
        '
        Me.txtDisclosedVolume.BackColor = System.Drawing.Color.White
        Me.txtDisclosedVolume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDisclosedVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisclosedVolume.ForeColor = System.Drawing.Color.Black
        Me.txtDisclosedVolume.Location = New System.Drawing.Point(29, 8)
        Me.txtDisclosedVolume.MaxLength = 9
        Me.txtDisclosedVolume.Name = "txtDisclosedVolume"
        Me.txtDisclosedVolume.Size = New System.Drawing.Size(48, 21)
        Me.txtDisclosedVolume.TabIndex = 0
        Me.txtDisclosedVolume.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDisclosedVolume
        '
        Me.lblDisclosedVolume.AutoSize = True
        Me.lblDisclosedVolume.BackColor = System.Drawing.Color.Transparent
        Me.lblDisclosedVolume.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblDisclosedVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDisclosedVolume.ForeColor = System.Drawing.Color.White
        Me.lblDisclosedVolume.Location = New System.Drawing.Point(8, 11)
        Me.lblDisclosedVolume.Name = "lblDisclosedVolume"
        Me.lblDisclosedVolume.Size = New System.Drawing.Size(23, 13)
        Me.lblDisclosedVolume.TabIndex = 0
        Me.lblDisclosedVolume.Text = "DQ"
        Me.lblDisclosedVolume.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPrice
        '
        Me.pnlPrice.BackColor = System.Drawing.Color.Transparent
        Me.pnlPrice.Controls.Add(Me.txtPrice)
        Me.pnlPrice.Controls.Add(Me.lblPrice)
        Me.pnlPrice.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlPrice.Location = New System.Drawing.Point(74, 0)
        Me.pnlPrice.Name = "pnlPrice"
        Me.pnlPrice.Size = New System.Drawing.Size(105, 33)
        Me.pnlPrice.TabIndex = 1
        '
        'txtPrice
        '
        Me.txtPrice.BackColor = System.Drawing.Color.White
        Me.txtPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPrice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrice.ForeColor = System.Drawing.Color.Black
        Me.txtPrice.Location = New System.Drawing.Point(24, 8)
        Me.txtPrice.MaxLength = 10
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(73, 21)
        Me.txtPrice.TabIndex = 0
        Me.txtPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPrice
        '
        Me.lblPrice.AutoSize = True
        Me.lblPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblPrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPrice.ForeColor = System.Drawing.Color.White
        Me.lblPrice.Location = New System.Drawing.Point(3, 11)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(23, 13)
        Me.lblPrice.TabIndex = 0
        Me.lblPrice.Text = "Prc"
        Me.lblPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlQuantity
        '
        Me.pnlQuantity.BackColor = System.Drawing.Color.Transparent
        Me.pnlQuantity.Controls.Add(Me.txtVolume)
        Me.pnlQuantity.Controls.Add(Me.lblQuantity)
        Me.pnlQuantity.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlQuantity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlQuantity.Location = New System.Drawing.Point(0, 0)
        Me.pnlQuantity.Name = "pnlQuantity"
        Me.pnlQuantity.Size = New System.Drawing.Size(74, 33)
        Me.pnlQuantity.TabIndex = 0
        '
        'txtVolume
        '
        Me.txtVolume.BackColor = System.Drawing.Color.White
        Me.txtVolume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVolume.ForeColor = System.Drawing.Color.Black
        Me.txtVolume.Location = New System.Drawing.Point(24, 8)
        Me.txtVolume.MaxLength = 9
        Me.txtVolume.Name = "txtVolume"
        Me.txtVolume.Size = New System.Drawing.Size(47, 21)
        Me.txtVolume.TabIndex = 0
        Me.txtVolume.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.BackColor = System.Drawing.Color.Transparent
        Me.lblQuantity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblQuantity.ForeColor = System.Drawing.Color.White
        Me.lblQuantity.Location = New System.Drawing.Point(2, 11)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(23, 13)
        Me.lblQuantity.TabIndex = 1
        Me.lblQuantity.Text = "Qty"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmpPanel5
        '
        Me.CmpPanel5.BackColor = System.Drawing.Color.Transparent
        Me.CmpPanel5.Controls.Add(Me.chkDelivery)
        Me.CmpPanel5.Controls.Add(Me.btnSend)
        Me.CmpPanel5.Controls.Add(Me.pnlBackOfficeId)
        Me.CmpPanel5.Controls.Add(Me.pnlClientType)
        Me.CmpPanel5.Controls.Add(Me.pnlPro)
        Me.CmpPanel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.CmpPanel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CmpPanel5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmpPanel5.Location = New System.Drawing.Point(0, 33)
        Me.CmpPanel5.Name = "CmpPanel5"
        Me.CmpPanel5.Size = New System.Drawing.Size(485, 33)
        Me.CmpPanel5.TabIndex = 1
        '
        'chkDelivery
        '
        Me.chkDelivery.BackColor = System.Drawing.Color.Transparent
        Me.chkDelivery.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkDelivery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkDelivery.ForeColor = System.Drawing.Color.White
        Me.chkDelivery.Location = New System.Drawing.Point(371, 0)
        Me.chkDelivery.Name = "chkDelivery"
        Me.chkDelivery.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDelivery.Size = New System.Drawing.Size(50, 33)
        Me.chkDelivery.TabIndex = 3
        Me.chkDelivery.Text = "Delv"
        Me.chkDelivery.UseVisualStyleBackColor = False
        '
        'btnSend
        '
        Me.btnSend.ChangeBackGroundImageAtRunTime = False
        Me.btnSend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSend.Location = New System.Drawing.Point(416, -1)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.OverrideForeColor = False
        Me.btnSend.Size = New System.Drawing.Size(62, 33)
        Me.btnSend.TabIndex = 4
        Me.btnSend.Text = "Buy"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'pnlBackOfficeId
        '
        Me.pnlBackOfficeId.BackColor = System.Drawing.Color.Transparent
        Me.pnlBackOfficeId.Controls.Add(Me.ctlBackOfficeId)
        Me.pnlBackOfficeId.Controls.Add(Me.chkRetainClient)
        Me.pnlBackOfficeId.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBackOfficeId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlBackOfficeId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlBackOfficeId.Location = New System.Drawing.Point(145, 0)
        Me.pnlBackOfficeId.Name = "pnlBackOfficeId"
        Me.pnlBackOfficeId.Size = New System.Drawing.Size(226, 33)
        Me.pnlBackOfficeId.TabIndex = 2
        '
        'ctlBackOfficeId
        '
        Me.ctlBackOfficeId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ctlBackOfficeId.BackColor = System.Drawing.Color.Transparent
        Me.ctlBackOfficeId.CheckInstrumentFlag = False
        Me.ctlBackOfficeId.CurrentDMA_Broker = Nothing
        Me.ctlBackOfficeId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ctlBackOfficeId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlBackOfficeId.Location = New System.Drawing.Point(55, 7)
        Me.ctlBackOfficeId.LoginDetails = Nothing
        Me.ctlBackOfficeId.Name = "ctlBackOfficeId"
        Me.ctlBackOfficeId.SearchInstitutionalClientsOnly = False
        Me.ctlBackOfficeId.ShowAccountPrefix = False
        Me.ctlBackOfficeId.Size = New System.Drawing.Size(164, 21)
        Me.ctlBackOfficeId.SkipOverride = False
        Me.ctlBackOfficeId.TabIndex = 1
        Me.ctlBackOfficeId.UserId = 0
        '
        'chkRetainClient
        '
        Me.chkRetainClient.BackColor = System.Drawing.Color.Transparent
        Me.chkRetainClient.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRetainClient.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkRetainClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkRetainClient.ForeColor = System.Drawing.Color.White
        Me.chkRetainClient.Location = New System.Drawing.Point(0, 0)
        Me.chkRetainClient.Name = "chkRetainClient"
        Me.chkRetainClient.Size = New System.Drawing.Size(49, 33)
        Me.chkRetainClient.TabIndex = 0
        Me.chkRetainClient.Text = "Acc"
        Me.chkRetainClient.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkRetainClient.UseVisualStyleBackColor = False
        '
        'pnlClientType
        '
        Me.pnlClientType.BackColor = System.Drawing.Color.Transparent
        Me.pnlClientType.Controls.Add(Me.cboClientType)
        Me.pnlClientType.Controls.Add(Me.lblClientType)
        Me.pnlClientType.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlClientType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlClientType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlClientType.Location = New System.Drawing.Point(43, 0)
        Me.pnlClientType.Name = "pnlClientType"
        Me.pnlClientType.Size = New System.Drawing.Size(102, 33)
        Me.pnlClientType.TabIndex = 1
        Me.pnlClientType.Visible = False
        '
        'cboClientType
        '
        Me.cboClientType.BackColor = System.Drawing.Color.White
        Me.cboClientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClientType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboClientType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboClientType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboClientType.Location = New System.Drawing.Point(37, 7)
        Me.cboClientType.Name = "cboClientType"
        Me.cboClientType.Size = New System.Drawing.Size(63, 21)
        Me.cboClientType.TabIndex = 0
        '
        'lblClientType
        '
        Me.lblClientType.AutoSize = True
        Me.lblClientType.BackColor = System.Drawing.Color.Transparent
        Me.lblClientType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblClientType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblClientType.ForeColor = System.Drawing.Color.White
        Me.lblClientType.Location = New System.Drawing.Point(0, 11)
        Me.lblClientType.Name = "lblClientType"
        Me.lblClientType.Size = New System.Drawing.Size(38, 13)
        Me.lblClientType.TabIndex = 0
        Me.lblClientType.Text = "CType"
        Me.lblClientType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPro
        '
        Me.pnlPro.BackColor = System.Drawing.Color.Transparent
        Me.pnlPro.Controls.Add(Me.chkProClient)
        Me.pnlPro.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlPro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlPro.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlPro.Location = New System.Drawing.Point(0, 0)
        Me.pnlPro.Name = "pnlPro"
        Me.pnlPro.Size = New System.Drawing.Size(43, 33)
        Me.pnlPro.TabIndex = 0
        '
        'chkProClient
        '
        Me.chkProClient.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.chkProClient.BackColor = System.Drawing.Color.Transparent
        Me.chkProClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkProClient.ForeColor = System.Drawing.Color.White
        Me.chkProClient.Location = New System.Drawing.Point(4, 9)
        Me.chkProClient.Name = "chkProClient"
        Me.chkProClient.Size = New System.Drawing.Size(42, 19)
        Me.chkProClient.TabIndex = 0
        Me.chkProClient.Text = "Pro"
        Me.chkProClient.UseVisualStyleBackColor = False
        '
        'frmFastOrderEntryPanel
        '
        Me.AcceptButton = Me.btnSend
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 68)
        Me.Controls.Add(Me.CmpPanel5)
        Me.Controls.Add(Me.CmpPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(501, 107)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(487, 90)
        Me.Name = "frmFastOrderEntryPanel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CmpPanel1.ResumeLayout(False)
        Me.pnlTriggerPrice.ResumeLayout(False)
        Me.pnlTriggerPrice.PerformLayout()
        Me.pnlBookType.ResumeLayout(False)
        Me.pnlBookType.PerformLayout()
        Me.pnlDisclosedVolume.ResumeLayout(False)
        Me.pnlDisclosedVolume.PerformLayout()
        Me.pnlPrice.ResumeLayout(False)
        Me.pnlPrice.PerformLayout()
        Me.pnlQuantity.ResumeLayout(False)
        Me.pnlQuantity.PerformLayout()
        Me.CmpPanel5.ResumeLayout(False)
        Me.pnlBackOfficeId.ResumeLayout(False)
        Me.pnlClientType.ResumeLayout(False)
        Me.pnlClientType.PerformLayout()
        Me.pnlPro.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CmpPanel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlDisclosedVolume As System.Windows.Forms.Panel
    Friend WithEvents txtDisclosedVolume As System.Windows.Forms.TextBox
End Class
