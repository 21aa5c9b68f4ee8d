''' <summary>
''' One leg of the multi-leg order window: the contract, its side, quantity, disclosed quantity and
''' rate, and its touchline (best buy and sell price).
''' </summary>
Public Class MultiLegOrderEntryControl
    Inherits UserControl

    ''' <summary>
    ''' The host reads and writes these fields directly; the properties below are thin wrappers over
    ''' the same boxes.
    ''' </summary>
    Public lblScrip As New Label With {.Width = 220, .TextAlign = ContentAlignment.MiddleLeft}
    Public cbobuysell As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public txtqty As New TextBox With {.Width = 70}
    Public txtRQty As New TextBox With {.Width = 70}
    Public txtrate As New TextBox With {.Width = 80}
    Public lblTouchLine As New Label With {.Width = 120, .TextAlign = ContentAlignment.MiddleLeft}

    Public Property ScriptDetail As Utilities.IScript
    Public Property Market As String
    Public Property ScripCode As Long
    Public Property ScripId As String
    Public Property Token As Long
    ''' <summary>"Id^ExchangeId^MarketId" of the contract.</summary>
    Public Property UniqueIdentifier As String
    Public Property ExpiryDate As String
    Public Property IsAddFromMW As Boolean

    Public Sub New()
        ' BUY and SELL are the only choices, and DropDownList keeps the user from typing any other
        ' side.
        cbobuysell.Items.AddRange(New Object() {Constants.General.BUY, Constants.General.SELL})
        ' With wrapping off, the six fields stay on one row of the fixed 30-pixel height.
        Dim lpnlFields As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
        lpnlFields.Controls.AddRange(New Control() {lblScrip, cbobuysell, txtqty, txtRQty, txtrate, lblTouchLine})
        Controls.Add(lpnlFields)
        Height = 30
    End Sub

    ''' <summary>
    ''' Qty and Rate hand back the raw box text unparsed; callers check the numbers.
    ''' </summary>
    Public Property Qty() As String
        Get
            Return txtqty.Text
        End Get
        Set(ByVal value As String)
            txtqty.Text = value
        End Set
    End Property

    Public Property Rate() As String
        Get
            Return txtrate.Text
        End Get
        Set(ByVal value As String)
            txtrate.Text = value
        End Set
    End Property

    Public Property BuySell() As String
        Get
            Return cbobuysell.Text
        End Get
        Set(ByVal value As String)
            ' The side is chosen by item, so the value must equal the BUY or SELL constant, while
            ' the getter returns the shown text.
            cbobuysell.SelectedItem = value
        End Set
    End Property

    Private Sub MultiLegOrderEntryControl_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs) Handles Me.Layout
        ' The label is rebuilt on every layout pass, so a ScriptDetail or ExpiryDate set after
        ' construction appears at the next layout. It is left alone while ScriptDetail is Nothing.
        If ScriptDetail IsNot Nothing Then lblScrip.Text = ScriptDetail.Name & " " & ExpiryDate
    End Sub
End Class
