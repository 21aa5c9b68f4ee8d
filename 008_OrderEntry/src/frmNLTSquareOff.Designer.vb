<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNLTSquareOff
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbplMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lblQty = New System.Windows.Forms.Label()
        Me.lblPrice = New System.Windows.Forms.Label()
        Me.lblBrokerID = New System.Windows.Forms.Label()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.txtBrokerId = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblDetail = New System.Windows.Forms.Label()
        Me.tbplMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbplMain
        '
        Me.tbplMain.ColumnCount = 6
        Me.tbplMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tbplMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tbplMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tbplMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tbplMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tbplMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tbplMain.Controls.Add(Me.lblQty, 0, 1)
        Me.tbplMain.Controls.Add(Me.lblPrice, 2, 1)
        Me.tbplMain.Controls.Add(Me.lblBrokerID, 4, 1)
        Me.tbplMain.Controls.Add(Me.txtQty, 1, 1)
        Me.tbplMain.Controls.Add(Me.txtPrice, 3, 1)
        Me.tbplMain.Controls.Add(Me.txtBrokerId, 5, 1)
        Me.tbplMain.Controls.Add(Me.btnSend, 4, 2)
        Me.tbplMain.Controls.Add(Me.btnCancel, 5, 2)
        Me.tbplMain.Controls.Add(Me.lblDetail, 0, 0)
        Me.tbplMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbplMain.Location = New System.Drawing.Point(0, 0)
        Me.tbplMain.Name = "tbplMain"
        Me.tbplMain.RowCount = 3
        Me.tbplMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tbplMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tbplMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tbplMain.Size = New System.Drawing.Size(419, 51)
        Me.tbplMain.TabIndex = 0
        '
        'lblQty
        '
        Me.lblQty.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblQty.AutoSize = True
        Me.lblQty.Location = New System.Drawing.Point(3, 19)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(46, 13)
        Me.lblQty.TabIndex = 0
        Me.lblQty.Text = "Quantity"
        '
        'lblPrice
        '
        Me.lblPrice.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblPrice.AutoSize = True
        Me.lblPrice.Location = New System.Drawing.Point(135, 19)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(34, 13)
        Me.lblPrice.TabIndex = 1
        Me.lblPrice.Text = "Price "
        '
        'lblBrokerID
        '
        Me.lblBrokerID.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblBrokerID.AutoSize = True
        Me.lblBrokerID.Location = New System.Drawing.Point(272, 19)
        Me.lblBrokerID.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBrokerID.Name = "lblBrokerID"
        Me.lblBrokerID.Size = New System.Drawing.Size(55, 13)
        Me.lblBrokerID.TabIndex = 2
        Me.lblBrokerID.Text = "Broker ID "
        '
        'txtQty
        '
        Me.txtQty.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtQty.Location = New System.Drawing.Point(55, 16)
        Me.txtQty.MaxLength = 15
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(74, 20)
        Me.txtQty.TabIndex = 3
        '
        'txtPrice
        '
        Me.txtPrice.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtPrice.Location = New System.Drawing.Point(175, 16)
        Me.txtPrice.MaxLength = 15
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(79, 20)
        Me.txtPrice.TabIndex = 4
        '
        'txtBrokerId
        '
        Me.txtBrokerId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtBrokerId.Location = New System.Drawing.Point(330, 16)
        Me.txtBrokerId.MaxLength = 12
        Me.txtBrokerId.Name = "txtBrokerId"
        Me.txtBrokerId.Size = New System.Drawing.Size(79, 20)
        Me.txtBrokerId.TabIndex = 5
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(260, 42)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(64, 23)
        Me.btnSend.TabIndex = 6
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(330, 42)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDetail
        '
        Me.lblDetail.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDetail.AutoSize = True
        Me.tbplMain.SetColumnSpan(Me.lblDetail, 6)
        Me.lblDetail.Location = New System.Drawing.Point(3, 0)
        Me.lblDetail.Name = "lblDetail"
        Me.lblDetail.Size = New System.Drawing.Size(0, 13)
        Me.lblDetail.TabIndex = 8
        '
        'frmNLTSquareOff
        '
        Me.AcceptButton = Me.btnSend
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 73)
        Me.Controls.Add(Me.tbplMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(425, 100)
        Me.MyText = "NLT SquareOff"
        Me.Name = "frmNLTSquareOff"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "NLT SquareOff"
        Me.Controls.SetChildIndex(Me.tbplMain, 0)
        Me.tbplMain.ResumeLayout(False)
        Me.tbplMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbplMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblQty As System.Windows.Forms.Label
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents lblBrokerID As System.Windows.Forms.Label
    Friend WithEvents txtQty As System.Windows.Forms.TextBox
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtBrokerId As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDetail As System.Windows.Forms.Label
End Class
