Partial Class frmContractAFX
    Inherits GUI.cmpForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tabContract = New GUI.cmpTabControl(components)
        Me.tapAFXContract = New GUI.cmpTabPage(components)
        Me.txtBINXTickSize = New GUI.cmpTextbox(components)
        Me.lblBINXTickSize = New GUI.cmpLabel(components)
        Me.txtBINXRowState = New GUI.cmpTextbox(components)
        Me.txtBINXField4 = New GUI.cmpTextbox(components)
        Me.txtBINXField3 = New GUI.cmpTextbox(components)
        Me.txtBINXField2 = New GUI.cmpTextbox(components)
        Me.txtBINXField1 = New GUI.cmpTextbox(components)
        Me.txtBINXID = New GUI.cmpTextbox(components)
        Me.txtBINXSequenceId = New GUI.cmpTextbox(components)
        Me.txtBINXCreatedBy = New GUI.cmpTextbox(components)
        Me.txtBINXCreatedAt = New GUI.cmpTextbox(components)
        Me.txtBINXLastUpdatedBy = New GUI.cmpTextbox(components)
        Me.txtBINXLastUpdatedAt = New GUI.cmpTextbox(components)
        Me.lblMandatory = New GUI.cmpLabel(components)
        Me.chkBINXDeleted = New GUI.cmpCheckbox(components)
        Me.txtBINXTradableLot = New GUI.cmpTextbox(components)
        Me.txtBINXQuotationQty = New GUI.cmpTextbox(components)
        Me.txtBINXQuotationUnit = New GUI.cmpTextbox(components)
        Me.lblBINXBoardLot = New GUI.cmpLabel(components)
        Me.lblBINXQuotationMetric = New GUI.cmpLabel(components)
        Me.lblBINXQuotationUnit = New GUI.cmpLabel(components)
        Me.txtBINXToken = New GUI.cmpTextbox(components)
        Me.txtBINXInstrumentName = New GUI.cmpTextbox(components)
        Me.txtBINXAssetSymbol = New GUI.cmpTextbox(components)
        Me.lnlMCToken = New GUI.cmpLabel(components)
        Me.lblBINXInstrumentName = New GUI.cmpLabel(components)
        Me.lblBINXContractCode = New GUI.cmpLabel(components)
        Me.lblDPR = New GUI.cmpLabel(components)
        Me.lblBINXField4 = New GUI.cmpLabel(components)
        Me.txtBINXAssetDescription = New GUI.cmpTextbox(components)
        Me.txtBINXField5 = New GUI.cmpTextbox(components)
        Me.lblSpecification = New GUI.cmpLabel(components)
        Me.txtBINXPriceNumerator = New GUI.cmpTextbox(components)
        Me.lblPriceNumerator = New GUI.cmpLabel(components)
        Me.lblBINXContractSize = New GUI.cmpLabel(components)
        Me.txtBINXContractSize = New GUI.cmpTextbox(components)
        Me.txtBINXLotDenominator = New GUI.cmpTextbox(components)
        Me.lblBINXLotDenominator = New GUI.cmpLabel(components)
        Me.txtBINXLotNumerator = New GUI.cmpTextbox(components)
        Me.lblBINXLotNumerator = New GUI.cmpLabel(components)
        Me.txtBINXRemarks = New GUI.cmpTextbox(components)
        Me.lblBINXRemarks = New GUI.cmpLabel(components)
        Me.lblBINXRegularSellMargin = New GUI.cmpLabel(components)
        Me.lblBINXRegularBuyMargin = New GUI.cmpLabel(components)
        Me.lblBINXMarginIndicator = New GUI.cmpLabel(components)
        Me.lblBINXDeliveryEndDate = New GUI.cmpLabel(components)
        Me.lblBINXDeliveryStartDate = New GUI.cmpLabel(components)
        Me.lblBINXTenderEndDate = New GUI.cmpLabel(components)
        Me.lblBINXTenderStartDate = New GUI.cmpLabel(components)
        Me.lblBINXEndDate = New GUI.cmpLabel(components)
        Me.lblBINXStartDate = New GUI.cmpLabel(components)
        Me.txtBINXRegularSellMargin = New GUI.cmpTextbox(components)
        Me.txtBINXRegularBuyMargin = New GUI.cmpTextbox(components)
        Me.txtBINXMarginIndicator = New GUI.cmpTextbox(components)
        Me.txtBINXContractStartDate = New GUI.cmpTextbox(components)
        Me.txtBINXContractEndDate = New GUI.cmpTextbox(components)
        Me.txtBINXTenderStartDate = New GUI.cmpTextbox(components)
        Me.txtBINXTenderEndDate = New GUI.cmpTextbox(components)
        Me.txtBINXDeliveryStartDate = New GUI.cmpTextbox(components)
        Me.txtBINXDeliveryEndDate = New GUI.cmpTextbox(components)
        Me.lblBINXFarMonthContract = New GUI.cmpLabel(components)
        Me.txtBINXFarMonthContractTokenNo = New GUI.cmpTextbox(components)
        Me.txtBINXNearMonthContractTokenNo = New GUI.cmpTextbox(components)
        Me.lblBINXNearMonthContract = New GUI.cmpLabel(components)
        Me.txtBINXTickValue = New GUI.cmpTextbox(components)
        Me.lblBINXPriceTick = New GUI.cmpLabel(components)
        Me.txtBINXExPrice = New GUI.cmpTextbox(components)
        Me.txtBINXBasePrice = New GUI.cmpTextbox(components)
        Me.txtBINXAssetGroup = New GUI.cmpTextbox(components)
        Me.lblBINXContractDescription = New GUI.cmpLabel(components)
        Me.lblBINXBasePrice = New GUI.cmpLabel(components)
        Me.lblBINXCommodityGroup = New GUI.cmpLabel(components)
        Me.txtBINXUnderlyingAssetCode = New GUI.cmpTextbox(components)
        Me.lblBINXCommodityAsset = New GUI.cmpLabel(components)
        Me.txtBINXUnderlyingAsset = New GUI.cmpTextbox(components)
        Me.lblUnderlyingAsset = New GUI.cmpLabel(components)
        Me.txtBINXExpiryDate = New GUI.cmpTextbox(components)
        Me.txtBINXStrikePrice = New GUI.cmpTextbox(components)
        Me.txtBINXOptionType = New GUI.cmpTextbox(components)
        Me.lblBINXExpiryDate = New GUI.cmpLabel(components)
        Me.lblBINXStrikePrice = New GUI.cmpLabel(components)
        Me.lblBINXOptionType = New GUI.cmpLabel(components)
        Me.txtBINXGeneralNumerator = New GUI.cmpTextbox(components)
        Me.lblGeneralNumerator = New GUI.cmpLabel(components)
        Me.lblGeneralDenominator = New GUI.cmpLabel(components)
        Me.txtBINXGeneralDenominator = New GUI.cmpTextbox(components)
        Me.txtBINXPriceDenominator = New GUI.cmpTextbox(components)
        Me.lblPriceDenominator = New GUI.cmpLabel(components)
        Me.txtBINXInstrumentId = New GUI.cmpTextbox(components)
        Me.lblInstrumentId = New GUI.cmpLabel(components)
        Me.pnlFindContract = New GUI.cmpPanel(components)
        Me.lstContract = New System.Windows.Forms.ListView
        Me.splContract2 = New System.Windows.Forms.Splitter
        Me.pnlFind = New GUI.cmpPanel(components)
        Me.txtToken = New GUI.cmpTextbox(components)
        Me.txtOptionType = New GUI.cmpTextbox(components)
        Me.lblInstrument = New GUI.cmpLabel(components)
        Me.lblSymbol = New GUI.cmpLabel(components)
        Me.ctlExpiryDate = New ExpiryDateControl.ExpiryDateControl
        Me.btnClearAll = New GUI.cmpButton(components)
        Me.btnGetSelectedContract = New GUI.cmpButton(components)
        Me.lblExpiryDate = New GUI.cmpLabel(components)
        Me.btnFind = New GUI.cmpButton(components)
        Me.txtSymbol = New GUI.AutoCompleteTextBox
        Me.txtInstrumentName = New GUI.cmpTextbox(components)
        Me.lblOptionType = New GUI.cmpLabel(components)
        Me.pnlAllControls = New GUI.cmpPanel(components)
        Me.lblBINXDeliveryWeight = New GUI.cmpLabel(components)
        Me.lblBINXDeliveryUnit = New GUI.cmpLabel(components)
        Me.txtBINXDeliveryWeight = New GUI.cmpTextbox(components)
        Me.txtBINXDeliveryUnit = New GUI.cmpTextbox(components)
        Me.tabContract.SuspendLayout()
        Me.tapAFXContract.SuspendLayout()
        Me.pnlFindContract.SuspendLayout()
        Me.pnlFind.SuspendLayout()
        Me.pnlAllControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabContract
        '
        Me.tabContract.Active = True
        Me.tabContract.BackColor = System.Drawing.SystemColors.Control
        Me.tabContract.Controls.Add(Me.tapAFXContract)
        Me.tabContract.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabContract.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabContract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tabContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabContract.HotTrack = True
        Me.tabContract.ItemSize = New System.Drawing.Size(0, 26)
        Me.tabContract.Location = New System.Drawing.Point(0, 0)
        Me.tabContract.Name = "tabContract"
        Me.tabContract.SelectedIndex = 0
        Me.tabContract.Size = New System.Drawing.Size(635, 553)
        Me.tabContract.TabIndex = 6
        Me.tabContract.TabTextAlignment = System.Drawing.StringAlignment.Near
        '
        'tapAFXContract
        '
        Me.tapAFXContract.AutoScroll = True
        Me.tapAFXContract.BackColor = System.Drawing.SystemColors.Control
        Me.tapAFXContract.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tapAFXContract.Controls.Add(Me.txtBINXDeliveryUnit)
        Me.tapAFXContract.Controls.Add(Me.txtBINXDeliveryWeight)
        Me.tapAFXContract.Controls.Add(Me.lblBINXDeliveryUnit)
        Me.tapAFXContract.Controls.Add(Me.lblBINXDeliveryWeight)
        Me.tapAFXContract.Controls.Add(Me.txtBINXTickSize)
        Me.tapAFXContract.Controls.Add(Me.lblBINXTickSize)
        Me.tapAFXContract.Controls.Add(Me.txtBINXRowState)
        Me.tapAFXContract.Controls.Add(Me.txtBINXField4)
        Me.tapAFXContract.Controls.Add(Me.txtBINXField3)
        Me.tapAFXContract.Controls.Add(Me.txtBINXField2)
        Me.tapAFXContract.Controls.Add(Me.txtBINXField1)
        Me.tapAFXContract.Controls.Add(Me.txtBINXID)
        Me.tapAFXContract.Controls.Add(Me.txtBINXSequenceId)
        Me.tapAFXContract.Controls.Add(Me.txtBINXCreatedBy)
        Me.tapAFXContract.Controls.Add(Me.txtBINXCreatedAt)
        Me.tapAFXContract.Controls.Add(Me.txtBINXLastUpdatedBy)
        Me.tapAFXContract.Controls.Add(Me.txtBINXLastUpdatedAt)
        Me.tapAFXContract.Controls.Add(Me.lblMandatory)
        Me.tapAFXContract.Controls.Add(Me.chkBINXDeleted)
        Me.tapAFXContract.Controls.Add(Me.txtBINXTradableLot)
        Me.tapAFXContract.Controls.Add(Me.txtBINXQuotationQty)
        Me.tapAFXContract.Controls.Add(Me.txtBINXQuotationUnit)
        Me.tapAFXContract.Controls.Add(Me.lblBINXBoardLot)
        Me.tapAFXContract.Controls.Add(Me.lblBINXQuotationMetric)
        Me.tapAFXContract.Controls.Add(Me.lblBINXQuotationUnit)
        Me.tapAFXContract.Controls.Add(Me.txtBINXToken)
        Me.tapAFXContract.Controls.Add(Me.txtBINXInstrumentName)
        Me.tapAFXContract.Controls.Add(Me.txtBINXAssetSymbol)
        Me.tapAFXContract.Controls.Add(Me.lnlMCToken)
        Me.tapAFXContract.Controls.Add(Me.lblBINXInstrumentName)
        Me.tapAFXContract.Controls.Add(Me.lblBINXContractCode)
        Me.tapAFXContract.Controls.Add(Me.lblDPR)
        Me.tapAFXContract.Controls.Add(Me.lblBINXField4)
        Me.tapAFXContract.Controls.Add(Me.txtBINXAssetDescription)
        Me.tapAFXContract.Controls.Add(Me.txtBINXField5)
        Me.tapAFXContract.Controls.Add(Me.lblSpecification)
        Me.tapAFXContract.Controls.Add(Me.txtBINXPriceNumerator)
        Me.tapAFXContract.Controls.Add(Me.lblPriceNumerator)
        Me.tapAFXContract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tapAFXContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tapAFXContract.Location = New System.Drawing.Point(4, 30)
        Me.tapAFXContract.MyText = "IIBX Contract   "
        Me.tapAFXContract.Name = "tapAFXContract"
        Me.tapAFXContract.ShowCloseButton = False
        Me.tapAFXContract.Size = New System.Drawing.Size(627, 519)
        Me.tapAFXContract.TabIndex = 0
        Me.tapAFXContract.Text = "IIBX Contract   "
        '
        'txtBINXTickSize
        '
        Me.txtBINXTickSize.BackColor = System.Drawing.Color.White
        Me.txtBINXTickSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXTickSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXTickSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXTickSize.Location = New System.Drawing.Point(451, 28)
        Me.txtBINXTickSize.Name = "txtBINXTickSize"
        Me.txtBINXTickSize.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXTickSize.TabIndex = 281
        '
        'lblBINXTickSize
        '
        Me.lblBINXTickSize.AutoSize = True
        Me.lblBINXTickSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXTickSize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXTickSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXTickSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXTickSize.Location = New System.Drawing.Point(360, 30)
        Me.lblBINXTickSize.Name = "lblBINXTickSize"
        Me.lblBINXTickSize.Size = New System.Drawing.Size(51, 13)
        Me.lblBINXTickSize.SkipBackColorOverride = False
        Me.lblBINXTickSize.SkipFontOverride = False
        Me.lblBINXTickSize.SkipForeColorOverride = False
        Me.lblBINXTickSize.TabIndex = 280
        Me.lblBINXTickSize.Text = "Tick Size"
        Me.lblBINXTickSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBINXRowState
        '
        Me.txtBINXRowState.BackColor = System.Drawing.Color.White
        Me.txtBINXRowState.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXRowState.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXRowState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXRowState.Location = New System.Drawing.Point(315, 512)
        Me.txtBINXRowState.Name = "txtBINXRowState"
        Me.txtBINXRowState.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXRowState.TabIndex = 277
        Me.txtBINXRowState.Visible = False
        '
        'txtBINXField4
        '
        Me.txtBINXField4.BackColor = System.Drawing.Color.White
        Me.txtBINXField4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXField4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXField4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXField4.Location = New System.Drawing.Point(451, 104)
        Me.txtBINXField4.Name = "txtBINXField4"
        Me.txtBINXField4.Size = New System.Drawing.Size(126, 28)
        Me.txtBINXField4.TabIndex = 276
        Me.txtBINXField4.Visible = True
        '
        'txtBINXField3
        '
        Me.txtBINXField3.BackColor = System.Drawing.Color.White
        Me.txtBINXField3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXField3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXField3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXField3.Location = New System.Drawing.Point(195, 512)
        Me.txtBINXField3.Name = "txtBINXField3"
        Me.txtBINXField3.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXField3.TabIndex = 275
        Me.txtBINXField3.Visible = False
        '
        'txtBINXField2
        '
        Me.txtBINXField2.BackColor = System.Drawing.Color.White
        Me.txtBINXField2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXField2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXField2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXField2.Location = New System.Drawing.Point(195, 488)
        Me.txtBINXField2.Name = "txtBINXField2"
        Me.txtBINXField2.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXField2.TabIndex = 274
        Me.txtBINXField2.Visible = False
        '
        'txtBINXField1
        '
        Me.txtBINXField1.BackColor = System.Drawing.Color.White
        Me.txtBINXField1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXField1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXField1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXField1.Location = New System.Drawing.Point(195, 464)
        Me.txtBINXField1.Name = "txtBINXField1"
        Me.txtBINXField1.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXField1.TabIndex = 273
        Me.txtBINXField1.Visible = False
        '
        'txtBINXID
        '
        Me.txtBINXID.BackColor = System.Drawing.Color.White
        Me.txtBINXID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXID.Location = New System.Drawing.Point(75, 464)
        Me.txtBINXID.Name = "txtBINXID"
        Me.txtBINXID.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXID.TabIndex = 267
        Me.txtBINXID.Visible = False
        '
        'txtBINXSequenceId
        '
        Me.txtBINXSequenceId.BackColor = System.Drawing.Color.White
        Me.txtBINXSequenceId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXSequenceId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXSequenceId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXSequenceId.Location = New System.Drawing.Point(75, 488)
        Me.txtBINXSequenceId.Name = "txtBINXSequenceId"
        Me.txtBINXSequenceId.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXSequenceId.TabIndex = 268
        Me.txtBINXSequenceId.Visible = False
        '
        'txtBINXCreatedBy
        '
        Me.txtBINXCreatedBy.BackColor = System.Drawing.Color.White
        Me.txtBINXCreatedBy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXCreatedBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXCreatedBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXCreatedBy.Location = New System.Drawing.Point(75, 512)
        Me.txtBINXCreatedBy.Name = "txtBINXCreatedBy"
        Me.txtBINXCreatedBy.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXCreatedBy.TabIndex = 269
        Me.txtBINXCreatedBy.Visible = False
        '
        'txtBINXCreatedAt
        '
        Me.txtBINXCreatedAt.BackColor = System.Drawing.Color.White
        Me.txtBINXCreatedAt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXCreatedAt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXCreatedAt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXCreatedAt.Location = New System.Drawing.Point(451, 464)
        Me.txtBINXCreatedAt.Name = "txtBINXCreatedAt"
        Me.txtBINXCreatedAt.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXCreatedAt.TabIndex = 270
        Me.txtBINXCreatedAt.Visible = False
        '
        'txtBINXLastUpdatedBy
        '
        Me.txtBINXLastUpdatedBy.BackColor = System.Drawing.Color.White
        Me.txtBINXLastUpdatedBy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXLastUpdatedBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXLastUpdatedBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXLastUpdatedBy.Location = New System.Drawing.Point(315, 488)
        Me.txtBINXLastUpdatedBy.Name = "txtBINXLastUpdatedBy"
        Me.txtBINXLastUpdatedBy.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXLastUpdatedBy.TabIndex = 271
        Me.txtBINXLastUpdatedBy.Visible = False
        '
        'txtBINXLastUpdatedAt
        '
        Me.txtBINXLastUpdatedAt.BackColor = System.Drawing.Color.White
        Me.txtBINXLastUpdatedAt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXLastUpdatedAt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXLastUpdatedAt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXLastUpdatedAt.Location = New System.Drawing.Point(315, 464)
        Me.txtBINXLastUpdatedAt.Name = "txtBINXLastUpdatedAt"
        Me.txtBINXLastUpdatedAt.Size = New System.Drawing.Size(104, 20)
        Me.txtBINXLastUpdatedAt.TabIndex = 272
        Me.txtBINXLastUpdatedAt.Visible = False
        '
        'lblMandatory
        '
        Me.lblMandatory.AutoSize = True
        Me.lblMandatory.BackColor = System.Drawing.SystemColors.Control
        Me.lblMandatory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblMandatory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblMandatory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMandatory.Location = New System.Drawing.Point(14, 440)
        Me.lblMandatory.Name = "lblMandatory"
        Me.lblMandatory.Size = New System.Drawing.Size(151, 13)
        Me.lblMandatory.SkipBackColorOverride = False
        Me.lblMandatory.SkipFontOverride = False
        Me.lblMandatory.SkipForeColorOverride = False
        Me.lblMandatory.TabIndex = 266
        '
        'chkBINXDeleted
        '
        Me.chkBINXDeleted.BackColor = System.Drawing.SystemColors.Control
        Me.chkBINXDeleted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkBINXDeleted.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBINXDeleted.Location = New System.Drawing.Point(459, 440)
        Me.chkBINXDeleted.Name = "chkBINXDeleted"
        Me.chkBINXDeleted.Size = New System.Drawing.Size(136, 16)
        Me.chkBINXDeleted.SkipBackColorOverride = False
        Me.chkBINXDeleted.SkipFontOverride = False
        Me.chkBINXDeleted.SkipForeColorOverride = False
        Me.chkBINXDeleted.TabIndex = 263
        Me.chkBINXDeleted.Text = "Deleted"
        Me.chkBINXDeleted.UseVisualStyleBackColor = False
        Me.chkBINXDeleted.Visible = False
        '
        'txtBINXTradableLot
        '
        Me.txtBINXTradableLot.BackColor = System.Drawing.Color.White
        Me.txtBINXTradableLot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXTradableLot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXTradableLot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXTradableLot.Location = New System.Drawing.Point(136, 127)
        Me.txtBINXTradableLot.Name = "txtBINXTradableLot"
        Me.txtBINXTradableLot.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXTradableLot.TabIndex = 217
        '
        'txtBINXQuotationQty
        '
        Me.txtBINXQuotationQty.BackColor = System.Drawing.Color.White
        Me.txtBINXQuotationQty.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXQuotationQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXQuotationQty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXQuotationQty.Location = New System.Drawing.Point(136, 104)
        Me.txtBINXQuotationQty.Name = "txtBINXQuotationQty"
        Me.txtBINXQuotationQty.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXQuotationQty.TabIndex = 216
        '
        'txtBINXQuotationUnit
        '
        Me.txtBINXQuotationUnit.BackColor = System.Drawing.Color.White
        Me.txtBINXQuotationUnit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXQuotationUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXQuotationUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXQuotationUnit.Location = New System.Drawing.Point(136, 78)
        Me.txtBINXQuotationUnit.Name = "txtBINXQuotationUnit"
        Me.txtBINXQuotationUnit.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXQuotationUnit.TabIndex = 215
        '
        'lblBINXBoardLot
        '
        Me.lblBINXBoardLot.AutoSize = True
        Me.lblBINXBoardLot.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXBoardLot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXBoardLot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXBoardLot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXBoardLot.Location = New System.Drawing.Point(16, 129)
        Me.lblBINXBoardLot.Name = "lblBINXBoardLot"
        Me.lblBINXBoardLot.Size = New System.Drawing.Size(58, 13)
        Me.lblBINXBoardLot.SkipBackColorOverride = False
        Me.lblBINXBoardLot.SkipFontOverride = False
        Me.lblBINXBoardLot.SkipForeColorOverride = False
        Me.lblBINXBoardLot.TabIndex = 213
        Me.lblBINXBoardLot.Text = "Market Lot"
        '
        'lblBINXQuotationMetric
        '
        Me.lblBINXQuotationMetric.AutoSize = True
        Me.lblBINXQuotationMetric.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXQuotationMetric.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXQuotationMetric.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXQuotationMetric.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXQuotationMetric.Location = New System.Drawing.Point(16, 106)
        Me.lblBINXQuotationMetric.Name = "lblBINXQuotationMetric"
        Me.lblBINXQuotationMetric.Size = New System.Drawing.Size(85, 13)
        Me.lblBINXQuotationMetric.SkipBackColorOverride = False
        Me.lblBINXQuotationMetric.SkipFontOverride = False
        Me.lblBINXQuotationMetric.SkipForeColorOverride = False
        Me.lblBINXQuotationMetric.TabIndex = 212
        Me.lblBINXQuotationMetric.Text = "Quotation Metric"
        '
        'lblBINXQuotationUnit
        '
        Me.lblBINXQuotationUnit.AutoSize = True
        Me.lblBINXQuotationUnit.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXQuotationUnit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXQuotationUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXQuotationUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXQuotationUnit.Location = New System.Drawing.Point(16, 80)
        Me.lblBINXQuotationUnit.Name = "lblBINXQuotationUnit"
        Me.lblBINXQuotationUnit.Size = New System.Drawing.Size(75, 13)
        Me.lblBINXQuotationUnit.SkipBackColorOverride = False
        Me.lblBINXQuotationUnit.SkipFontOverride = False
        Me.lblBINXQuotationUnit.SkipForeColorOverride = False
        Me.lblBINXQuotationUnit.TabIndex = 211
        Me.lblBINXQuotationUnit.Text = "Quotation Unit"
        '
        'txtBINXToken
        '
        Me.txtBINXToken.BackColor = System.Drawing.Color.White
        Me.txtBINXToken.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXToken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXToken.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXToken.Location = New System.Drawing.Point(136, 4)
        Me.txtBINXToken.Name = "txtBINXToken"
        Me.txtBINXToken.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXToken.TabIndex = 193
        '
        'txtBINXInstrumentName
        '
        Me.txtBINXInstrumentName.BackColor = System.Drawing.Color.White
        Me.txtBINXInstrumentName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXInstrumentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXInstrumentName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXInstrumentName.Location = New System.Drawing.Point(136, 28)
        Me.txtBINXInstrumentName.Name = "txtBINXInstrumentName"
        Me.txtBINXInstrumentName.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXInstrumentName.TabIndex = 194
        '
        'txtBINXAssetSymbol
        '
        Me.txtBINXAssetSymbol.BackColor = System.Drawing.Color.White
        Me.txtBINXAssetSymbol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXAssetSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXAssetSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXAssetSymbol.Location = New System.Drawing.Point(136, 50)
        Me.txtBINXAssetSymbol.Name = "txtBINXAssetSymbol"
        Me.txtBINXAssetSymbol.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXAssetSymbol.TabIndex = 195
        '
        'lnlMCToken
        '
        Me.lnlMCToken.AutoSize = True
        Me.lnlMCToken.BackColor = System.Drawing.SystemColors.Control
        Me.lnlMCToken.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lnlMCToken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lnlMCToken.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnlMCToken.Location = New System.Drawing.Point(16, 9)
        Me.lnlMCToken.Name = "lnlMCToken"
        Me.lnlMCToken.Size = New System.Drawing.Size(38, 13)
        Me.lnlMCToken.SkipBackColorOverride = False
        Me.lnlMCToken.SkipFontOverride = False
        Me.lnlMCToken.SkipForeColorOverride = False
        Me.lnlMCToken.TabIndex = 145
        Me.lnlMCToken.Text = "Token"
        '
        'lblBINXInstrumentName
        '
        Me.lblBINXInstrumentName.AutoSize = True
        Me.lblBINXInstrumentName.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXInstrumentName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXInstrumentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXInstrumentName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXInstrumentName.Location = New System.Drawing.Point(16, 30)
        Me.lblBINXInstrumentName.Name = "lblBINXInstrumentName"
        Me.lblBINXInstrumentName.Size = New System.Drawing.Size(84, 13)
        Me.lblBINXInstrumentName.SkipBackColorOverride = False
        Me.lblBINXInstrumentName.SkipFontOverride = False
        Me.lblBINXInstrumentName.SkipForeColorOverride = False
        Me.lblBINXInstrumentName.TabIndex = 146
        Me.lblBINXInstrumentName.Text = "InstrumentName"
        '
        'lblBINXContractCode
        '
        Me.lblBINXContractCode.AutoSize = True
        Me.lblBINXContractCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXContractCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXContractCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXContractCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXContractCode.Location = New System.Drawing.Point(16, 52)
        Me.lblBINXContractCode.Name = "lblBINXContractCode"
        Me.lblBINXContractCode.Size = New System.Drawing.Size(41, 13)
        Me.lblBINXContractCode.SkipBackColorOverride = False
        Me.lblBINXContractCode.SkipFontOverride = False
        Me.lblBINXContractCode.SkipForeColorOverride = False
        Me.lblBINXContractCode.TabIndex = 147
        Me.lblBINXContractCode.Text = "Symbol"
        '
        'lblDPR
        '
        Me.lblDPR.AutoSize = True
        Me.lblDPR.BackColor = System.Drawing.SystemColors.Control
        Me.lblDPR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblDPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDPR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDPR.Location = New System.Drawing.Point(16, 182)
        Me.lblDPR.Name = "lblDPR"
        Me.lblDPR.Size = New System.Drawing.Size(62, 13)
        Me.lblDPR.SkipBackColorOverride = False
        Me.lblDPR.SkipFontOverride = False
        Me.lblDPR.SkipForeColorOverride = False
        Me.lblDPR.TabIndex = 222
        Me.lblDPR.Text = "DPR (USD)"
        '
        'lblBINXField4
        '
        Me.lblBINXField4.AutoSize = True
        Me.lblBINXField4.BackColor = System.Drawing.SystemColors.Control
        Me.lblBINXField4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXField4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXField4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXField4.Location = New System.Drawing.Point(360, 106)
        Me.lblBINXField4.Name = "lblBINXField4"
        Me.lblBINXField4.Size = New System.Drawing.Size(62, 13)
        Me.lblBINXField4.SkipBackColorOverride = False
        Me.lblBINXField4.SkipFontOverride = False
        Me.lblBINXField4.SkipForeColorOverride = False
        Me.lblBINXField4.Text = "Delivery Centre"
        '
        'txtBINXAssetDescription
        '
        Me.txtBINXAssetDescription.BackColor = System.Drawing.Color.White
        Me.txtBINXAssetDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXAssetDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXAssetDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXAssetDescription.Location = New System.Drawing.Point(136, 153)
        Me.txtBINXAssetDescription.Name = "txtBINXAssetDescription"
        Me.txtBINXAssetDescription.Size = New System.Drawing.Size(180, 20)
        Me.txtBINXAssetDescription.TabIndex = 265
        '
        'txtBINXField5
        '
        Me.txtBINXField5.BackColor = System.Drawing.Color.White
        Me.txtBINXField5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXField5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXField5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXField5.Location = New System.Drawing.Point(136, 180)
        Me.txtBINXField5.Name = "txtBINXField5"
        Me.txtBINXField5.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXField5.TabIndex = 221
        '
        'lblSpecification
        '
        Me.lblSpecification.AutoSize = True
        Me.lblSpecification.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpecification.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSpecification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSpecification.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSpecification.Location = New System.Drawing.Point(16, 160)
        Me.lblSpecification.Name = "lblSpecification"
        Me.lblSpecification.Size = New System.Drawing.Size(28, 13)
        Me.lblSpecification.SkipBackColorOverride = False
        Me.lblSpecification.SkipFontOverride = False
        Me.lblSpecification.SkipForeColorOverride = False
        Me.lblSpecification.TabIndex = 264
        Me.lblSpecification.Text = "ISIN"
        '
        'txtBINXPriceNumerator
        '
        Me.txtBINXPriceNumerator.BackColor = System.Drawing.Color.White
        Me.txtBINXPriceNumerator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXPriceNumerator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXPriceNumerator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXPriceNumerator.Location = New System.Drawing.Point(451, 4)
        Me.txtBINXPriceNumerator.Name = "txtBINXPriceNumerator"
        Me.txtBINXPriceNumerator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXPriceNumerator.TabIndex = 261
        '
        'lblPriceNumerator
        '
        Me.lblPriceNumerator.AutoSize = True
        Me.lblPriceNumerator.BackColor = System.Drawing.SystemColors.Control
        Me.lblPriceNumerator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPriceNumerator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPriceNumerator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPriceNumerator.Location = New System.Drawing.Point(360, 9)
        Me.lblPriceNumerator.Name = "lblPriceNumerator"
        Me.lblPriceNumerator.Size = New System.Drawing.Size(48, 13)
        Me.lblPriceNumerator.SkipBackColorOverride = False
        Me.lblPriceNumerator.SkipFontOverride = False
        Me.lblPriceNumerator.SkipForeColorOverride = False
        Me.lblPriceNumerator.TabIndex = 259
        Me.lblPriceNumerator.Text = "Multiplier"
        Me.lblPriceNumerator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBINXContractSize
        '
        Me.lblBINXContractSize.AutoSize = True
        Me.lblBINXContractSize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXContractSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXContractSize.Location = New System.Drawing.Point(335, 383)
        Me.lblBINXContractSize.Name = "lblBINXContractSize"
        Me.lblBINXContractSize.Size = New System.Drawing.Size(117, 13)
        Me.lblBINXContractSize.SkipBackColorOverride = False
        Me.lblBINXContractSize.SkipFontOverride = False
        Me.lblBINXContractSize.SkipForeColorOverride = False
        Me.lblBINXContractSize.TabIndex = 285
        Me.lblBINXContractSize.Text = "Contract Size(Multiplier)"
        Me.lblBINXContractSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBINXContractSize
        '
        Me.txtBINXContractSize.BackColor = System.Drawing.Color.White
        Me.txtBINXContractSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXContractSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXContractSize.Location = New System.Drawing.Point(456, 382)
        Me.txtBINXContractSize.Name = "txtBINXContractSize"
        Me.txtBINXContractSize.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXContractSize.TabIndex = 284
        '
        'txtBINXLotDenominator
        '
        Me.txtBINXLotDenominator.BackColor = System.Drawing.Color.White
        Me.txtBINXLotDenominator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXLotDenominator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXLotDenominator.Location = New System.Drawing.Point(456, 272)
        Me.txtBINXLotDenominator.Name = "txtBINXLotDenominator"
        Me.txtBINXLotDenominator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXLotDenominator.TabIndex = 283
        '
        'lblBINXLotDenominator
        '
        Me.lblBINXLotDenominator.AutoSize = True
        Me.lblBINXLotDenominator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXLotDenominator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXLotDenominator.Location = New System.Drawing.Point(338, 275)
        Me.lblBINXLotDenominator.Name = "lblBINXLotDenominator"
        Me.lblBINXLotDenominator.Size = New System.Drawing.Size(85, 13)
        Me.lblBINXLotDenominator.SkipBackColorOverride = False
        Me.lblBINXLotDenominator.SkipFontOverride = False
        Me.lblBINXLotDenominator.SkipForeColorOverride = False
        Me.lblBINXLotDenominator.TabIndex = 282
        Me.lblBINXLotDenominator.Text = "Lot Denominator"
        '
        'txtBINXLotNumerator
        '
        Me.txtBINXLotNumerator.BackColor = System.Drawing.Color.White
        Me.txtBINXLotNumerator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXLotNumerator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXLotNumerator.Location = New System.Drawing.Point(456, 250)
        Me.txtBINXLotNumerator.Name = "txtBINXLotNumerator"
        Me.txtBINXLotNumerator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXLotNumerator.TabIndex = 279
        '
        'lblBINXLotNumerator
        '
        Me.lblBINXLotNumerator.AutoSize = True
        Me.lblBINXLotNumerator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXLotNumerator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXLotNumerator.Location = New System.Drawing.Point(338, 253)
        Me.lblBINXLotNumerator.Name = "lblBINXLotNumerator"
        Me.lblBINXLotNumerator.Size = New System.Drawing.Size(74, 13)
        Me.lblBINXLotNumerator.SkipBackColorOverride = False
        Me.lblBINXLotNumerator.SkipFontOverride = False
        Me.lblBINXLotNumerator.SkipForeColorOverride = False
        Me.lblBINXLotNumerator.TabIndex = 278
        Me.lblBINXLotNumerator.Text = "Lot Numerator"
        Me.lblBINXLotNumerator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBINXRemarks
        '
        Me.txtBINXRemarks.BackColor = System.Drawing.Color.White
        Me.txtBINXRemarks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXRemarks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXRemarks.Location = New System.Drawing.Point(136, 338)
        Me.txtBINXRemarks.Name = "txtBINXRemarks"
        Me.txtBINXRemarks.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXRemarks.TabIndex = 265
        '
        'lblBINXRemarks
        '
        Me.lblBINXRemarks.AutoSize = True
        Me.lblBINXRemarks.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXRemarks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXRemarks.Location = New System.Drawing.Point(16, 340)
        Me.lblBINXRemarks.Name = "lblBINXRemarks"
        Me.lblBINXRemarks.Size = New System.Drawing.Size(51, 13)
        Me.lblBINXRemarks.SkipBackColorOverride = False
        Me.lblBINXRemarks.SkipFontOverride = False
        Me.lblBINXRemarks.SkipForeColorOverride = False
        Me.lblBINXRemarks.TabIndex = 264
        Me.lblBINXRemarks.Text = "* Remark"
        '
        'lblBINXRegularSellMargin
        '
        Me.lblBINXRegularSellMargin.AutoSize = True
        Me.lblBINXRegularSellMargin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXRegularSellMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXRegularSellMargin.Location = New System.Drawing.Point(331, 188)
        Me.lblBINXRegularSellMargin.Name = "lblBINXRegularSellMargin"
        Me.lblBINXRegularSellMargin.Size = New System.Drawing.Size(106, 13)
        Me.lblBINXRegularSellMargin.SkipBackColorOverride = False
        Me.lblBINXRegularSellMargin.SkipFontOverride = False
        Me.lblBINXRegularSellMargin.SkipForeColorOverride = False
        Me.lblBINXRegularSellMargin.TabIndex = 249
        Me.lblBINXRegularSellMargin.Text = "* Regular Sell Margin"
        '
        'lblBINXRegularBuyMargin
        '
        Me.lblBINXRegularBuyMargin.AutoSize = True
        Me.lblBINXRegularBuyMargin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXRegularBuyMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXRegularBuyMargin.Location = New System.Drawing.Point(332, 165)
        Me.lblBINXRegularBuyMargin.Name = "lblBINXRegularBuyMargin"
        Me.lblBINXRegularBuyMargin.Size = New System.Drawing.Size(107, 13)
        Me.lblBINXRegularBuyMargin.SkipBackColorOverride = False
        Me.lblBINXRegularBuyMargin.SkipFontOverride = False
        Me.lblBINXRegularBuyMargin.SkipForeColorOverride = False
        Me.lblBINXRegularBuyMargin.TabIndex = 248
        Me.lblBINXRegularBuyMargin.Text = "* Regular Buy Margin"
        '
        'lblBINXMarginIndicator
        '
        Me.lblBINXMarginIndicator.AutoSize = True
        Me.lblBINXMarginIndicator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXMarginIndicator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXMarginIndicator.Location = New System.Drawing.Point(332, 143)
        Me.lblBINXMarginIndicator.Name = "lblBINXMarginIndicator"
        Me.lblBINXMarginIndicator.Size = New System.Drawing.Size(90, 13)
        Me.lblBINXMarginIndicator.SkipBackColorOverride = False
        Me.lblBINXMarginIndicator.SkipFontOverride = False
        Me.lblBINXMarginIndicator.SkipForeColorOverride = False
        Me.lblBINXMarginIndicator.TabIndex = 247
        Me.lblBINXMarginIndicator.Text = "* Margin Indicator"
        '
        'lblBINXDeliveryEndDate
        '
        Me.lblBINXDeliveryEndDate.AutoSize = True
        Me.lblBINXDeliveryEndDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXDeliveryEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXDeliveryEndDate.Location = New System.Drawing.Point(332, 121)
        Me.lblBINXDeliveryEndDate.Name = "lblBINXDeliveryEndDate"
        Me.lblBINXDeliveryEndDate.Size = New System.Drawing.Size(100, 13)
        Me.lblBINXDeliveryEndDate.SkipBackColorOverride = False
        Me.lblBINXDeliveryEndDate.SkipFontOverride = False
        Me.lblBINXDeliveryEndDate.SkipForeColorOverride = False
        Me.lblBINXDeliveryEndDate.TabIndex = 246
        Me.lblBINXDeliveryEndDate.Text = "* Delivery End Date"
        '
        'lblBINXDeliveryStartDate
        '
        Me.lblBINXDeliveryStartDate.AutoSize = True
        Me.lblBINXDeliveryStartDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXDeliveryStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXDeliveryStartDate.Location = New System.Drawing.Point(333, 98)
        Me.lblBINXDeliveryStartDate.Name = "lblBINXDeliveryStartDate"
        Me.lblBINXDeliveryStartDate.Size = New System.Drawing.Size(103, 13)
        Me.lblBINXDeliveryStartDate.SkipBackColorOverride = False
        Me.lblBINXDeliveryStartDate.SkipFontOverride = False
        Me.lblBINXDeliveryStartDate.SkipForeColorOverride = False
        Me.lblBINXDeliveryStartDate.TabIndex = 245
        Me.lblBINXDeliveryStartDate.Text = "* Delivery Start Date"
        '
        'lblBINXTenderEndDate
        '
        Me.lblBINXTenderEndDate.AutoSize = True
        Me.lblBINXTenderEndDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXTenderEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXTenderEndDate.Location = New System.Drawing.Point(333, 77)
        Me.lblBINXTenderEndDate.Name = "lblBINXTenderEndDate"
        Me.lblBINXTenderEndDate.Size = New System.Drawing.Size(96, 13)
        Me.lblBINXTenderEndDate.SkipBackColorOverride = False
        Me.lblBINXTenderEndDate.SkipFontOverride = False
        Me.lblBINXTenderEndDate.SkipForeColorOverride = False
        Me.lblBINXTenderEndDate.TabIndex = 244
        Me.lblBINXTenderEndDate.Text = "* Tender End Date"
        '
        'lblBINXTenderStartDate
        '
        Me.lblBINXTenderStartDate.AutoSize = True
        Me.lblBINXTenderStartDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXTenderStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXTenderStartDate.Location = New System.Drawing.Point(333, 55)
        Me.lblBINXTenderStartDate.Name = "lblBINXTenderStartDate"
        Me.lblBINXTenderStartDate.Size = New System.Drawing.Size(99, 13)
        Me.lblBINXTenderStartDate.SkipBackColorOverride = False
        Me.lblBINXTenderStartDate.SkipFontOverride = False
        Me.lblBINXTenderStartDate.SkipForeColorOverride = False
        Me.lblBINXTenderStartDate.TabIndex = 243
        Me.lblBINXTenderStartDate.Text = "* Tender Start Date"
        '
        'lblBINXEndDate
        '
        Me.lblBINXEndDate.AutoSize = True
        Me.lblBINXEndDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXEndDate.Location = New System.Drawing.Point(334, 34)
        Me.lblBINXEndDate.Name = "lblBINXEndDate"
        Me.lblBINXEndDate.Size = New System.Drawing.Size(59, 13)
        Me.lblBINXEndDate.SkipBackColorOverride = False
        Me.lblBINXEndDate.SkipFontOverride = False
        Me.lblBINXEndDate.SkipForeColorOverride = False
        Me.lblBINXEndDate.TabIndex = 242
        Me.lblBINXEndDate.Text = "* End Date"
        '
        'lblBINXStartDate
        '
        Me.lblBINXStartDate.AutoSize = True
        Me.lblBINXStartDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXStartDate.Location = New System.Drawing.Point(335, 11)
        Me.lblBINXStartDate.Name = "lblBINXStartDate"
        Me.lblBINXStartDate.Size = New System.Drawing.Size(62, 13)
        Me.lblBINXStartDate.SkipBackColorOverride = False
        Me.lblBINXStartDate.SkipFontOverride = False
        Me.lblBINXStartDate.SkipForeColorOverride = False
        Me.lblBINXStartDate.TabIndex = 241
        Me.lblBINXStartDate.Text = "* Start Date"
        '
        'txtBINXRegularSellMargin
        '
        Me.txtBINXRegularSellMargin.BackColor = System.Drawing.Color.White
        Me.txtBINXRegularSellMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXRegularSellMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXRegularSellMargin.Location = New System.Drawing.Point(456, 184)
        Me.txtBINXRegularSellMargin.Name = "txtBINXRegularSellMargin"
        Me.txtBINXRegularSellMargin.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXRegularSellMargin.TabIndex = 231
        '
        'txtBINXRegularBuyMargin
        '
        Me.txtBINXRegularBuyMargin.BackColor = System.Drawing.Color.White
        Me.txtBINXRegularBuyMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXRegularBuyMargin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXRegularBuyMargin.Location = New System.Drawing.Point(456, 162)
        Me.txtBINXRegularBuyMargin.Name = "txtBINXRegularBuyMargin"
        Me.txtBINXRegularBuyMargin.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXRegularBuyMargin.TabIndex = 230
        '
        'txtBINXMarginIndicator
        '
        Me.txtBINXMarginIndicator.BackColor = System.Drawing.Color.White
        Me.txtBINXMarginIndicator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXMarginIndicator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXMarginIndicator.Location = New System.Drawing.Point(456, 140)
        Me.txtBINXMarginIndicator.Name = "txtBINXMarginIndicator"
        Me.txtBINXMarginIndicator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXMarginIndicator.TabIndex = 229
        '
        'txtBINXContractStartDate
        '
        Me.txtBINXContractStartDate.BackColor = System.Drawing.Color.White
        Me.txtBINXContractStartDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXContractStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXContractStartDate.Location = New System.Drawing.Point(456, 8)
        Me.txtBINXContractStartDate.Name = "txtBINXContractStartDate"
        Me.txtBINXContractStartDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXContractStartDate.TabIndex = 223
        '
        'txtBINXContractEndDate
        '
        Me.txtBINXContractEndDate.BackColor = System.Drawing.Color.White
        Me.txtBINXContractEndDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXContractEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXContractEndDate.Location = New System.Drawing.Point(456, 30)
        Me.txtBINXContractEndDate.Name = "txtBINXContractEndDate"
        Me.txtBINXContractEndDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXContractEndDate.TabIndex = 224
        '
        'txtBINXTenderStartDate
        '
        Me.txtBINXTenderStartDate.BackColor = System.Drawing.Color.White
        Me.txtBINXTenderStartDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXTenderStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXTenderStartDate.Location = New System.Drawing.Point(456, 52)
        Me.txtBINXTenderStartDate.Name = "txtBINXTenderStartDate"
        Me.txtBINXTenderStartDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXTenderStartDate.TabIndex = 225
        '
        'txtBINXTenderEndDate
        '
        Me.txtBINXTenderEndDate.BackColor = System.Drawing.Color.White
        Me.txtBINXTenderEndDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXTenderEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXTenderEndDate.Location = New System.Drawing.Point(456, 74)
        Me.txtBINXTenderEndDate.Name = "txtBINXTenderEndDate"
        Me.txtBINXTenderEndDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXTenderEndDate.TabIndex = 226
        '
        'txtBINXDeliveryStartDate
        '
        Me.txtBINXDeliveryStartDate.BackColor = System.Drawing.Color.White
        Me.txtBINXDeliveryStartDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXDeliveryStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXDeliveryStartDate.Location = New System.Drawing.Point(456, 96)
        Me.txtBINXDeliveryStartDate.Name = "txtBINXDeliveryStartDate"
        Me.txtBINXDeliveryStartDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXDeliveryStartDate.TabIndex = 227
        '
        'txtBINXDeliveryEndDate
        '
        Me.txtBINXDeliveryEndDate.BackColor = System.Drawing.Color.White
        Me.txtBINXDeliveryEndDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXDeliveryEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXDeliveryEndDate.Location = New System.Drawing.Point(456, 118)
        Me.txtBINXDeliveryEndDate.Name = "txtBINXDeliveryEndDate"
        Me.txtBINXDeliveryEndDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXDeliveryEndDate.TabIndex = 228
        '
        'lblBINXFarMonthContract
        '
        Me.lblBINXFarMonthContract.AutoSize = True
        Me.lblBINXFarMonthContract.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXFarMonthContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXFarMonthContract.Location = New System.Drawing.Point(23, 318)
        Me.lblBINXFarMonthContract.Name = "lblBINXFarMonthContract"
        Me.lblBINXFarMonthContract.Size = New System.Drawing.Size(98, 13)
        Me.lblBINXFarMonthContract.SkipBackColorOverride = False
        Me.lblBINXFarMonthContract.SkipFontOverride = False
        Me.lblBINXFarMonthContract.SkipForeColorOverride = False
        Me.lblBINXFarMonthContract.TabIndex = 222
        Me.lblBINXFarMonthContract.Text = "Far Month Contract"
        '
        'txtBINXFarMonthContractTokenNo
        '
        Me.txtBINXFarMonthContractTokenNo.BackColor = System.Drawing.Color.White
        Me.txtBINXFarMonthContractTokenNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXFarMonthContractTokenNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXFarMonthContractTokenNo.Location = New System.Drawing.Point(136, 316)
        Me.txtBINXFarMonthContractTokenNo.Name = "txtBINXFarMonthContractTokenNo"
        Me.txtBINXFarMonthContractTokenNo.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXFarMonthContractTokenNo.TabIndex = 221
        '
        'txtBINXNearMonthContractTokenNo
        '
        Me.txtBINXNearMonthContractTokenNo.BackColor = System.Drawing.Color.White
        Me.txtBINXNearMonthContractTokenNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXNearMonthContractTokenNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXNearMonthContractTokenNo.Location = New System.Drawing.Point(136, 294)
        Me.txtBINXNearMonthContractTokenNo.Name = "txtBINXNearMonthContractTokenNo"
        Me.txtBINXNearMonthContractTokenNo.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXNearMonthContractTokenNo.TabIndex = 220
        '
        'lblBINXNearMonthContract
        '
        Me.lblBINXNearMonthContract.AutoSize = True
        Me.lblBINXNearMonthContract.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXNearMonthContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXNearMonthContract.Location = New System.Drawing.Point(23, 296)
        Me.lblBINXNearMonthContract.Name = "lblBINXNearMonthContract"
        Me.lblBINXNearMonthContract.Size = New System.Drawing.Size(106, 13)
        Me.lblBINXNearMonthContract.SkipBackColorOverride = False
        Me.lblBINXNearMonthContract.SkipFontOverride = False
        Me.lblBINXNearMonthContract.SkipForeColorOverride = False
        Me.lblBINXNearMonthContract.TabIndex = 219
        Me.lblBINXNearMonthContract.Text = "Near Month Contract"
        '
        'txtBINXTickValue
        '
        Me.txtBINXTickValue.BackColor = System.Drawing.Color.White
        Me.txtBINXTickValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXTickValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXTickValue.Location = New System.Drawing.Point(456, 360)
        Me.txtBINXTickValue.Name = "txtBINXTickValue"
        Me.txtBINXTickValue.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXTickValue.TabIndex = 218
        '
        'lblBINXPriceTick
        '
        Me.lblBINXPriceTick.AutoSize = True
        Me.lblBINXPriceTick.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXPriceTick.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXPriceTick.Location = New System.Drawing.Point(336, 362)
        Me.lblBINXPriceTick.Name = "lblBINXPriceTick"
        Me.lblBINXPriceTick.Size = New System.Drawing.Size(58, 13)
        Me.lblBINXPriceTick.SkipBackColorOverride = False
        Me.lblBINXPriceTick.SkipFontOverride = False
        Me.lblBINXPriceTick.SkipForeColorOverride = False
        Me.lblBINXPriceTick.TabIndex = 214
        Me.lblBINXPriceTick.Text = "Tick Value"
        '
        'txtBINXExPrice
        '
        Me.txtBINXExPrice.BackColor = System.Drawing.Color.White
        Me.txtBINXExPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXExPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXExPrice.Location = New System.Drawing.Point(136, 206)
        Me.txtBINXExPrice.Name = "txtBINXExPrice"
        Me.txtBINXExPrice.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXExPrice.TabIndex = 210
        '
        'txtBINXBasePrice
        '
        Me.txtBINXBasePrice.BackColor = System.Drawing.Color.White
        Me.txtBINXBasePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXBasePrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXBasePrice.Location = New System.Drawing.Point(136, 184)
        Me.txtBINXBasePrice.Name = "txtBINXBasePrice"
        Me.txtBINXBasePrice.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXBasePrice.TabIndex = 209
        '
        'txtBINXAssetGroup
        '
        Me.txtBINXAssetGroup.BackColor = System.Drawing.Color.White
        Me.txtBINXAssetGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXAssetGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXAssetGroup.Location = New System.Drawing.Point(136, 382)
        Me.txtBINXAssetGroup.Name = "txtBINXAssetGroup"
        Me.txtBINXAssetGroup.Size = New System.Drawing.Size(180, 20)
        Me.txtBINXAssetGroup.TabIndex = 208
        '
        'lblBINXContractDescription
        '
        Me.lblBINXContractDescription.AutoSize = True
        Me.lblBINXContractDescription.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXContractDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXContractDescription.Location = New System.Drawing.Point(16, 209)
        Me.lblBINXContractDescription.Name = "lblBINXContractDescription"
        Me.lblBINXContractDescription.Size = New System.Drawing.Size(53, 13)
        Me.lblBINXContractDescription.SkipBackColorOverride = False
        Me.lblBINXContractDescription.SkipFontOverride = False
        Me.lblBINXContractDescription.SkipForeColorOverride = False
        Me.lblBINXContractDescription.TabIndex = 207
        Me.lblBINXContractDescription.Text = "* Ex-Price"
        '
        'lblBINXBasePrice
        '
        Me.lblBINXBasePrice.AutoSize = True
        Me.lblBINXBasePrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXBasePrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXBasePrice.Location = New System.Drawing.Point(16, 186)
        Me.lblBINXBasePrice.Name = "lblBINXBasePrice"
        Me.lblBINXBasePrice.Size = New System.Drawing.Size(65, 13)
        Me.lblBINXBasePrice.SkipBackColorOverride = False
        Me.lblBINXBasePrice.SkipFontOverride = False
        Me.lblBINXBasePrice.SkipForeColorOverride = False
        Me.lblBINXBasePrice.TabIndex = 206
        Me.lblBINXBasePrice.Text = "* Base Price"
        '
        'lblBINXCommodityGroup
        '
        Me.lblBINXCommodityGroup.AutoSize = True
        Me.lblBINXCommodityGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXCommodityGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXCommodityGroup.Location = New System.Drawing.Point(16, 384)
        Me.lblBINXCommodityGroup.Name = "lblBINXCommodityGroup"
        Me.lblBINXCommodityGroup.Size = New System.Drawing.Size(97, 13)
        Me.lblBINXCommodityGroup.SkipBackColorOverride = False
        Me.lblBINXCommodityGroup.SkipFontOverride = False
        Me.lblBINXCommodityGroup.SkipForeColorOverride = False
        Me.lblBINXCommodityGroup.TabIndex = 205
        Me.lblBINXCommodityGroup.Text = "* Commodity Group"
        '
        'txtBINXUnderlyingAssetCode
        '
        Me.txtBINXUnderlyingAssetCode.BackColor = System.Drawing.Color.White
        Me.txtBINXUnderlyingAssetCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXUnderlyingAssetCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXUnderlyingAssetCode.Location = New System.Drawing.Point(136, 162)
        Me.txtBINXUnderlyingAssetCode.Name = "txtBINXUnderlyingAssetCode"
        Me.txtBINXUnderlyingAssetCode.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXUnderlyingAssetCode.TabIndex = 204
        '
        'lblBINXCommodityAsset
        '
        Me.lblBINXCommodityAsset.AutoSize = True
        Me.lblBINXCommodityAsset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXCommodityAsset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXCommodityAsset.Location = New System.Drawing.Point(16, 163)
        Me.lblBINXCommodityAsset.Name = "lblBINXCommodityAsset"
        Me.lblBINXCommodityAsset.Size = New System.Drawing.Size(110, 13)
        Me.lblBINXCommodityAsset.SkipBackColorOverride = False
        Me.lblBINXCommodityAsset.SkipFontOverride = False
        Me.lblBINXCommodityAsset.SkipForeColorOverride = False
        Me.lblBINXCommodityAsset.TabIndex = 203
        Me.lblBINXCommodityAsset.Text = "* Information\Ex Price"
        '
        'txtBINXUnderlyingAsset
        '
        Me.txtBINXUnderlyingAsset.BackColor = System.Drawing.Color.White
        Me.txtBINXUnderlyingAsset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXUnderlyingAsset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXUnderlyingAsset.Location = New System.Drawing.Point(136, 140)
        Me.txtBINXUnderlyingAsset.Name = "txtBINXUnderlyingAsset"
        Me.txtBINXUnderlyingAsset.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXUnderlyingAsset.TabIndex = 202
        '
        'lblUnderlyingAsset
        '
        Me.lblUnderlyingAsset.AutoSize = True
        Me.lblUnderlyingAsset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUnderlyingAsset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnderlyingAsset.Location = New System.Drawing.Point(16, 140)
        Me.lblUnderlyingAsset.Name = "lblUnderlyingAsset"
        Me.lblUnderlyingAsset.Size = New System.Drawing.Size(93, 13)
        Me.lblUnderlyingAsset.SkipBackColorOverride = False
        Me.lblUnderlyingAsset.SkipFontOverride = False
        Me.lblUnderlyingAsset.SkipForeColorOverride = False
        Me.lblUnderlyingAsset.TabIndex = 201
        Me.lblUnderlyingAsset.Text = "* Underlying Asset"
        '
        'txtBINXExpiryDate
        '
        Me.txtBINXExpiryDate.BackColor = System.Drawing.Color.White
        Me.txtBINXExpiryDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXExpiryDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXExpiryDate.Location = New System.Drawing.Point(136, 74)
        Me.txtBINXExpiryDate.Name = "txtBINXExpiryDate"
        Me.txtBINXExpiryDate.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXExpiryDate.TabIndex = 196
        '
        'txtBINXStrikePrice
        '
        Me.txtBINXStrikePrice.BackColor = System.Drawing.Color.White
        Me.txtBINXStrikePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXStrikePrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXStrikePrice.Location = New System.Drawing.Point(136, 96)
        Me.txtBINXStrikePrice.Name = "txtBINXStrikePrice"
        Me.txtBINXStrikePrice.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXStrikePrice.TabIndex = 197
        '
        'txtBINXOptionType
        '
        Me.txtBINXOptionType.BackColor = System.Drawing.Color.White
        Me.txtBINXOptionType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXOptionType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXOptionType.Location = New System.Drawing.Point(136, 118)
        Me.txtBINXOptionType.Name = "txtBINXOptionType"
        Me.txtBINXOptionType.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXOptionType.TabIndex = 198
        '
        'lblBINXExpiryDate
        '
        Me.lblBINXExpiryDate.AutoSize = True
        Me.lblBINXExpiryDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXExpiryDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXExpiryDate.Location = New System.Drawing.Point(16, 74)
        Me.lblBINXExpiryDate.Name = "lblBINXExpiryDate"
        Me.lblBINXExpiryDate.Size = New System.Drawing.Size(65, 13)
        Me.lblBINXExpiryDate.SkipBackColorOverride = False
        Me.lblBINXExpiryDate.SkipFontOverride = False
        Me.lblBINXExpiryDate.SkipForeColorOverride = False
        Me.lblBINXExpiryDate.TabIndex = 149
        Me.lblBINXExpiryDate.Text = "* ExpiryDate"
        '
        'lblBINXStrikePrice
        '
        Me.lblBINXStrikePrice.AutoSize = True
        Me.lblBINXStrikePrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXStrikePrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXStrikePrice.Location = New System.Drawing.Point(16, 97)
        Me.lblBINXStrikePrice.Name = "lblBINXStrikePrice"
        Me.lblBINXStrikePrice.Size = New System.Drawing.Size(65, 13)
        Me.lblBINXStrikePrice.SkipBackColorOverride = False
        Me.lblBINXStrikePrice.SkipFontOverride = False
        Me.lblBINXStrikePrice.SkipForeColorOverride = False
        Me.lblBINXStrikePrice.TabIndex = 150
        Me.lblBINXStrikePrice.Text = "* StrikePrice"
        '
        'lblBINXOptionType
        '
        Me.lblBINXOptionType.AutoSize = True
        Me.lblBINXOptionType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXOptionType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXOptionType.Location = New System.Drawing.Point(16, 118)
        Me.lblBINXOptionType.Name = "lblBINXOptionType"
        Me.lblBINXOptionType.Size = New System.Drawing.Size(68, 13)
        Me.lblBINXOptionType.SkipBackColorOverride = False
        Me.lblBINXOptionType.SkipFontOverride = False
        Me.lblBINXOptionType.SkipForeColorOverride = False
        Me.lblBINXOptionType.TabIndex = 151
        Me.lblBINXOptionType.Text = "  OptionType"
        '
        'txtBINXGeneralNumerator
        '
        Me.txtBINXGeneralNumerator.BackColor = System.Drawing.Color.White
        Me.txtBINXGeneralNumerator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXGeneralNumerator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXGeneralNumerator.Location = New System.Drawing.Point(456, 294)
        Me.txtBINXGeneralNumerator.Name = "txtBINXGeneralNumerator"
        Me.txtBINXGeneralNumerator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXGeneralNumerator.TabIndex = 261
        '
        'lblGeneralNumerator
        '
        Me.lblGeneralNumerator.AutoSize = True
        Me.lblGeneralNumerator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblGeneralNumerator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGeneralNumerator.Location = New System.Drawing.Point(338, 297)
        Me.lblGeneralNumerator.Name = "lblGeneralNumerator"
        Me.lblGeneralNumerator.Size = New System.Drawing.Size(96, 13)
        Me.lblGeneralNumerator.SkipBackColorOverride = False
        Me.lblGeneralNumerator.SkipFontOverride = False
        Me.lblGeneralNumerator.SkipForeColorOverride = False
        Me.lblGeneralNumerator.TabIndex = 259
        Me.lblGeneralNumerator.Text = "General Numerator"
        Me.lblGeneralNumerator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGeneralDenominator
        '
        Me.lblGeneralDenominator.AutoSize = True
        Me.lblGeneralDenominator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblGeneralDenominator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGeneralDenominator.Location = New System.Drawing.Point(338, 319)
        Me.lblGeneralDenominator.Name = "lblGeneralDenominator"
        Me.lblGeneralDenominator.Size = New System.Drawing.Size(107, 13)
        Me.lblGeneralDenominator.SkipBackColorOverride = False
        Me.lblGeneralDenominator.SkipFontOverride = False
        Me.lblGeneralDenominator.SkipForeColorOverride = False
        Me.lblGeneralDenominator.TabIndex = 260
        Me.lblGeneralDenominator.Text = "General Denominator"
        Me.lblGeneralDenominator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBINXGeneralDenominator
        '
        Me.txtBINXGeneralDenominator.BackColor = System.Drawing.Color.White
        Me.txtBINXGeneralDenominator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXGeneralDenominator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXGeneralDenominator.Location = New System.Drawing.Point(456, 316)
        Me.txtBINXGeneralDenominator.Name = "txtBINXGeneralDenominator"
        Me.txtBINXGeneralDenominator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXGeneralDenominator.TabIndex = 262
        '
        'txtBINXPriceDenominator
        '
        Me.txtBINXPriceDenominator.BackColor = System.Drawing.Color.White
        Me.txtBINXPriceDenominator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXPriceDenominator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXPriceDenominator.Location = New System.Drawing.Point(456, 228)
        Me.txtBINXPriceDenominator.Name = "txtBINXPriceDenominator"
        Me.txtBINXPriceDenominator.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXPriceDenominator.TabIndex = 262
        '
        'lblPriceDenominator
        '
        Me.lblPriceDenominator.AutoSize = True
        Me.lblPriceDenominator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPriceDenominator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPriceDenominator.Location = New System.Drawing.Point(337, 232)
        Me.lblPriceDenominator.Name = "lblPriceDenominator"
        Me.lblPriceDenominator.Size = New System.Drawing.Size(94, 13)
        Me.lblPriceDenominator.SkipBackColorOverride = False
        Me.lblPriceDenominator.SkipFontOverride = False
        Me.lblPriceDenominator.SkipForeColorOverride = False
        Me.lblPriceDenominator.TabIndex = 260
        Me.lblPriceDenominator.Text = "Price Denominator"
        Me.lblPriceDenominator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBINXInstrumentId
        '
        Me.txtBINXInstrumentId.BackColor = System.Drawing.Color.White
        Me.txtBINXInstrumentId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXInstrumentId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXInstrumentId.Location = New System.Drawing.Point(136, 140)
        Me.txtBINXInstrumentId.Name = "txtBINXInstrumentId"
        Me.txtBINXInstrumentId.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXInstrumentId.TabIndex = 200
        '
        'lblInstrumentId
        '
        Me.lblInstrumentId.AutoSize = True
        Me.lblInstrumentId.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInstrumentId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInstrumentId.Location = New System.Drawing.Point(16, 140)
        Me.lblInstrumentId.Name = "lblInstrumentId"
        Me.lblInstrumentId.Size = New System.Drawing.Size(75, 13)
        Me.lblInstrumentId.SkipBackColorOverride = False
        Me.lblInstrumentId.SkipFontOverride = False
        Me.lblInstrumentId.SkipForeColorOverride = False
        Me.lblInstrumentId.TabIndex = 199
        Me.lblInstrumentId.Text = "* Instrument Id"
        '
        'pnlFindContract
        '
        Me.pnlFindContract.Controls.Add(Me.lstContract)
        Me.pnlFindContract.Controls.Add(Me.splContract2)
        Me.pnlFindContract.Controls.Add(Me.pnlFind)
        Me.pnlFindContract.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlFindContract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlFindContract.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlFindContract.Location = New System.Drawing.Point(0, 0)
        Me.pnlFindContract.Name = "pnlFindContract"
        Me.pnlFindContract.Size = New System.Drawing.Size(245, 553)
        Me.pnlFindContract.SkipBackColorOverride = True
        Me.pnlFindContract.SkipForeColorOverride = False
        Me.pnlFindContract.TabIndex = 7
        '
        'lstContract
        '
        Me.lstContract.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstContract.FullRowSelect = True
        Me.lstContract.HideSelection = False
        Me.lstContract.Location = New System.Drawing.Point(0, 0)
        Me.lstContract.MultiSelect = False
        Me.lstContract.Name = "lstContract"
        Me.lstContract.Size = New System.Drawing.Size(245, 354)
        Me.lstContract.TabIndex = 4
        Me.lstContract.UseCompatibleStateImageBehavior = False
        Me.lstContract.View = System.Windows.Forms.View.Details
        '
        'splContract2
        '
        Me.splContract2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splContract2.Location = New System.Drawing.Point(0, 354)
        Me.splContract2.Name = "splContract2"
        Me.splContract2.Size = New System.Drawing.Size(245, 7)
        Me.splContract2.TabIndex = 2
        Me.splContract2.TabStop = False
        '
        'pnlFind
        '
        Me.pnlFind.AutoScroll = True
        Me.pnlFind.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFind.Controls.Add(Me.txtToken)
        Me.pnlFind.Controls.Add(Me.txtOptionType)
        Me.pnlFind.Controls.Add(Me.lblInstrument)
        Me.pnlFind.Controls.Add(Me.lblSymbol)
        Me.pnlFind.Controls.Add(Me.ctlExpiryDate)
        Me.pnlFind.Controls.Add(Me.btnClearAll)
        Me.pnlFind.Controls.Add(Me.btnGetSelectedContract)
        Me.pnlFind.Controls.Add(Me.lblExpiryDate)
        Me.pnlFind.Controls.Add(Me.btnFind)
        Me.pnlFind.Controls.Add(Me.txtSymbol)
        Me.pnlFind.Controls.Add(Me.txtInstrumentName)
        Me.pnlFind.Controls.Add(Me.lblOptionType)
        Me.pnlFind.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlFind.Location = New System.Drawing.Point(0, 361)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Size = New System.Drawing.Size(245, 192)
        Me.pnlFind.SkipBackColorOverride = False
        Me.pnlFind.SkipForeColorOverride = False
        Me.pnlFind.TabIndex = 1
        '
        'txtToken
        '
        Me.txtToken.BackColor = System.Drawing.Color.White
        Me.txtToken.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtToken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtToken.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtToken.Location = New System.Drawing.Point(72, 151)
        Me.txtToken.Name = "txtToken"
        Me.txtToken.Size = New System.Drawing.Size(64, 20)
        Me.txtToken.TabIndex = 15
        Me.txtToken.Visible = False
        '
        'txtOptionType
        '
        Me.txtOptionType.BackColor = System.Drawing.Color.White
        Me.txtOptionType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOptionType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtOptionType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtOptionType.Location = New System.Drawing.Point(88, 80)
        Me.txtOptionType.Name = "txtOptionType"
        Me.txtOptionType.Size = New System.Drawing.Size(125, 20)
        Me.txtOptionType.TabIndex = 13
        '
        'lblInstrument
        '
        Me.lblInstrument.AutoSize = True
        Me.lblInstrument.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInstrument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblInstrument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInstrument.Location = New System.Drawing.Point(8, 32)
        Me.lblInstrument.Name = "lblInstrument"
        Me.lblInstrument.Size = New System.Drawing.Size(55, 13)
        Me.lblInstrument.SkipBackColorOverride = False
        Me.lblInstrument.SkipFontOverride = False
        Me.lblInstrument.SkipForeColorOverride = False
        Me.lblInstrument.TabIndex = 12
        Me.lblInstrument.Text = "Inst Name"
        Me.lblInstrument.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSymbol
        '
        Me.lblSymbol.AutoSize = True
        Me.lblSymbol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSymbol.Location = New System.Drawing.Point(8, 8)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(75, 13)
        Me.lblSymbol.SkipBackColorOverride = False
        Me.lblSymbol.SkipFontOverride = False
        Me.lblSymbol.SkipForeColorOverride = False
        Me.lblSymbol.TabIndex = 11
        Me.lblSymbol.Text = "Contract Code"
        Me.lblSymbol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctlExpiryDate
        '
        Me.ctlExpiryDate.CurrentDate = New Date(0)
        Me.ctlExpiryDate.ExpiryDate = ""
        Me.ctlExpiryDate.ExpiryDates = Nothing
        Me.ctlExpiryDate.Format = Nothing
        Me.ctlExpiryDate.IsBlankExpiryAllow = False
        Me.ctlExpiryDate.Location = New System.Drawing.Point(88, 56)
        Me.ctlExpiryDate.Name = "ctlExpiryDate"
        Me.ctlExpiryDate.SelectFirstExpiryDate = False
        Me.ctlExpiryDate.Size = New System.Drawing.Size(125, 24)
        Me.ctlExpiryDate.TabIndex = 8
        '
        'btnClearAll
        '
        Me.btnClearAll.ChangeBackGroundImageAtRunTime = False
        Me.btnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClearAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.Location = New System.Drawing.Point(124, 112)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.OverrideForeColor = False
        Me.btnClearAll.Size = New System.Drawing.Size(68, 19)
        Me.btnClearAll.TabIndex = 7
        Me.btnClearAll.Text = "&Clear All"
        '
        'btnGetSelectedContract
        '
        Me.btnGetSelectedContract.ChangeBackGroundImageAtRunTime = False
        Me.btnGetSelectedContract.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnGetSelectedContract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnGetSelectedContract.Location = New System.Drawing.Point(52, 135)
        Me.btnGetSelectedContract.Name = "btnGetSelectedContract"
        Me.btnGetSelectedContract.OverrideForeColor = False
        Me.btnGetSelectedContract.Size = New System.Drawing.Size(141, 18)
        Me.btnGetSelectedContract.TabIndex = 6
        Me.btnGetSelectedContract.Text = "&Get Selected Contract"
        '
        'lblExpiryDate
        '
        Me.lblExpiryDate.AutoSize = True
        Me.lblExpiryDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblExpiryDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblExpiryDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExpiryDate.Location = New System.Drawing.Point(8, 57)
        Me.lblExpiryDate.Name = "lblExpiryDate"
        Me.lblExpiryDate.Size = New System.Drawing.Size(51, 13)
        Me.lblExpiryDate.SkipBackColorOverride = False
        Me.lblExpiryDate.SkipFontOverride = False
        Me.lblExpiryDate.SkipForeColorOverride = False
        Me.lblExpiryDate.TabIndex = 5
        Me.lblExpiryDate.Text = "Exp Date"
        Me.lblExpiryDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFind
        '
        Me.btnFind.ChangeBackGroundImageAtRunTime = False
        Me.btnFind.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFind.Location = New System.Drawing.Point(52, 112)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.OverrideForeColor = False
        Me.btnFind.Size = New System.Drawing.Size(68, 19)
        Me.btnFind.TabIndex = 2
        Me.btnFind.Text = "&Find"
        '
        'txtSymbol
        '
        Me.txtSymbol.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtSymbol.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.txtSymbol.BackColor = System.Drawing.Color.White
        Me.txtSymbol.Choices = New String(-1) {}
        Me.txtSymbol.ChoiceswithBlank = New String(-1) {}
        Me.txtSymbol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSymbol.IS_ReadOnly = False
        Me.txtSymbol.Items.AddRange(New Object() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})
        Me.txtSymbol.Location = New System.Drawing.Point(88, 6)
        Me.txtSymbol.Name = "txtSymbol"
        Me.txtSymbol.Size = New System.Drawing.Size(125, 21)
        Me.txtSymbol.TabIndex = 0
        '
        'txtInstrumentName
        '
        Me.txtInstrumentName.BackColor = System.Drawing.Color.White
        Me.txtInstrumentName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInstrumentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtInstrumentName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtInstrumentName.Location = New System.Drawing.Point(88, 32)
        Me.txtInstrumentName.Name = "txtInstrumentName"
        Me.txtInstrumentName.Size = New System.Drawing.Size(125, 20)
        Me.txtInstrumentName.TabIndex = 1
        '
        'lblOptionType
        '
        Me.lblOptionType.AutoSize = True
        Me.lblOptionType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblOptionType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblOptionType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOptionType.Location = New System.Drawing.Point(8, 80)
        Me.lblOptionType.Name = "lblOptionType"
        Me.lblOptionType.Size = New System.Drawing.Size(51, 13)
        Me.lblOptionType.SkipBackColorOverride = False
        Me.lblOptionType.SkipFontOverride = False
        Me.lblOptionType.SkipForeColorOverride = False
        Me.lblOptionType.TabIndex = 14
        Me.lblOptionType.Text = "Opt Type"
        Me.lblOptionType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlAllControls
        '
        Me.pnlAllControls.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAllControls.Controls.Add(Me.tabContract)
        Me.pnlAllControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAllControls.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlAllControls.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlAllControls.Location = New System.Drawing.Point(245, 0)
        Me.pnlAllControls.Name = "pnlAllControls"
        Me.pnlAllControls.Size = New System.Drawing.Size(635, 553)
        Me.pnlAllControls.SkipBackColorOverride = False
        Me.pnlAllControls.SkipForeColorOverride = False
        Me.pnlAllControls.TabIndex = 264
        '
        'lblBINXDeliveryWeight
        '
        Me.lblBINXDeliveryWeight.AutoSize = True
        Me.lblBINXDeliveryWeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXDeliveryWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXDeliveryWeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXDeliveryWeight.Location = New System.Drawing.Point(360, 52)
        Me.lblBINXDeliveryWeight.Name = "lblBINXDeliveryWeight"
        Me.lblBINXDeliveryWeight.Size = New System.Drawing.Size(79, 13)
        Me.lblBINXDeliveryWeight.SkipBackColorOverride = False
        Me.lblBINXDeliveryWeight.SkipFontOverride = False
        Me.lblBINXDeliveryWeight.SkipForeColorOverride = False
        Me.lblBINXDeliveryWeight.TabIndex = 282
        Me.lblBINXDeliveryWeight.Text = "DeliveryWeight"
        Me.lblBINXDeliveryWeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBINXDeliveryUnit
        '
        Me.lblBINXDeliveryUnit.AutoSize = True
        Me.lblBINXDeliveryUnit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBINXDeliveryUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBINXDeliveryUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBINXDeliveryUnit.Location = New System.Drawing.Point(360, 80)
        Me.lblBINXDeliveryUnit.Name = "lblBINXDeliveryUnit"
        Me.lblBINXDeliveryUnit.Size = New System.Drawing.Size(64, 13)
        Me.lblBINXDeliveryUnit.SkipBackColorOverride = False
        Me.lblBINXDeliveryUnit.SkipFontOverride = False
        Me.lblBINXDeliveryUnit.SkipForeColorOverride = False
        Me.lblBINXDeliveryUnit.TabIndex = 283
        Me.lblBINXDeliveryUnit.Text = "DeliveryUnit"
        Me.lblBINXDeliveryUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBINXDeliveryWeight
        '
        Me.txtBINXDeliveryWeight.BackColor = System.Drawing.Color.White
        Me.txtBINXDeliveryWeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXDeliveryWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXDeliveryWeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXDeliveryWeight.Location = New System.Drawing.Point(451, 50)
        Me.txtBINXDeliveryWeight.Name = "txtBINXDeliveryWeight"
        Me.txtBINXDeliveryWeight.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXDeliveryWeight.TabIndex = 284
        '
        'txtBINXDeliveryUnit
        '
        Me.txtBINXDeliveryUnit.BackColor = System.Drawing.Color.White
        Me.txtBINXDeliveryUnit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBINXDeliveryUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBINXDeliveryUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtBINXDeliveryUnit.Location = New System.Drawing.Point(451, 78)
        Me.txtBINXDeliveryUnit.Name = "txtBINXDeliveryUnit"
        Me.txtBINXDeliveryUnit.Size = New System.Drawing.Size(125, 20)
        Me.txtBINXDeliveryUnit.TabIndex = 285
        '
        'frmContractAFX
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(880, 575)
        Me.Controls.Add(Me.pnlAllControls)
        Me.Controls.Add(Me.pnlFindContract)
        Me.IS_DockObjReq = True
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(888, 584)
        Me.MyText = "IIBX Contract"
        Me.Name = "frmContractAFX"
        Me.Text = "IIBX Contract"
        Me.Controls.SetChildIndex(Me.pnlFindContract, 0)
        Me.Controls.SetChildIndex(Me.pnlAllControls, 0)
        Me.tabContract.ResumeLayout(False)
        Me.tapAFXContract.ResumeLayout(False)
        Me.tapAFXContract.PerformLayout()
        Me.pnlFindContract.ResumeLayout(False)
        Me.pnlFind.ResumeLayout(False)
        Me.pnlFind.PerformLayout()
        Me.pnlAllControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
