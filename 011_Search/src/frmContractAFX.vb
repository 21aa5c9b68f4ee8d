' Declares the designer-managed controls and private state of a form derived from GUI.cmpForm, and
' handles its construction and teardown. The constructor runs InitializeComponent before
' InitializeComponentCustom. Dispose releases the components container and then hands off to the
' base form.
Imports Utilities
Imports GUI
Imports RecordSplitter
Imports DataForStocks


Partial Public Class frmContractAFX
    Inherits GUI.cmpForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses subscribe to these controls' events, and Friend
    ''' exposes the controls to the rest of the assembly.
    ''' </summary>
    Friend WithEvents pnlFind As GUI.cmpPanel
    Friend WithEvents btnClearAll As GUI.cmpButton
    Friend WithEvents btnFind As GUI.cmpButton
    Friend WithEvents txtSymbol As GUI.AutoCompleteTextBox
    Friend WithEvents splContract2 As System.Windows.Forms.Splitter
    Friend WithEvents btnGetSelectedContract As GUI.cmpButton
    Friend WithEvents lblExpiryDate As GUI.cmpLabel
    Friend WithEvents txtInstrumentName As GUI.cmpTextbox
    Friend WithEvents ctlExpiryDate As ExpiryDateControl.ExpiryDateControl
    Friend WithEvents tabContract As GUI.cmpTabControl
    Friend WithEvents pnlFindContract As GUI.cmpPanel
    Friend WithEvents lstContract As System.Windows.Forms.ListView
    Friend WithEvents lblSymbol As GUI.cmpLabel
    Friend WithEvents lblInstrument As GUI.cmpLabel
    Friend WithEvents txtOptionType As GUI.cmpTextbox
    Friend WithEvents lblOptionType As GUI.cmpLabel
    Friend WithEvents txtToken As GUI.cmpTextbox
    Friend WithEvents tapAFXContract As GUI.cmpTabPage
    Friend WithEvents lblBINXContractSize As GUI.cmpLabel
    Friend WithEvents txtBINXContractSize As GUI.cmpTextbox
    Friend WithEvents txtBINXLotDenominator As GUI.cmpTextbox
    Friend WithEvents lblBINXLotDenominator As GUI.cmpLabel
    Friend WithEvents txtBINXTickSize As GUI.cmpTextbox
    Friend WithEvents lblBINXTickSize As GUI.cmpLabel
    Friend WithEvents txtBINXLotNumerator As GUI.cmpTextbox

    Private mobjRecordHelper As RecordHelper
    Private mlngAFXContractId As Long
    Private mintSelectedCol As Integer
    Private mobjGetDataForStock As GetDataForStocks
    Private mobjUtilityScrip As Utilities.UtilitiesHelper.UtilityScript

    Public Sub New()
        ' InitializeComponentCustom runs after InitializeComponent, so it sees the
        ' designer-created controls already in place.
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeComponentCustom()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is freed only on an explicit Dispose (disposing True), and a
        ' Nothing container is skipped; from a finalizer only the base cleanup below runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form's Dispose runs in every case, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub
End Class
