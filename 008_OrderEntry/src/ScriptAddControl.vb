''' <summary>
''' One leg of the scrip add screen: the leg's name and exchange, and its security (a symbol for the
''' equity market) or contract (the contract selector for the others).
''' </summary>
Public Class ScriptAddControl
    Inherits UserControl

    Public lblLegName As New Label With {.Width = 80, .TextAlign = ContentAlignment.MiddleLeft}
    Public cboExchange As New ComboBox With {.Width = 80, .DropDownStyle = ComboBoxStyle.DropDownList, .Enabled = False}
    Public txtSymbol As New TextBox With {.Width = 100}
    Public ctlContractSelector As New ContractSelector.ContractSelector With {.Width = 430}
    Private mstrExchangeId As String
    Private mstrMarketId As String

    Public Sub New()
        Dim lpnlFields As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
        lpnlFields.Controls.AddRange(New Control() {lblLegName, cboExchange, txtSymbol, ctlContractSelector})
        Controls.Add(lpnlFields)
        Height = 32
    End Sub

    ''' <summary>The market's name, as UtilityEMS.GetMarketId takes it.</summary>
    Public ReadOnly Property Market() As String
        Get
            Return gobjUtilityEMS.GetMarketString(mstrMarketId)
        End Get
    End Property

    Public ReadOnly Property ExchangeId() As String
        Get
            Return mstrExchangeId
        End Get
    End Property

    Public ReadOnly Property MarketId() As String
        Get
            Return mstrMarketId
        End Get
    End Property

    Public Sub SetLeg(ByVal pstrLegName As String, ByVal pstrExchangeId As String, ByVal pstrMarketId As String)
        mstrExchangeId = pstrExchangeId
        mstrMarketId = pstrMarketId
        lblLegName.Text = pstrLegName
        cboExchange.Items.Clear()
        cboExchange.Items.Add(gobjUtilityEMS.GetExchangeString(pstrExchangeId))
        cboExchange.SelectedIndex = 0
        Dim lblnEquity As Boolean = (pstrMarketId = Constants.General.MKT_EQUITY_VALUE)
        txtSymbol.Visible = lblnEquity
        ctlContractSelector.Visible = Not lblnEquity
        ctlContractSelector.SetExchangeMarket(pstrExchangeId, pstrMarketId)
    End Sub

    ''' <summary>
    ''' The token of the security or contract the leg names (an equity leg: the first security of the
    ''' symbol typed, of any series); 0 when it names none.
    ''' </summary>
    Public Function GetToken() As Long
        If mstrMarketId = Constants.General.MKT_EQUITY_VALUE Then
            For Each lobjScript As Utilities.IScript In gobjUtilityScript.GetScripts(CInt(mstrExchangeId), CInt(mstrMarketId))
                If UCase(lobjScript.Symbol.Trim) = UCase(txtSymbol.Text.Trim) Then Return lobjScript.Token
            Next
            Return 0
        End If
        ctlContractSelector.PopulateCurrentToken()
        Return ctlContractSelector.CurrentToken
    End Function

    Public Sub ClearControls()
        txtSymbol.Text = ""
        ctlContractSelector.Symbol = ""
        ctlContractSelector.ExpiryDate = ""
    End Sub
End Class
