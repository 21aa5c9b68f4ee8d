Imports System.Math
Imports v_Ticker

Imports Utilities.StringHandling
Imports InvalidOrderParameteres.OrderLimits
Imports InvalidOrderParameteres.SystemParameter
Imports AutoCreated.FrmCancelDateFIll
Imports Selnotor.BuySellControl
Imports System.Windows.Forms.Control


Partial Public Class BuySellCashControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every WithEvents control field is Nothing until InitializeComponent runs. Nothing may touch
    ''' the controls before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Designer components are released only on the explicit Dispose path, not during finalization.
    ''' The base Dispose runs either way, so base-class cleanup is never skipped.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Because these are WithEvents, assigning a different control to a field moves its Handles
    ''' bindings to the new control.
    ''' </summary>
    Friend WithEvents pnlProClient As GUI.cmpPanel
    Friend WithEvents chkProClient As GUI.cmpCheckbox
    Friend WithEvents pnlOrderRetentionStatus As GUI.cmpPanel
    Friend WithEvents cboOrderRetentionStatus As GUI.cmpCombobox
    Friend WithEvents pnlInstitutionalClient As GUI.cmpPanel
    Friend WithEvents cboInstitutionalClient As GUI.cmpCombobox
    Friend WithEvents pnlDisclosedQty As GUI.cmpPanel
    Friend WithEvents lblDisclosedQty As GUI.cmpLabel
    Friend WithEvents pnlTriggerPrice As GUI.cmpPanel
    Friend WithEvents lblTriggerPrice As GUI.cmpLabel
    Friend WithEvents pnlBackOfficeId As GUI.cmpPanel
    Friend WithEvents lblBackOfficeId As GUI.cmpLabel
    Friend WithEvents chkRetainClient As GUI.cmpCheckbox
    Friend WithEvents pnlParticipantCode As GUI.cmpPanel
    Friend WithEvents lblParticipantCode As GUI.cmpLabel
    Friend WithEvents txtParticipantCode As GUI.cmpTextbox
    Friend WithEvents pnlUserReason As GUI.cmpPanel
    Friend WithEvents lblUserReason As GUI.cmpLabel
    Friend WithEvents txtUserReason As GUI.cmpTextbox
    Friend WithEvents pnlDelivery As GUI.cmpPanel
    Friend WithEvents chkDelivery As GUI.cmpCheckbox
    Friend WithEvents lblPrice As GUI.cmpLabel
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents pnlPrice As GUI.cmpPanel
    Friend WithEvents lblQuantity As GUI.cmpLabel
    Friend WithEvents pnlQuantity As GUI.cmpPanel
    Friend WithEvents pnlExchange As GUI.cmpPanel
    Friend WithEvents lblExchange As GUI.cmpLabel
    Friend WithEvents pnlSymbolSeries As GUI.cmpPanel
    Friend WithEvents lblSymbol As GUI.cmpLabel
    Friend WithEvents txtSymbol As GUI.AutoCompleteTextBox
    Friend WithEvents txtSeries As GUI.cmpTextbox
    Friend WithEvents lblSeries As GUI.cmpLabel
    Friend WithEvents cboExchange As GUI.cmpCombobox
    Friend WithEvents ctlBackOfficeId As LoginBackOfficeIdControl.BackOffice
    Friend WithEvents lblConfirm As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As GUI.cmpPanel
    Friend WithEvents pnlTop As GUI.cmpPanel

#End Region


    'To know whether to retain backoffice id in the back office id control
    Private Shared lblnRetainClient As Boolean

    ''' <summary>
    ''' A Shared event keeps references to its handlers on the type rather than on an instance.
    ''' Subscribers stay reachable until they remove their handlers.
    ''' </summary>
    Public Shared Event IVRS_UserChanged As IVRS_UserChangedEventHandler

    'Default Order Type
    Public Shared DefaultProClient As Boolean
    ''' <summary>
    ''' This is Shared, so one value applies to every ticket instance.
    ''' </summary>
    Public Shared SpeculativeUser As Boolean = False
    Public Shared DefaultInstitutionalOrders As Boolean

    'window title of frmMDI
    Private mstrTitle As String = gstrMyTitle
    'User Id of current trader
    Private mlngUserId As Long
    'Business Logic Object
    Private mobjBusinessLogic As Utilities.BusinessLogic
    'OrderEntry Business logic object
    Private mobjOrderEntry As New CashOrderEntry
    'To Save old Order Details
    Private mobjOldOrderEntry As ChangedOrderDetails
    'Array to contain all the controls in order entry
    Private mobjControls(39) As Object

    Public Event SaveArbitrageOrder As SaveArbitrageOrderEventHandler

    'This controls whether at a time both the Symbols can be given
    Public Shared ALWAYS_USE_DEFAULT_EXCHANGE As Boolean

    'Set the Default Exchange as NSE or BSE
    Public Shared DEFAULT_EXCHANGE As String

    'CONTAINS SEGMENT VALUES
    Public Shared SEGMENT_VALUES As String

    'Raises an event to return the sock message to be sent to the server
    Public Event ReturnOrderValues As ReturnOrderValuesEventHandler

    'To contain symbol equity buy for functions
    Public Shared SymbolEquityNse() As String
    Public Shared SymbolEquityBse() As String

    'Contains the variable that stores responsetype and stkiid for AddOrdertoCollection
    Private mobjParameterNames(14) As String
    ''' <summary>
    ''' A bound of 14 gives 15 slots (0 to 14), the same as mobjParameterNames. Keep both bounds
    ''' equal.
    ''' </summary>
    Private mobjParameterValues(14) As String

    'Holds a reference to order detail of the midas order
    Private mobjOrderDetails As frmOrderDetails

    'Event to force sending of full orders,used in modify market
    Public Event ForceFullOrderSent As ForceFullOrderSentEventHandler

    'Set the focus to the current cell after canceling an order or placing the full order
    Public Event SetFocusToOrderBook As SetFocusToOrderBookEventHandler

    Private mstrCurrentKey As String
    Private mintToken As Integer

    ''' <summary>
    ''' This starts as False, so it stays False until loading code sets it.
    ''' </summary>
    Private mblnLoadingComplete As Boolean

    'To restrict the user for doble entering order
    Private mlbnOrderEntered As Boolean

    'FOR QUANTITY BASED RMS FOR SOR ORDERS,USED IN FRMGetOrders
    Public gblnIsSOROrder As Boolean

    'To Block the Double click
    Private mobjLastOrderTimeStamp As New System.Diagnostics.Stopwatch
    ''' <summary>
    ''' This is a private instance object, so no outside code can take the same lock.
    ''' </summary>
    Private mobjLockObject As New Object

    ''' <summary>
    ''' The event name and handler type are fixed by IBuySellControl. Changing either breaks the
    ''' Implements clause.
    ''' </summary>
    Public Event BackOfficeIdChanged As IBuySellControl.BackOfficeIdChangedEventHandler Implements IBuySellControl.BackOfficeIdChanged

    'bool var to set if user changed backoffice id per order
    Private mblnBackOfficeIDChanged As Boolean

    Public Event QuantityChanged As IBuySellControl.QuantityChangedEventHandler Implements IBuySellControl.QuantityChanged

    Private Shared lstrIVRS_UserLoginId As String = ""
    ''' <summary>
    ''' These Shared values are common to every ticket in the process, so the previous order's back
    ''' office id and client type carry over between ticket instances. Starting at empty strings
    ''' means they are never Nothing before the first assignment.
    ''' </summary>
    Public Shared BACKOFFICE_ID_OF_PREVIOUS_ORDER As String = ""
    Public Shared CLIENT_TYPE_OF_PREVIOUS_ORDER As String = ""
    Public Shared CONTROL_ON_ORDER_ENTRY As Boolean = True
    Public Shared mstrTempBackOfficeId As String = ""

End Class
