''' <summary>
''' The main window's part for the screens around the market watch: the scrip add screen, which adds
''' a row to the active watch; the multi-leg order window, whose legs take their touchline from the
''' feed's line 60; and Buy and Sell on a watch's row, which open the ticket for that row's contract
''' at its price.
''' </summary>
Partial Class frmMDI

    Private WithEvents mnuScripAdd As ToolStripMenuItem
    Private WithEvents mnuMultiLegOrder As ToolStripMenuItem
    Private mfrmScripAdd As frmScripAdd
    Private WithEvents mfrmMultilegOrderEntryPanel As frmMultilegOrderEntryPanel

    ''' <summary>
    ''' The scrip add screen for the active market watch, with its legs' names, exchanges and markets.
    ''' </summary>
    Public Function OpenScripAdd() As frmScripAdd
        If gfrmActiveMarketWatch Is Nothing OrElse gfrmActiveMarketWatch.IsDisposed OrElse gfrmActiveMarketWatch.Helper Is Nothing Then Return Nothing
        If mfrmScripAdd Is Nothing Then mfrmScripAdd = New frmScripAdd()
        Dim lobjHelper As MultiLegMW.MarketWatchHelper = gfrmActiveMarketWatch.Helper
        mfrmScripAdd.setActiveMW = gfrmActiveMarketWatch
        mfrmScripAdd.setInitialInfo(CShort(lobjHelper.NoOfLegs), lobjHelper.Exchanges, lobjHelper.Markets, lobjHelper.LegNames, CLng(lobjHelper.ID))
        mfrmScripAdd.Show()
        mfrmScripAdd.AddScript("")
        Return mfrmScripAdd
    End Function

    Private Sub mnuScripAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuScripAdd.Click
        OpenScripAdd()
    End Sub

    Public Function OpenMultiLegOrderEntry() As frmMultilegOrderEntryPanel
        If mfrmMultilegOrderEntryPanel Is Nothing Then mfrmMultilegOrderEntryPanel = New frmMultilegOrderEntryPanel()
        mfrmMultilegOrderEntryPanel.Show()
        Return mfrmMultilegOrderEntryPanel
    End Function

    Private Sub mnuMultiLegOrder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMultiLegOrder.Click
        OpenMultiLegOrderEntry()
    End Sub

    Private Sub mfrmMultilegOrderEntryPanel_OrderSent(ByVal pstrReason As String, ByVal pintBuySellIndicator As String) Handles mfrmMultilegOrderEntryPanel.OrderSent
        OrderSentShowBroadCastMsg(pstrReason, pintBuySellIndicator)
    End Sub

    ''' <summary>
    ''' On the reading thread: a line 60 of a leg of the multi-leg order window gives that leg its
    ''' touchline, "best buy price|best sell price" (fields 16 and 31), keyed token^exchange^market.
    ''' </summary>
    Private Sub OnTouchLineLine(ByVal pstrLine As String)
        If Not pstrLine.StartsWith("60|") OrElse Not IsHandleCreated OrElse mfrmMultilegOrderEntryPanel Is Nothing Then Exit Sub
        Dim larrFields() As String = pstrLine.Split("|"c)
        If larrFields.Length < 32 Then Exit Sub
        BeginInvoke(New Action(Sub() mfrmMultilegOrderEntryPanel.UpdateTochLine(larrFields(16) & "|" & larrFields(31), larrFields(4) & "^" & larrFields(2) & "^" & larrFields(3))))
    End Sub

    ''' <summary>
    ''' Buy or Sell on a market watch's row: the ticket for the contract of the selected cell's leg
    ''' (leg 0 on a formula column) at the row's price for that side.
    ''' </summary>
    Private Sub OpenMarketWatchOrder(ByVal sender As frmMultiLegMW, ByVal pstrBuySell As String)
        Dim lobjOrder As OrderInfo = GetMarketWatchOrder(sender, pstrBuySell)
        If lobjOrder IsNot Nothing Then OpenOrderWindow(lobjOrder, pstrBuySell)
    End Sub

    ''' <summary>The order for the selected cell's leg of a watch's row, at the row's price for that side.</summary>
    Private Function GetMarketWatchOrder(ByVal sender As frmMultiLegMW, ByVal pstrBuySell As String) As OrderInfo
        Dim lctlGrid As MultiLegMW.MultiLegMW = sender.MarketWatchControl
        If lctlGrid.CurRow < 0 OrElse lctlGrid.CurRow >= lctlGrid.MaxRow Then Return Nothing
        Dim lintLeg As Integer = 0
        If lctlGrid.CurCol < lctlGrid.MaxCol AndAlso lctlGrid.MW_Columns_Array(lctlGrid.CurCol).FormulaText.Trim = "" Then lintLeg = lctlGrid.MW_Columns_Array(lctlGrid.CurCol).LegID
        Dim lstrKey As String = lctlGrid.GetKeys(lctlGrid.CurRow, lintLeg)
        Dim lintSide As Integer = If(pstrBuySell = Constants.General.SELL, 2, 1)
        Dim lobjOrders As ArrayList = GetCurrentlySelectedScript(lstrKey, lintSide, lintLeg, False, lstrKey, True)
        If lobjOrders Is Nothing OrElse lobjOrders.Count = 0 Then Return Nothing
        gfrmActiveMarketWatch = sender
        Dim lobjOrder As OrderInfo = CType(lobjOrders(0), OrderInfo)
        lobjOrder.Price = GetCurrentlySelectedScriptPrice(lstrKey, lintSide)
        Return lobjOrder
    End Function

End Class
