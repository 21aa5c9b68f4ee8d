Imports Utilities
Imports Utilities.UtilitiesHelper

''' <summary>
''' The contract picker: lists the scripts of the chosen exchange and market (and capacity group)
''' whose symbol starts with the text typed, and hands the ones chosen to its caller through
''' SelectionFinished. ExchangeId, MarketId and CapacityGroup set what it searches; FixExchange,
''' FixMarket and FixCapacityGroup keep the user from changing them.
''' </summary>
Public Class frmSearchContracts
    Inherits GUI.cmpForm

    ''' <summary>
    ''' Raised only from btnOk_Click, before the form closes. Its ISearchEventArgs wraps a
    ''' ScriptCollection of the IScript objects kept in the tags of the selected rows.
    ''' </summary>
    Public Event SelectionFinished(ByVal sender As Object, ByVal e As ISearchEventArgs)

    Public Property Caller As Object
    Public Property ReceiveFunctionName As String

    Private WithEvents cboExchange As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 90}
    Private WithEvents cboMarket As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 110}
    Private WithEvents txtGroup As New TextBox With {.Width = 50}
    Private WithEvents txtSymbol As New TextBox With {.Width = 100}
    Private WithEvents btnFind As New Button With {.Text = "&Find"}
    Private WithEvents btnOk As New Button With {.Text = "&OK"}
    Private WithEvents lstScripts As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .Dock = DockStyle.Fill}
    ''' <summary>
    ''' Extra contract filters set by FindScrip. They apply only to ContractBase scripts, and a
    ''' blank or Nothing value narrows nothing (see Matches). btnFind_Click clears them, so a Find
    ''' typed by the user searches on symbol and group alone.
    ''' </summary>
    Private mstrInstrumentName, mstrExpiryDate, mstrStrikePrice, mstrOptionType As String

    Public Sub New()
        Dim pnlFind As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        pnlFind.Controls.AddRange(New Control() {cboExchange, cboMarket, txtGroup, txtSymbol, btnFind, btnOk})
        lstScripts.Columns.Add("Symbol", 90)
        lstScripts.Columns.Add("Name", 200)
        lstScripts.Columns.Add("Group", 50)
        lstScripts.Columns.Add("Token", 70)
        Controls.Add(lstScripts)
        Controls.Add(pnlFind)
        Text = "Search Contracts"
        Size = New Size(560, 360)
        ' The position of an item in each list is the id the form searches with. ExchangeId and
        ' MarketId read SelectedIndex, and FillScripts treats market index 0 as every market, so
        ' the order of EXCHANGES and MARKETS fixes which id each entry stands for.
        cboExchange.Items.AddRange(UtilityEMS.GetInstance.EXCHANGES)
        cboMarket.Items.AddRange(UtilityEMS.GetInstance.MARKETS)
    End Sub

    Public Property MultiSelect As Boolean
        Get
            Return lstScripts.MultiSelect
        End Get
        Set(ByVal Value As Boolean)
            lstScripts.MultiSelect = Value
        End Set
    End Property

    Public Property ExchangeId As Integer
        Get
            ' No selection (-1) reads as 0, so before anything is chosen the form searches
            ' exchange 0.
            Return Math.Max(cboExchange.SelectedIndex, 0)
        End Get
        Set(ByVal Value As Integer)
            ' An index outside the list's items makes the ComboBox throw
            ' ArgumentOutOfRangeException.
            cboExchange.SelectedIndex = Value
        End Set
    End Property

    ''' <summary>0 (All) searches every market of the exchange.</summary>
    Public Property MarketId As Integer
        Get
            Return Math.Max(cboMarket.SelectedIndex, 0)
        End Get
        Set(ByVal Value As Integer)
            cboMarket.SelectedIndex = Value
        End Set
    End Property

    ''' <summary>The group the scripts must be of; blank for any.</summary>
    Public Property CapacityGroup As String
        Get
            ' Compared by Matches: trimmed and case-insensitive, so " eq " finds group "EQ".
            Return txtGroup.Text
        End Get
        Set(ByVal Value As String)
            txtGroup.Text = Value
        End Set
    End Property

    Public Sub FixExchange()
        cboExchange.Enabled = False
    End Sub

    Public Sub FixMarket()
        cboMarket.Enabled = False
    End Sub

    Public Sub FixCapacityGroup()
        txtGroup.Enabled = False
    End Sub

    ''' <summary>
    ''' Puts the symbol in the search box; the instrument, expiry (long form), strike (stored form)
    ''' and option type, where not blank, narrow the contracts found. With pblnFind it searches at once.
    ''' </summary>
    Public Sub FindScrip(ByVal pstrSymbol As String, ByVal pstrInstrumentName As String, ByVal pstrExpiryDate As String, ByVal pstrStrikePrice As String, ByVal pstrOptionType As String, ByVal pblnFind As Boolean)
        txtSymbol.Text = pstrSymbol
        mstrInstrumentName = pstrInstrumentName
        mstrExpiryDate = pstrExpiryDate
        mstrStrikePrice = pstrStrikePrice
        mstrOptionType = pstrOptionType
        ' Without pblnFind the filters stay stored but do nothing yet. A later click on Find
        ' clears them before searching.
        If pblnFind Then FillScripts()
    End Sub

    Private Shared Function Matches(ByVal pstrValue As String, ByVal pstrWanted As String) As Boolean
        ' A blank wanted value matches anything. A Nothing value is read as "", so it matches only
        ' a blank wanted value.
        Return String.IsNullOrWhiteSpace(pstrWanted) OrElse String.Equals(If(pstrValue, "").Trim, pstrWanted.Trim, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub FillScripts()
        Dim objScripts As IEnumerable(Of IScript) = Enumerable.Empty(Of IScript)()
        ' Market index 0 walks markets 1 to Items.Count - 1. With 4 items that is markets 1 to 3,
        ' while MarketId 2 gives the single pass 2 to 2. With one item or none the range is empty
        ' and nothing is found.
        For intMarket As Integer = If(MarketId = 0, 1, MarketId) To If(MarketId = 0, cboMarket.Items.Count - 1, MarketId)
            objScripts = objScripts.Concat(UtilityScript.GetInstance.GetScripts(ExchangeId, intMarket))
        Next
        ' The list is emptied before the matches are added, so a search with no hits shows an
        ' empty list.
        lstScripts.Items.Clear()
        For Each objScript As IScript In objScripts
            ' An empty symbol box matches every symbol, because StartsWith("") is true.
            If Not objScript.Symbol.StartsWith(txtSymbol.Text.Trim, StringComparison.OrdinalIgnoreCase) OrElse Not Matches(objScript.Group, CapacityGroup) Then Continue For
            Dim objContract As ContractBase = TryCast(objScript, ContractBase)
            ' ExpiryDate and StrikePrice are compared as their CStr text. The filter strings must
            ' therefore be in that same text form, the long expiry and the stored strike, to
            ' match.
            If objContract IsNot Nothing AndAlso Not (Matches(objContract.InstrumentName, mstrInstrumentName) AndAlso Matches(CStr(objContract.ExpiryDate), mstrExpiryDate) _
                AndAlso Matches(CStr(objContract.StrikePrice), mstrStrikePrice) AndAlso Matches(objContract.OptionType, mstrOptionType)) Then Continue For
            Dim objItem As New ListViewItem(New String() {objScript.Symbol, objScript.Name, objScript.Group, CStr(objScript.Token)})
            ' The tag holds the script itself, so btnOk_Click hands back the objects and not the
            ' row text.
            objItem.Tag = objScript
            lstScripts.Items.Add(objItem)
        Next
    End Sub

    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
        mstrInstrumentName = Nothing
        mstrExpiryDate = Nothing
        mstrStrikePrice = Nothing
        mstrOptionType = Nothing
        FillScripts()
    End Sub

    ''' <summary>Hands the chosen scripts to the caller and closes; nothing chosen, nothing happens.</summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click, lstScripts.DoubleClick
        ' Also reached by double-clicking the list.
        If lstScripts.SelectedItems.Count = 0 Then Exit Sub
        Dim objChosen As New ScriptCollection
        For Each objItem As ListViewItem In lstScripts.SelectedItems
            objChosen.Add(CType(objItem.Tag, IScript))
        Next
        RaiseEvent SelectionFinished(Me, New ISearchEventArgs(objChosen))
        ' Closing after the event lets handlers still read the form's state while they run.
        Close()
    End Sub

End Class
