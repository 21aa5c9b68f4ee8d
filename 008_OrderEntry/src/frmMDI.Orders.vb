Imports Utilities
Imports Utilities.UtilitiesHelper
''' <summary>
''' Order entry from the main window: the Orders menu (Buy F1, Sell F2 for equity; Shift+F1,
''' Shift+F2 for derivatives) opens the floating order window with a ticket in which the contract is
''' chosen.
''' </summary>
Partial Public Class frmMDI

    Private mfrmFloatingOrder As frmFloatingOrder

    Private Sub AddOrdersMenu(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim lmnuOrders As New ToolStripMenuItem("&Orders")
        lmnuOrders.DropDownItems.Add(New ToolStripMenuItem("&Buy", Nothing, Sub() OpenOrderWindow(New CashOrderInfo() With {.Market = Constants.General.MKT_EQUITY}, Constants.General.BUY)))
        lmnuOrders.DropDownItems.Add(New ToolStripMenuItem("&Sell", Nothing, Sub() OpenOrderWindow(New CashOrderInfo() With {.Market = Constants.General.MKT_EQUITY}, Constants.General.SELL)))
        lmnuOrders.DropDownItems.Add(New ToolStripMenuItem("&Derivatives Buy", Nothing, Sub() OpenOrderWindow(NewDerivativesOrder(), Constants.General.BUY)))
        lmnuOrders.DropDownItems.Add(New ToolStripMenuItem("D&erivatives Sell", Nothing, Sub() OpenOrderWindow(NewDerivativesOrder(), Constants.General.SELL)))
        lmnuOrders.DropDownItems.Add(New ToolStripMenuItem("&Fast Buy", Nothing, Sub() OpenFastOrderFromMarketWatch(Constants.General.BUY)))
        lmnuOrders.DropDownItems.Add(New ToolStripMenuItem("Fast Se&ll", Nothing, Sub() OpenFastOrderFromMarketWatch(Constants.General.SELL)))
        ' The keys are set on the items: Mono's constructor that takes them drops them.
        Dim larrKeys() As Keys = {Keys.F1, Keys.F2, Keys.Shift Or Keys.F1, Keys.Shift Or Keys.F2}
        For lintItem As Integer = 0 To larrKeys.Length - 1
            DirectCast(lmnuOrders.DropDownItems(lintItem), ToolStripMenuItem).ShortcutKeys = larrKeys(lintItem)
        Next
        mnuMain.Items.Add(lmnuOrders)
    End Sub

    ''' <summary>
    ''' A new derivatives order on the default exchange when the tickets always use it, else on the
    ''' first exchange the user trades in the derivative market, by the name the tickets' exchange box
    ''' gives it (filling the box names exchange 1 IIBX). The ticket lists the contracts of the
    ''' exchange the order names.
    ''' </summary>
    Private Function NewDerivativesOrder() As DerivativesOrderInfo
        Dim lobjOrder As New DerivativesOrderInfo()
        gobjUtilityEMS.FillExchangeCombo(New ComboBox(), False)
        Dim lstrExchanges() As String = gobjUtilityEMS.GetValidExchanges(CInt(Constants.General.MKT_DERIVATIVE_VALUE))
        If lstrExchanges.Length > 0 Then lobjOrder.Exchange = lstrExchanges(0)
        If BuySellFuturesControl.ALWAYS_USE_DEFAULT_EXCHANGE AndAlso BuySellFuturesControl.DEFAULT_EXCHANGE.Length > 0 Then lobjOrder.Exchange = BuySellFuturesControl.DEFAULT_EXCHANGE
        lobjOrder.Market = Constants.General.MKT_DERIVATIVE
        Return lobjOrder
    End Function

    ' The floating order and scrip add windows only hide when closed; where they were left is saved as the main window closes.
    Private Sub frmMDI_FormClosedOrders(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If mfrmFloatingOrder IsNot Nothing Then mfrmFloatingOrder.SaveWinSizenLoc()
        If mfrmScripAdd IsNot Nothing Then mfrmScripAdd.saveSizeNLocation()
    End Sub

    ''' <summary>Shows the floating order window with a new order of the given side.</summary>
    Public Function OpenOrderWindow(ByVal pobjOrder As OrderInfo, ByVal pstrBuySellIndicator As String) As frmFloatingOrder
        If mfrmFloatingOrder Is Nothing OrElse mfrmFloatingOrder.IsDisposed Then
            mfrmFloatingOrder = New frmFloatingOrder()
            mfrmFloatingOrder.SetMaxScreenBounds = Me.ClientSize.Width
            mfrmFloatingOrder.Owner = Me
        End If
        pobjOrder.BuySellIndicator = pstrBuySellIndicator
        mfrmFloatingOrder.Addorder(New ArrayList() From {pobjOrder})
        Return mfrmFloatingOrder
    End Function

    ''' <summary>
    ''' The orders for a script key (id^exchange^market) of the contract master: one order (a cash
    ''' order for a security, a derivatives order for a contract), a sell when pintOrderCount is 2,
    ''' else a buy.
    ''' </summary>
    Public Function GetCurrentlySelectedScript(ByVal pstrKey As String, ByVal pintOrderCount As Integer, ByVal pintLegId As Integer, ByVal pblnBulk As Boolean, ByVal pstrMWKey As String, ByVal pblnFromMW As Boolean) As ArrayList
        Dim lstrKey() As String = pstrKey.Split("^"c)
        Dim lobjScript As SecurityBase = TryCast(gobjUtilityScript.GetScript(CInt(lstrKey(1)), CLng(lstrKey(0)), CInt(lstrKey(2))), SecurityBase)
        If lobjScript Is Nothing Then Return Nothing
        Dim lobjContract As ContractBase = TryCast(lobjScript, ContractBase)
        Dim lobjOrder As OrderInfo
        If lobjContract Is Nothing Then
            Dim lobjCashOrder As New CashOrderInfo()
            lobjCashOrder.SecurityInfo = lobjScript
            lobjCashOrder.Symbol = lobjScript.Symbol
            lobjCashOrder.Series = lobjScript.Series
            lobjOrder = lobjCashOrder
        Else
            Dim lobjDerivativesOrder As New DerivativesOrderInfo()
            lobjDerivativesOrder.ContractInfo = lobjContract
            lobjDerivativesOrder.InstrumentName = lobjContract.InstrumentName
            lobjDerivativesOrder.Symbol = lobjContract.Symbol
            lobjDerivativesOrder.ExpiryDate = lobjContract.DisplayExpiryDate
            lobjDerivativesOrder.StrikePrice = If(lobjContract.StrikePrice = 0, "-1", lobjContract.DisplayStrikePrice.ToString())
            lobjDerivativesOrder.OptionType = lobjContract.OptionType
            lobjOrder = lobjDerivativesOrder
        End If
        lobjOrder.Exchange = lstrKey(1)
        lobjOrder.Market = lstrKey(2)
        lobjOrder.Token = lobjScript.Token
        lobjOrder.BuySellIndicator = If(pintOrderCount = 2, Constants.General.SELL, Constants.General.BUY)
        Return New ArrayList() From {lobjOrder}
    End Function

    ''' <summary>The last traded price of a script in rupees (LDB's price cache holds it times 10000), 0 when none has come.</summary>
    Public Function getLTPForProtectionPercn(ByVal pstrToken As String, ByVal pstrExchange As String, ByVal pstrMarket As String, ByVal pstrLegId As String) As Double
        Dim lstrKey As String = pstrToken & "-" & gobjUtilityEMS.GetExchangeId(pstrExchange) & "-" & gobjUtilityEMS.GetMarketId(pstrMarket, "")
        If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(lstrKey) Then Return CDbl(LDB.CurrentMarketByPrice.mobjLTPDataHash(lstrKey).LTP) / 10000
        Return 0
    End Function

End Class
