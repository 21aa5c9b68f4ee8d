Partial Class frmFormulaBuilder
    Inherits GUI.cmpForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cboLegs = New GUI.cmpCombobox(Me.components)
        Me.cboColoumns = New GUI.cmpCombobox(Me.components)
        Me.txtFormula = New GUI.cmpTextbox(Me.components)
        Me.btnAddCol = New GUI.cmpButton(Me.components)
        Me.btnSave = New GUI.cmpButton(Me.components)
        Me.cboOperator = New GUI.cmpCombobox(Me.components)
        Me.btnAddOperator = New GUI.cmpButton(Me.components)
        Me.txtFormulaName = New GUI.cmpTextbox(Me.components)
        Me.btnClose = New GUI.cmpButton(Me.components)
        Me.lblOperator = New GUI.cmpLabel(Me.components)
        Me.lblVariable = New GUI.cmpLabel(Me.components)
        Me.lblLeg = New GUI.cmpLabel(Me.components)
        Me.lblName = New GUI.cmpLabel(Me.components)
        Me.lblBackOffice = New GUI.cmpLabel(Me.components)
        Me.BackOffice1 = New LoginBackOfficeIdControl.BackOffice
        Me.lblFormulaName = New GUI.cmpLabel(Me.components)
        Me.btnUserSearch = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.lblFormula = New GUI.cmpLabel(Me.components)
        Me.cboFormulaName = New GUI.cmpCombobox(Me.components)
        Me.btnAddFormulaName = New GUI.cmpButton(Me.components)
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboLegs
        '
        Me.cboLegs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboLegs.BackColor = System.Drawing.Color.White
        Me.cboLegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLegs.DropDownWidth = 141
        Me.cboLegs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboLegs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboLegs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboLegs.Location = New System.Drawing.Point(120, 3)
        Me.cboLegs.Name = "cboLegs"
        Me.cboLegs.Size = New System.Drawing.Size(64, 21)
        Me.cboLegs.TabIndex = 0
        '
        'cboColoumns
        '
        Me.cboColoumns.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboColoumns.BackColor = System.Drawing.Color.White
        Me.cboColoumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColoumns.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboColoumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboColoumns.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboColoumns.Location = New System.Drawing.Point(120, 28)
        Me.cboColoumns.Name = "cboColoumns"
        Me.cboColoumns.Size = New System.Drawing.Size(121, 21)
        Me.cboColoumns.TabIndex = 1
        '
        'txtFormula
        '
        Me.txtFormula.BackColor = System.Drawing.Color.White
        Me.txtFormula.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFormula.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtFormula.Location = New System.Drawing.Point(3, 168)
        Me.txtFormula.Multiline = True
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(349, 82)
        Me.txtFormula.TabIndex = 2
        '
        'btnAddCol
        '
        Me.btnAddCol.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAddCol.ChangeBackGroundImageAtRunTime = False
        Me.btnAddCol.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnAddCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnAddCol.Location = New System.Drawing.Point(256, 28)
        Me.btnAddCol.Name = "btnAddCol"
        Me.btnAddCol.OverrideForeColor = False
        Me.btnAddCol.Size = New System.Drawing.Size(43, 19)
        Me.btnAddCol.TabIndex = 3
        Me.btnAddCol.Text = "&Add"
        '
        'btnSave
        '
        Me.btnSave.ChangeBackGroundImageAtRunTime = False
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Location = New System.Drawing.Point(81, 3)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.OverrideForeColor = False
        Me.btnSave.Size = New System.Drawing.Size(73, 19)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "&Save"
        '
        'cboOperator
        '
        Me.cboOperator.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboOperator.BackColor = System.Drawing.Color.White
        Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperator.DropDownWidth = 141
        Me.cboOperator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboOperator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboOperator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboOperator.Location = New System.Drawing.Point(120, 53)
        Me.cboOperator.Name = "cboOperator"
        Me.cboOperator.Size = New System.Drawing.Size(71, 21)
        Me.cboOperator.TabIndex = 6
        '
        'btnAddOperator
        '
        Me.btnAddOperator.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAddOperator.ChangeBackGroundImageAtRunTime = False
        Me.btnAddOperator.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnAddOperator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnAddOperator.Location = New System.Drawing.Point(256, 53)
        Me.btnAddOperator.Name = "btnAddOperator"
        Me.btnAddOperator.OverrideForeColor = False
        Me.btnAddOperator.Size = New System.Drawing.Size(43, 19)
        Me.btnAddOperator.TabIndex = 7
        Me.btnAddOperator.Text = "Ad&d"
        '
        'txtFormulaName
        '
        Me.txtFormulaName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtFormulaName.BackColor = System.Drawing.Color.White
        Me.txtFormulaName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFormulaName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtFormulaName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtFormulaName.Location = New System.Drawing.Point(121, 28)
        Me.txtFormulaName.Name = "txtFormulaName"
        Me.txtFormulaName.Size = New System.Drawing.Size(120, 20)
        Me.txtFormulaName.TabIndex = 8
        '
        'btnClose
        '
        Me.btnClose.ChangeBackGroundImageAtRunTime = False
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Location = New System.Drawing.Point(3, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.OverrideForeColor = False
        Me.btnClose.Size = New System.Drawing.Size(72, 19)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "&Close"
        '
        'lblOperator
        '
        Me.lblOperator.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblOperator.AutoSize = True
        Me.lblOperator.BackColor = System.Drawing.SystemColors.Control
        Me.lblOperator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblOperator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblOperator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOperator.Location = New System.Drawing.Point(66, 56)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(48, 13)
        Me.lblOperator.SkipBackColorOverride = False
        Me.lblOperator.SkipFontOverride = False
        Me.lblOperator.SkipForeColorOverride = False
        Me.lblOperator.TabIndex = 10
        Me.lblOperator.Text = "Operator"
        '
        'lblVariable
        '
        Me.lblVariable.AutoSize = True
        Me.lblVariable.BackColor = System.Drawing.SystemColors.Control
        Me.lblVariable.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblVariable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblVariable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVariable.Location = New System.Drawing.Point(48, 72)
        Me.lblVariable.Name = "lblVariable"
        Me.lblVariable.Size = New System.Drawing.Size(45, 13)
        Me.lblVariable.SkipBackColorOverride = False
        Me.lblVariable.SkipFontOverride = False
        Me.lblVariable.SkipForeColorOverride = False
        Me.lblVariable.TabIndex = 11
        Me.lblVariable.Text = "Variable"
        '
        'lblLeg
        '
        Me.lblLeg.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblLeg.AutoSize = True
        Me.lblLeg.BackColor = System.Drawing.SystemColors.Control
        Me.lblLeg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblLeg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblLeg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLeg.Location = New System.Drawing.Point(89, 6)
        Me.lblLeg.Name = "lblLeg"
        Me.lblLeg.Size = New System.Drawing.Size(25, 13)
        Me.lblLeg.SkipBackColorOverride = False
        Me.lblLeg.SkipFontOverride = False
        Me.lblLeg.SkipForeColorOverride = False
        Me.lblLeg.TabIndex = 12
        Me.lblLeg.Text = "Leg"
        '
        'lblName
        '
        Me.lblName.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(79, 31)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.SkipBackColorOverride = False
        Me.lblName.SkipFontOverride = False
        Me.lblName.SkipForeColorOverride = False
        Me.lblName.TabIndex = 13
        Me.lblName.Text = "Name"
        '
        'lblBackOffice
        '
        Me.lblBackOffice.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblBackOffice.AutoSize = True
        Me.lblBackOffice.BackColor = System.Drawing.SystemColors.Control
        Me.lblBackOffice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBackOffice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBackOffice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBackOffice.Location = New System.Drawing.Point(55, 6)
        Me.lblBackOffice.Name = "lblBackOffice"
        Me.lblBackOffice.Size = New System.Drawing.Size(60, 13)
        Me.lblBackOffice.SkipBackColorOverride = False
        Me.lblBackOffice.SkipFontOverride = False
        Me.lblBackOffice.SkipForeColorOverride = False
        Me.lblBackOffice.TabIndex = 14
        Me.lblBackOffice.Text = "BackOffice"
        '
        'BackOffice1
        '
        Me.BackOffice1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BackOffice1.BackColor = System.Drawing.SystemColors.Control
        Me.BackOffice1.CheckInstrumentFlag = False
        Me.BackOffice1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.BackOffice1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BackOffice1.Location = New System.Drawing.Point(121, 3)
        Me.BackOffice1.LoginDetails = Nothing
        Me.BackOffice1.Name = "BackOffice1"
        Me.BackOffice1.SearchInstitutionalClientsOnly = False
        Me.BackOffice1.ShowAccountPrefix = False
        Me.BackOffice1.Size = New System.Drawing.Size(120, 19)
        Me.BackOffice1.SkipOverride = False
        Me.BackOffice1.TabIndex = 15
        Me.BackOffice1.UserId = 0
        '
        'lblFormulaName
        '
        Me.lblFormulaName.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblFormulaName.AutoSize = True
        Me.lblFormulaName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormulaName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblFormulaName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFormulaName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormulaName.Location = New System.Drawing.Point(40, 31)
        Me.lblFormulaName.Name = "lblFormulaName"
        Me.lblFormulaName.Size = New System.Drawing.Size(75, 13)
        Me.lblFormulaName.SkipBackColorOverride = False
        Me.lblFormulaName.SkipFontOverride = False
        Me.lblFormulaName.SkipForeColorOverride = False
        Me.lblFormulaName.TabIndex = 16
        Me.lblFormulaName.Text = "Formula Name"
        '
        'btnUserSearch
        '
        Me.btnUserSearch.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnUserSearch.Enabled = False
        Me.btnUserSearch.Location = New System.Drawing.Point(256, 3)
        Me.btnUserSearch.Name = "btnUserSearch"
        Me.btnUserSearch.Size = New System.Drawing.Size(17, 19)
        Me.btnUserSearch.TabIndex = 17
        Me.btnUserSearch.Text = "+"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFormula, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(355, 284)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.64032!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 53.35968!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblBackOffice, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnUserSearch, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblFormulaName, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.BackOffice1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtFormulaName, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(349, 159)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel3, 3)
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.31953!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 39.94083!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.73965!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblLeg, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblName, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btnAddOperator, 2, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lblOperator, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.cboLegs, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.cboColoumns, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btnAddCol, 2, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cboOperator, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lblFormula, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.cboFormulaName, 1, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.btnAddFormulaName, 2, 3)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 53)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 4
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(343, 103)
        Me.TableLayoutPanel3.TabIndex = 18
        '
        'lblFormula
        '
        Me.lblFormula.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblFormula.AutoSize = True
        Me.lblFormula.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormula.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblFormula.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormula.Location = New System.Drawing.Point(32, 82)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(82, 13)
        Me.lblFormula.SkipBackColorOverride = False
        Me.lblFormula.SkipFontOverride = False
        Me.lblFormula.SkipForeColorOverride = False
        Me.lblFormula.TabIndex = 14
        Me.lblFormula.Text = "Formula Name"
        '
        'cboFormulaName
        '
        Me.cboFormulaName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboFormulaName.BackColor = System.Drawing.Color.White
        Me.cboFormulaName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormulaName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboFormulaName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboFormulaName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboFormulaName.Location = New System.Drawing.Point(120, 78)
        Me.cboFormulaName.Name = "cboFormulaName"
        Me.cboFormulaName.Size = New System.Drawing.Size(121, 21)
        Me.cboFormulaName.TabIndex = 15
        '
        'btnAddFormulaName
        '
        Me.btnAddFormulaName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAddFormulaName.ChangeBackGroundImageAtRunTime = False
        Me.btnAddFormulaName.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnAddFormulaName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnAddFormulaName.Location = New System.Drawing.Point(256, 79)
        Me.btnAddFormulaName.Name = "btnAddFormulaName"
        Me.btnAddFormulaName.OverrideForeColor = False
        Me.btnAddFormulaName.Size = New System.Drawing.Size(43, 19)
        Me.btnAddFormulaName.TabIndex = 16
        Me.btnAddFormulaName.Text = "Ad&d"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.btnSave, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.btnClose, 0, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(195, 256)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(157, 25)
        Me.TableLayoutPanel4.TabIndex = 3
        '
        'frmFormulaBuilder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(355, 306)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblVariable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.IS_OpenInTab = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MyText = "Formula Builder"
        Me.Name = "frmFormulaBuilder"
        Me.Text = "Formula Builder"
        Me.Controls.SetChildIndex(Me.lblVariable, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cboLegs As GUI.cmpCombobox
    Friend WithEvents cboColoumns As GUI.cmpCombobox
    Friend WithEvents txtFormula As GUI.cmpTextbox
    Friend WithEvents btnAddCol As GUI.cmpButton
    Friend WithEvents btnAddOperator As GUI.cmpButton
    Friend WithEvents cboOperator As GUI.cmpCombobox
    Friend WithEvents txtFormulaName As GUI.cmpTextbox
    Friend WithEvents btnSave As GUI.cmpButton
    Friend WithEvents btnClose As GUI.cmpButton
    Friend WithEvents lblOperator As GUI.cmpLabel
    Friend WithEvents lblVariable As GUI.cmpLabel
    Friend WithEvents lblLeg As GUI.cmpLabel
    Friend WithEvents lblName As GUI.cmpLabel
    Friend WithEvents lblBackOffice As GUI.cmpLabel
    Friend WithEvents BackOffice1 As LoginBackOfficeIdControl.BackOffice
    Friend WithEvents lblFormulaName As GUI.cmpLabel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblFormula As GUI.cmpLabel
    Friend WithEvents cboFormulaName As GUI.cmpCombobox
    Friend WithEvents btnAddFormulaName As GUI.cmpButton
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnUserSearch As System.Windows.Forms.Button

End Class
