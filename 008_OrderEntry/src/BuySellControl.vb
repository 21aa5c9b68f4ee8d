''' <summary>
''' Hosts the order tickets of the floating order window, one row per order: a cash ticket for a
''' CashOrderInfo, a derivatives ticket for any other order. OrderSent is raised once every ticket
''' has sent its order (a ticket hides itself then); the tickets' ForceFullOrderSent is passed on, and
''' the legs of an arbitrage order pass client id and quantity to each other.
''' </summary>
Public Class BuySellControl
    Inherits GUI.cmpUserControl

    Public Shared RETAIN_CLIENT As Boolean
    Public Shared ALWAYS_USE_DEFAULT_EXCHANGE As Boolean
    Public Shared DEFAULT_EXCHANGE As String

    Public Event OrderSent(ByVal pblnOrderSent As Boolean)
    Public Event ForceFullOrderSent(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)

    ''' <summary>
    ''' Each ticket is placed at ROW_HEIGHT times its index, so the third ticket (index 2) sits at y
    ''' = 176.
    ''' </summary>
    Private Const ROW_HEIGHT As Integer = 88
    ''' <summary>
    ''' mobjTickets and mobjOrders are filled and cleared together, so the same index in both refers
    ''' to the same order.
    ''' </summary>
    Private mobjTickets As New List(Of BuySellControlBase)
    Private mobjOrders As New OrderInfoCollection

    Public Property BusinessLogic As Utilities.BusinessLogic

    ''' <summary>
    ''' Returns an empty string when there are no tickets. Otherwise only the first ticket's key is
    ''' read, through a late-bound property.
    ''' </summary>
    Public Function CurrentKey() As String
        If mobjTickets.Count = 0 Then Return ""
        Return CallByName(mobjTickets(0), "CurrentKey", CallType.Get)
    End Function

    Public Function GetOrdersInfo() As OrderInfoCollection
        Return mobjOrders
    End Function

    ''' <summary>
    ''' Replaces all existing tickets. An empty list leaves the control with no tickets.
    ''' </summary>
    Public Sub AddOrder(ByVal pobjOrders As ArrayList)
        ClearTickets()
        For Each objOrder As OrderInfo In pobjOrders
            AddTicket(objOrder)
        Next
    End Sub

    Public Sub EditOrder(ByVal pobjOrderInfo As OrderInfo)
        ClearTickets()
        ' Editing shows exactly one ticket. It is switched to edit mode after AddTicket has loaded
        ' the order into it.
        AddTicket(pobjOrderInfo).ForcefullySetOrderModeToEdit()
    End Sub

    Public Sub SetFocusOnControl()
        If mobjTickets.Count > 0 Then CallByName(mobjTickets(0), "setFocusOnControl", CallType.Method)
    End Sub

    ''' <summary>
    ''' The ticket is sized, wired and added to Controls before AddOrder loads the order.
    ''' </summary>
    Private Function AddTicket(ByVal pobjOrder As OrderInfo) As Object
        Dim strError As String = ""
        Dim ctlTicket As BuySellControlBase
        If TypeOf pobjOrder Is CashOrderInfo Then
            ctlTicket = New BuySellCashControl
            AddHandler DirectCast(ctlTicket, BuySellCashControl).ForceFullOrderSent, AddressOf Ticket_ForceFullOrderSent
        Else
            ctlTicket = New BuySellFuturesControl
            AddHandler DirectCast(ctlTicket, BuySellFuturesControl).ForceFullOrderSent, AddressOf Ticket_ForceFullOrderSent
        End If
        ' BusinessLogic and AddOrder are reached late-bound because BuySellControlBase does not
        ' declare them.
        Dim objTicket As Object = ctlTicket
        objTicket.BusinessLogic = BusinessLogic
        ctlTicket.Location = New Point(0, ROW_HEIGHT * mobjTickets.Count)
        ctlTicket.Width = Me.Width
        AddHandler DirectCast(ctlTicket, IBuySellControl).BackOfficeIdChanged, AddressOf Ticket_BackOfficeIdChanged
        AddHandler DirectCast(ctlTicket, IBuySellControl).QuantityChanged, AddressOf Ticket_QuantityChanged
        mobjTickets.Add(ctlTicket)
        mobjOrders.Add(pobjOrder)
        Me.Controls.Add(ctlTicket)
        objTicket.AddOrder(pobjOrder, strError)
        ' This handler is attached last, so visibility changes during setup do not reach
        ' Ticket_VisibleChanged.
        AddHandler ctlTicket.VisibleChanged, AddressOf Ticket_VisibleChanged
        Return objTicket
    End Function

    Private Sub ClearTickets()
        For Each ctlTicket As BuySellControlBase In mobjTickets
            ' Detaching first means removing or disposing a ticket cannot raise OrderSent.
            RemoveHandler ctlTicket.VisibleChanged, AddressOf Ticket_VisibleChanged
            Me.Controls.Remove(ctlTicket)
            ctlTicket.Dispose()
        Next
        mobjTickets.Clear()
        mobjOrders.Clear()
    End Sub

    Private Sub Ticket_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' With two tickets, hiding the first does nothing, and hiding the second raises
        ' OrderSent(True).
        If mobjTickets.TrueForAll(Function(ctlTicket) Not ctlTicket.Visible) Then RaiseEvent OrderSent(True)
    End Sub

    Private Sub Ticket_ForceFullOrderSent(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)
        RaiseEvent ForceFullOrderSent(pstrMessage, pstrBuySellIndicator)
    End Sub

    Private Sub Ticket_BackOfficeIdChanged(ByVal sender As IBuySellControl, ByVal pstrBackOfficeId As String)
        ' Every ticket except the sender gets the new id, so a change is not applied back to its
        ' source.
        For Each objTicket As IBuySellControl In mobjTickets
            If objTicket IsNot sender Then objTicket.ReceiveBackOfficeIdChange(pstrBackOfficeId)
        Next
    End Sub

    Private Sub Ticket_QuantityChanged(ByVal sender As IBuySellControl, ByVal pstrQuantity As String)
        ' Quantity is relayed the same way, skipping the ticket that raised the change.
        For Each objTicket As IBuySellControl In mobjTickets
            If objTicket IsNot sender Then objTicket.ReceiveQuantityChange(pstrQuantity)
        Next
    End Sub
End Class
