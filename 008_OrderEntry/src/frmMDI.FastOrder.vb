''' <summary>
''' The fast order entry panel, opened from the main window for an order (PlaceOrder): Orders, Fast
''' Buy or Fast Sell, for the selected row of the active market watch. The failed replies it reports
''' (OrderSent) show in the broadcast line.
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

    ''' <summary>The fast order panel for the selected row of the active market watch, at the row's price.</summary>
    Private Sub OpenFastOrderFromMarketWatch(ByVal pstrBuySell As String)
        If gfrmActiveMarketWatch Is Nothing OrElse gfrmActiveMarketWatch.IsDisposed Then Exit Sub
        Dim lobjOrder As OrderInfo = GetMarketWatchOrder(gfrmActiveMarketWatch, pstrBuySell)
        If lobjOrder Is Nothing Then Exit Sub
        lobjOrder.BuySellIndicator = pstrBuySell
        lobjOrder.Mode = BuySellCashControl.MODES.Add
        OpenFastOrderEntryPanel(lobjOrder)
    End Sub

    Private Sub mfrmFastOrderEntryPanel_OrderSent(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String) Handles mfrmFastOrderEntryPanel.OrderSent
        OrderSentShowBroadCastMsg(pstrMessage, pstrBuySellIndicator)
    End Sub

End Class
