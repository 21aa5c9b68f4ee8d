''' <summary>
''' What the host of the order tickets (BuySellControl) asks of each ticket, cash or derivatives:
''' validate and save the order, and pass the client id and quantity between the legs of an
''' arbitrage order.
''' </summary>
Public Interface IBuySellControl
    Event BackOfficeIdChanged(ByVal sender As IBuySellControl, ByVal pstrBackOfficeId As String)
    Event QuantityChanged(ByVal sender As IBuySellControl, ByVal pstrQuantity As String)
    Function ValidateOrder() As Boolean
    Function SaveOrder() As Boolean
    Function ValidateArbitrageOrder() As Boolean
    Sub ReceiveBackOfficeIdChange(ByVal pstrBackOfficeId As String)
    Sub ReceiveQuantityChange(ByVal pstrQuantity As String)
End Interface
