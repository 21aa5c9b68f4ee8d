' Declares the fields, events and shared settings of a Windows Forms user control for entering
' futures buy and sell orders, which inherits from BuySellControlBase and implements
' IBuySellControl. The constructor runs InitializeComponent to build the declared controls.
' Dispose releases the components container and then always hands off to the base class. Fields
' marked Shared hold one value for the whole class, so every instance of this control reads and
' writes the same values.
#Region "Imports Directives"
Imports System.Windows.Forms
Imports Utilities
Imports System.ComponentModel
Imports CommonDialog
#End Region

Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region "Controls"
    ''' <summary>
    ''' WithEvents lets methods in this class handle these controls' events through Handles clauses.
    ''' Friend makes them reachable from elsewhere in the same assembly.
    ''' </summary>
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlExchange As GUI.cmpPanel
    Friend WithEvents lblExchange As GUI.cmpLabel
    Friend WithEvents cboExchange As GUI.cmpCombobox
    Friend WithEvents pnlPrice As GUI.cmpPanel
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblPrice As GUI.cmpLabel
    Friend WithEvents pnlQuantity As GUI.cmpPanel
    Friend WithEvents txtVolume As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As GUI.cmpLabel
    Friend WithEvents pnlTriggerPrice As GUI.cmpPanel
    Friend WithEvents txtTriggerPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblTriggerPrice As GUI.cmpLabel
    Friend WithEvents cboGoodTillCancel As GUI.cmpCombobox
    Friend WithEvents lblConfirm As System.Windows.Forms.Label
    Friend WithEvents pnlProClient As GUI.cmpPanel
    Friend WithEvents chkProClient As GUI.cmpCheckbox
    Friend WithEvents pnlParticipantCode As GUI.cmpPanel
    Friend WithEvents txtParticipantCode As GUI.cmpTextbox
    Friend WithEvents lblParticipantCode As GUI.cmpLabel
    Friend WithEvents pnlBookType As GUI.cmpPanel
    Friend WithEvents lblBookType As GUI.cmpLabel
    Friend WithEvents cboBookType As GUI.cmpCombobox
    Friend WithEvents lblClientType As GUI.cmpLabel
    Friend WithEvents pnlClientType As GUI.cmpPanel
    Friend WithEvents cboClientType As GUI.cmpCombobox
    Friend WithEvents lblOrderRetention As GUI.cmpLabel
    Friend WithEvents pnlOrderRetention As GUI.cmpPanel
    Friend WithEvents pnlGoogTill As GUI.cmpPanel
    Friend WithEvents dtpGoodTillDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtGTD As System.Windows.Forms.TextBox
    Friend WithEvents pnlContractSelector As GUI.cmpPanel
    Friend WithEvents pnlUserRemarks As GUI.cmpPanel
    Friend WithEvents lblUserRemarks As GUI.cmpLabel
    Friend WithEvents txtUserRemarks As GUI.cmpTextbox
    Friend WithEvents txtDisclosedVolume As System.Windows.Forms.TextBox
    Friend WithEvents pnlDisclosedVolume As GUI.cmpPanel
    Friend WithEvents lblDisclosedVolume As GUI.cmpLabel
    Friend WithEvents pnlControlToConfirm As GUI.cmpPanel
    Friend WithEvents pnlBrokerCode As GUI.cmpPanel
    Friend WithEvents pnlButtons As GUI.cmpPanel
    Friend WithEvents pnlDMA_Brokers As GUI.cmpPanel
    Friend WithEvents cboDMABrokers As GUI.cmpCombobox
    Friend WithEvents lblDMABrokers As GUI.cmpLabel
    Friend WithEvents pnlBackOfficeId As GUI.cmpPanel
    Friend WithEvents chkRetainClient As GUI.cmpCheckbox
    Friend WithEvents ctlContractSelector As ContractSelector.ContractSelector
    Friend WithEvents ctlBackOfficeId As LoginBackOfficeIdControl.BackOffice
    Friend WithEvents chkdelivery As GUI.cmpCheckbox
    Friend WithEvents txtBrokerCode As GUI.cmpTextbox
    Friend WithEvents chkBlockDeal As GUI.cmpCheckbox
    Friend WithEvents btnSaveModifiedOrder As System.Windows.Forms.Button
    Friend WithEvents btnSaveOrder As System.Windows.Forms.Button
    Friend WithEvents pnlField4 As GUI.cmpPanel
    Friend WithEvents lblBackOfficeId As GUI.cmpLabel
#End Region

#Region "Delegates & Events "
    ''' <summary>
    ''' Shadows hides the base class's member of the same name. Code that holds the control as
    ''' BuySellControlBase does not see this event.
    ''' </summary>
    Public Shadows Event SaveArbitrageOrder As SaveArbitrageOrderEventHandler
    ''' <summary>
    ''' A Shared event belongs to the class, not an instance, so one handler receives it whichever
    ''' instance raises it.
    ''' </summary>
    Public Shared Event IVRS_UserChanged As IVRS_UserChangedEventHandler
#End Region
#Region "Private variables"
    Private mobjBusinessLogic As BusinessLogic
    ''' <summary>
    ''' Each control instance gets its own DerivativesOrderEntry, created when the instance is
    ''' built.
    ''' </summary>
    Private mobjOrderEntry As New DerivativesOrderEntry
    Private components As System.ComponentModel.IContainer
    Private mobjOldOrderEntry As ChangedOrderDetails
    ''' <summary>
    ''' VB array bounds are upper indexes, so New Object(40) holds 41 slots, indexed 0 through 40.
    ''' </summary>
    Private mobjControls() As Object = New Object(40) {}
    Private mblnInstitutionalClient As Boolean
    ''' <summary>
    ''' These flags and the default exchange are Shared, so a value set through one instance applies
    ''' to all open instances.
    ''' </summary>
    Public Shared CONTROL_ON_ORDER_ENTRY As Boolean
    Public Shared ALWAYS_USE_DEFAULT_EXCHANGE As Boolean
    Public Shared DEFAULT_EXCHANGE As String
    Private Shared lblnRetainClient As Boolean

    ''' <summary>
    ''' Starts True, so exchange-change handling is on by default until something clears this flag.
    ''' </summary>
    Private mblnIsFireExchangeChangeEvent As Boolean = True
    Private mblnClearingControls As Boolean

    Private mblnIsMaxQtyValidationDone As Boolean = False
#End Region

#Region "Public Properties"
    Public Shared BACKOFFICE_ID_OF_PREVIOUS_ORDER As String = ""
    Public Shared CLIENT_TYPE_OF_PREVIOUS_ORDER As String = ""

    Public Shared mstrTempBackOfficeId As String = ""
#End Region

    ''' <summary>
    ''' The field initializer runs once per instance before the constructor body. It captures
    ''' gstrMyTitle as it is at that moment, and later changes to gstrMyTitle do not reach this
    ''' field.
    ''' </summary>
    Private mstrTitle As String = gstrMyTitle

    ''' <summary>
    ''' Being Private, this event can be raised and handled only inside this class.
    ''' </summary>
    Private Event ReturnOrderValues As ReturnOrderValuesEventHandler
    Public Shared PRO_CLIENT_INDICATOR As Boolean

#Region "Private Variables"
    ''' <summary>
    ''' Both arrays are declared with upper bound 14, giving 15 elements each, indexes 0 through 14.
    ''' </summary>
    Private mobjParameterNames(14) As String
    Private mobjParameterValues(14) As String

    Private mobjOrderDetails As frmOrderDetails
    ''' <summary>
    ''' A new Stopwatch is stopped and reads zero elapsed time until Start is called.
    ''' </summary>
    Private mobjLastOrderTimeStamp As New Stopwatch
    Private mobjLockObject As New Object
#End Region

    Public Event ForceFullOrderSent As ForceFullOrderSentEventHandler
    Public Event SetFocusToOrderBook As SetFocusToOrderBookEventHandler

    Private mstrCurrentKey As String

#Region "Hide VB Focus Lines"
    Private mblnLoadedFirst As Boolean = True
#End Region

    Private mlbnOrderEntered As Boolean

#Region "Enumeration"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The constructor only builds the designer controls. The other fields are set up by their
    ''' initializers.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

    End Sub
#End Region

#Region "Methods"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' The Nothing check keeps Dispose from failing when no components container was
                ' ever assigned.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Catch ex As Exception

        Finally
            ' Because this call sits in Finally, the base class is disposed even if disposing the
            ' components container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

#Region "Implement methods of IBuySellControl"

    Private Shared lstrIVRS_UserLoginId As String = ""

    Private mblnBackOfficeIDChanged As Boolean

    ''' <summary>
    ''' The Implements clause binds this event to IBuySellControl.BackOfficeIdChanged, so handlers
    ''' attached through the interface receive it.
    ''' </summary>
    Public Event BackOfficeIdChanged As IBuySellControl.BackOfficeIdChangedEventHandler Implements IBuySellControl.BackOfficeIdChanged
    Public Event QuantityChanged As IBuySellControl.QuantityChangedEventHandler Implements IBuySellControl.QuantityChanged

#End Region
End Class
