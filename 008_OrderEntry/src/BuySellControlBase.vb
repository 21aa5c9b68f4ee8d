''' <summary>
''' Base of the order tickets (cash and derivatives) that BuySellControl hosts.
''' </summary>
Public Class BuySellControlBase
    Inherits GUI.cmpUserControl

    ' The key pressed to save the leg of an arbitrage order.
    Public Event SaveArbitrageOrder(ByVal KeyPressed As Keys)
    ' The order's values, returned instead of sending the order (bulk orders).
    Public Event ReturnOrderValues(ByVal pstrValues As String())
    ' Focus goes back to the order book after a modification.
    Public Event SetFocusToOrderBook()
End Class
