Partial Class BuySellCashControl
    Inherits OrderEntry.BuySellControlBase

    Friend WithEvents pnlImmediateOrCancel As GUI.cmpPanel
    Friend WithEvents chkImmediateOrCancel As GUI.cmpCheckbox
    Friend WithEvents pnlBookType As GUI.cmpPanel
    Friend WithEvents cboBookType As GUI.cmpCombobox
    Friend WithEvents pnlSegment As System.Windows.Forms.Panel
    Friend WithEvents CmbSegment As GUI.cmpCombobox
    Friend WithEvents lblSegment As GUI.cmpLabel
    Friend WithEvents txtDisclosedVolume As System.Windows.Forms.TextBox
    Friend WithEvents txtTriggerPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtVolume As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveModifiedOrder As System.Windows.Forms.Button
    Friend WithEvents pnlISSOR As GUI.cmpPanel
    Friend WithEvents chkIsSOR As GUI.cmpCheckbox
    Friend WithEvents pnlBlockDeal As GUI.cmpPanel
    Friend WithEvents ChkBlockDeal As GUI.cmpCheckbox
    Friend WithEvents pnlDMA_Brokers As GUI.cmpPanel
    Friend WithEvents cboDMABrokers As GUI.cmpCombobox
    Friend WithEvents lblDMABrokers As GUI.cmpLabel
    Friend WithEvents txtSymbolNse As GUI.AutoCompleteTextBox
    Friend WithEvents btnSaveOrder As System.Windows.Forms.Button

End Class
