Partial Class frmContractAFX
    Inherits GUI.cmpForm

    Friend WithEvents txtBINXGeneralDenominator As GUI.cmpTextbox

    Friend WithEvents txtBINXPriceDenominator As GUI.cmpTextbox
    Friend WithEvents txtBINXPriceNumerator As GUI.cmpTextbox

    Friend WithEvents lblPriceNumerator As GUI.cmpLabel
    Friend WithEvents lblPriceDenominator As GUI.cmpLabel

    Friend WithEvents txtBINXDeliveryUnit As GUI.cmpTextbox

    Friend WithEvents txtBINXDeliveryWeight As GUI.cmpTextbox
    Friend WithEvents lblBINXDeliveryUnit As GUI.cmpLabel

    Friend WithEvents lblBINXDeliveryWeight As GUI.cmpLabel

    Friend WithEvents pnlAllControls As GUI.cmpPanel

End Class
