Partial Module modMDI

    ''' <summary>
    ''' The market watch window last brought to the front; rows the scrip add screen validates go to it.
    ''' </summary>
    Public gfrmActiveMarketWatch As frmMultiLegMW

End Module
