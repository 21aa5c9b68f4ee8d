''' <summary>
''' The fast order entry panel, opened from the main window for an order (PlaceOrder); the failed
''' replies it reports (OrderSent) show in the broadcast line.
''' </summary>
Partial Public Class frmMDI

    Private WithEvents mfrmFastOrderEntryPanel As frmFastOrderEntryPanel

    ''' <summary>Shows the one fast order panel with the order: a CashOrderInfo or a DerivativesOrderInfo.</summary>
    Public Function OpenFastOrderEntryPanel(ByVal pobjOrder As OrderInfo) As frmFastOrderEntryPanel
        If mfrmFastOrderEntryPanel Is Nothing OrElse mfrmFastOrderEntryPanel.IsDisposed Then
            mfrmFastOrderEntryPanel = New frmFastOrderEntryPanel()
            mfrmFastOrderEntryPanel.Owner = Me
            mfrmFastOrderEntryPanel.InitializeBackOfficeIDControl()
        End If
        mfrmFastOrderEntryPanel.Show()
        If TypeOf pobjOrder Is CashOrderInfo Then
            mfrmFastOrderEntryPanel.PlaceOrder(DirectCast(pobjOrder, CashOrderInfo))
        Else
            mfrmFastOrderEntryPanel.PlaceOrder(DirectCast(pobjOrder, DerivativesOrderInfo))
        End If
        Return mfrmFastOrderEntryPanel
    End Function

    Private Sub mfrmFastOrderEntryPanel_OrderSent(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String) Handles mfrmFastOrderEntryPanel.OrderSent
        OrderSentShowBroadCastMsg(pstrMessage, pstrBuySellIndicator)
    End Sub

End Class
