''' <summary>
''' Picks a derivatives contract on the order tickets: instrument, symbol, expiry date, strike price
''' and option type of the exchange and market set with SetExchangeMarket. The instrument, symbol and
''' expiry lists are those of the contract master's contracts for the entries before them, the option
''' types those of the instrument. A change of the expiry date raises ExpiryDateValueChanged (sender:
''' the expiry box) unless DoNotFireAnyEvents is set.
''' </summary>
Partial Public Class ContractSelector
    Inherits GUI.cmpUserControl

    ''' <summary>
    ''' Sender is the expiry combo box, not the selector. A refill through ExpiryDates with
    ''' SelectFirstExpiryDate set also raises it, by selecting index 0.
    ''' </summary>
    Public Event ExpiryDateValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private mpnlFields As New FlowLayoutPanel
    Private WithEvents cboInstrumentName As New GUI.cmpCombobox
    Private WithEvents txtSymbol As New GUI.cmpCombobox
    Private WithEvents cboExpiryDate As New GUI.cmpCombobox
    Private WithEvents cboStrikePrice As New GUI.cmpCombobox
    Private WithEvents cboOptionType As New GUI.cmpCombobox
    ''' <summary>
    ''' Kept as text and "0" until SetExchangeMarket. PopulateCurrentToken converts them with Val,
    ''' so text that isn't numeric searches id 0.
    ''' </summary>
    Private mstrExchangeId As String = "0"
    Private mstrMarketId As String = "0"

    ''' <summary>
    ''' Gates only ExpiryDateValueChanged. The TextChanged handlers still refill the symbol, option
    ''' type and expiry lists.
    ''' </summary>
    Public Property DoNotFireAnyEvents As Boolean
    ''' <summary>
    ''' Set only by PopulateCurrentToken. It does not follow later edits of the fields until that
    ''' method is called again.
    ''' </summary>
    Public Property CurrentToken As Long
    Public Property ShowCboSP As Boolean
    Public Property ShowMultipleStrikePrice As Boolean
    Public Property ShowNameInSymbol As Boolean
    Public Property SelectFirstExpiryDate As Boolean
    Public Property ChangeStrikeNOptionOnExpiryDate As String
    Public Property ContractSelectorIIBX As Boolean
    Public Property IsBlankExpiryAllow As Boolean
    Public Property MakeLablesBold As Boolean
    Public Property ContractSelectorResize As Boolean

    Public Sub New()
        mpnlFields.Dock = DockStyle.Fill
        ' Keeps the five boxes on one row.
        mpnlFields.WrapContents = False
        ' The five boxes fit in 302 pixels, where the ticket's own controls start beside the selector.
        cboInstrumentName.Width = 66
        txtSymbol.Width = 64
        cboExpiryDate.Width = 94
        cboStrikePrice.Width = 37
        cboOptionType.Width = 36
        mpnlFields.Controls.AddRange(New Control() {cboInstrumentName, txtSymbol, cboExpiryDate, cboStrikePrice, cboOptionType})
        ' The widths add to 297 and the five 1-pixel right margins bring the total to 302. A wider
        ' box or margin goes past that.
        For Each lctlBox As Control In mpnlFields.Controls
            lctlBox.Margin = New Padding(0, 3, 1, 3)
        Next
        Me.Controls.Add(mpnlFields)
    End Sub

    Public Property InstrumentName() As String
        Get
            Return cboInstrumentName.Text
        End Get
        Set(ByVal value As String)
            ' Changing the text fires cboInstrumentName_TextChanged, which refills the symbol and
            ' option type lists.
            cboInstrumentName.Text = value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return txtSymbol.Text
        End Get
        Set(ByVal value As String)
            ' Changing the text refills the expiry dates. With SelectFirstExpiryDate set, that
            ' refill selects the first date, so set the symbol before ExpiryDate or the expiry set
            ' first is replaced.
            txtSymbol.Text = value
        End Set
    End Property

    Public Property ExpiryDate() As String
        Get
            Return cboExpiryDate.Text
        End Get
        Set(ByVal value As String)
            cboExpiryDate.Text = value
        End Set
    End Property

    ''' <summary>The strike price as shown: set "-1" for a contract without one, which shows (and reads back) empty.</summary>
    Public Property DisplayStrikePrice() As String
        Get
            Return cboStrikePrice.Text
        End Get
        Set(ByVal value As String)
            ' A contract without a strike, sent as "-1", reads back as "" rather than "-1".
            If value = "-1" Then cboStrikePrice.Text = "" Else cboStrikePrice.Text = value
        End Set
    End Property

    Public Property OptionType() As String
        Get
            Return cboOptionType.Text
        End Get
        Set(ByVal value As String)
            cboOptionType.Text = value
        End Set
    End Property

    Public Property ExpiryDates() As String()
        Get
            ' Returns Nothing, not an empty array, when the list is empty.
            Return ToArray(cboExpiryDate)
        End Get
        Set(ByVal value As String())
            Fill(cboExpiryDate, value)
            ' Selecting index 0 replaces the text that Fill restored.
            If SelectFirstExpiryDate AndAlso cboExpiryDate.Items.Count > 0 Then cboExpiryDate.SelectedIndex = 0
        End Set
    End Property

    Public Property InstrumentNames() As String()
        Get
            Return ToArray(cboInstrumentName)
        End Get
        Set(ByVal value As String())
            Fill(cboInstrumentName, value)
        End Set
    End Property

    Public Property StrikePrices() As String()
        Get
            Return ToArray(cboStrikePrice)
        End Get
        Set(ByVal value As String())
            Fill(cboStrikePrice, value)
        End Set
    End Property

    Public Property ShowInstrumentName() As Boolean
        Get
            Return cboInstrumentName.Visible
        End Get
        Set(ByVal value As Boolean)
            cboInstrumentName.Visible = value
        End Set
    End Property

    Public Property ShowSymbol() As Boolean
        Get
            Return txtSymbol.Visible
        End Get
        Set(ByVal value As Boolean)
            txtSymbol.Visible = value
        End Set
    End Property

    Public Property ShowExpiryDate() As Boolean
        Get
            Return cboExpiryDate.Visible
        End Get
        Set(ByVal value As Boolean)
            cboExpiryDate.Visible = value
        End Set
    End Property

    Public Property ShowStrikePrice() As Boolean
        Get
            Return cboStrikePrice.Visible
        End Get
        Set(ByVal value As Boolean)
            cboStrikePrice.Visible = value
        End Set
    End Property

    Public Property ShowOptionType() As Boolean
        Get
            Return cboOptionType.Visible
        End Get
        Set(ByVal value As Boolean)
            cboOptionType.Visible = value
        End Set
    End Property

    Public Function ExchangeId() As String
        Return mstrExchangeId
    End Function

    Public ReadOnly Property MarketId() As String
        Get
            Return mstrMarketId
        End Get
    End Property

    Public Sub SetExchangeMarket(ByVal pstrExchangeId As String, ByVal pstrMarketId As String)
        mstrExchangeId = pstrExchangeId
        mstrMarketId = pstrMarketId
        ' Fill restores the instrument text afterwards, so an instrument already entered stays
        ' shown even when the new list lacks it.
        InstrumentNames = mobjUtilityScip.GetInstrumentNames(mstrExchangeId, mstrMarketId)
    End Sub

    Private Sub cboInstrumentName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboInstrumentName.TextChanged
        ' Runs on every text change of the instrument box, keystrokes included, so symbols and
        ' option types always belong to the instrument as currently typed.
        Fill(txtSymbol, mobjUtilityScip.GetScriptSymbols(mstrExchangeId, mstrMarketId, InstrumentName, "", False, False))
        Utilities.UtilitiesHelper.UtilityEMS.GetInstance.FillOptionTypesBasedOnExchange(cboOptionType, mstrExchangeId, InstrumentName)
    End Sub

    Private Sub txtSymbol_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSymbol.TextChanged
        ' Runs on every text change of the symbol box and looks up dates for both the symbol and
        ' the current instrument.
        ExpiryDates = mobjUtilityScip.GetExpiryDates(mstrExchangeId, mstrMarketId, Symbol, InstrumentName, False, False)
    End Sub

    ''' <summary>Sets CurrentToken to the token of the contract the fields name (0 when none).</summary>
    Public Sub PopulateCurrentToken()
        Dim objScript As Utilities.UtilitiesHelper.UtilityScript = Utilities.UtilitiesHelper.UtilityScript.GetInstance
        ' The shown expiry and strike are converted back first: the expiry to its long form
        ' through GetLongExpiryDateForScript, and the strike from display form through
        ' GetActualStrikePrice.
        Dim objContract As Utilities.IScript = objScript.GetScript(CInt(Val(mstrExchangeId)), CInt(Val(mstrMarketId)), Symbol, InstrumentName, _
            objScript.GetLongExpiryDateForScript(mstrExchangeId, ExpiryDate, mstrMarketId), _
            Utilities.UtilitiesHelper.UtilityScript.GetActualStrikePrice(DisplayStrikePrice, mstrMarketId), OptionType)
        If objContract Is Nothing Then CurrentToken = 0 Else CurrentToken = objContract.Token
    End Sub

    Public Sub SetFocusToSymbol()
        txtSymbol.Focus()
    End Sub

    Private Sub cboExpiryDate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboExpiryDate.SelectedIndexChanged
        ' DoNotFireAnyEvents suppresses only this event.
        If Not DoNotFireAnyEvents Then RaiseEvent ExpiryDateValueChanged(cboExpiryDate, e)
    End Sub

    Private Shared Sub Fill(ByVal pcboList As ComboBox, ByVal pstrItems As String())
        ' The text is saved before clearing and restored after, so a refill keeps what was typed
        ' or chosen even when it is not among the new items.
        Dim strText As String = pcboList.Text
        pcboList.Items.Clear()
        ' Nothing simply leaves the list empty.
        If pstrItems IsNot Nothing Then pcboList.Items.AddRange(pstrItems)
        pcboList.Text = strText
    End Sub

    Private Shared Function ToArray(ByVal pcboList As ComboBox) As String()
        ' Callers must test for Nothing rather than a length of 0.
        If pcboList.Items.Count = 0 Then Return Nothing
        Dim strItems(pcboList.Items.Count - 1) As String
        pcboList.Items.CopyTo(strItems, 0)
        Return strItems
    End Function
End Class
