Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace UtilitiesHelper

    ''' <summary>
    ''' The contract master: every security and contract the front end trades, read once from
    ''' ContractMaster.txt beside the program (beside this assembly). The file is tab-separated; its first line names the
    ''' columns. Column Class names the type of a row (BSESecurity, NSESecurity, BSEContract,
    ''' NSEContract, NSECurrencyContract, NCDEXContract, NMCEContract, SLBContract); every other
    ''' column is the property of that name, filled through reflection since the types have private
    ''' constructors (and NSEContract a private InBannedPeriod). Empty cells and columns a type lacks
    ''' are left alone.
    ''' </summary>
    Public Class UtilityScript

        Public Const CONTRACT_MASTER_FILE As String = "ContractMaster.txt"

        Private Shared mobjInstance As UtilityScript = Nothing
        Private ReadOnly mlstScripts As New List(Of IScript)

        Private Sub New(ByVal pstrFile As String)
            LoadContractMaster(pstrFile)
        End Sub

        Public Shared ReadOnly Property GetInstance() As UtilityScript
            Get
                If mobjInstance Is Nothing Then
                    mobjInstance = New UtilityScript(Path.Combine(Path.GetDirectoryName(GetType(UtilityScript).Assembly.Location), CONTRACT_MASTER_FILE))
                End If
                Return mobjInstance
            End Get
        End Property

        Private Sub LoadContractMaster(ByVal pstrFile As String)
            Try
                Dim lstrLines As String() = File.ReadAllLines(pstrFile)
                Dim lstrColumns As String() = lstrLines(0).Split(ControlChars.Tab)
                For lintLine As Integer = 1 To lstrLines.Length - 1
                    If lstrLines(lintLine).Trim.Length = 0 Then Continue For
                    Dim lstrFields As String() = lstrLines(lintLine).Split(ControlChars.Tab)
                    Dim lobjType As Type = GetType(IScript).Assembly.GetType("Utilities." & lstrFields(Array.IndexOf(lstrColumns, "Class")).Trim, True)
                    Dim lobjScript As Object = Activator.CreateInstance(lobjType, True)
                    For lintColumn As Integer = 0 To Math.Min(lstrColumns.Length, lstrFields.Length) - 1
                        If lstrFields(lintColumn).Length = 0 OrElse lstrColumns(lintColumn) = "Class" Then Continue For
                        Dim lobjProperty As PropertyInfo = lobjType.GetProperty(lstrColumns(lintColumn), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                        If lobjProperty IsNot Nothing Then
                            lobjProperty.SetValue(lobjScript, Convert.ChangeType(lstrFields(lintColumn), lobjProperty.PropertyType, CultureInfo.InvariantCulture), Nothing)
                        End If
                    Next
                    mlstScripts.Add(CType(lobjScript, IScript))
                Next
            Catch ex As Exception
                Infrastructure.Logger.WriteLog("Error in loading the contract master " & pstrFile & " : " & ex.Message)
            End Try
        End Sub

        ''' <summary>The scripts of an exchange and market (the contract picker lists them).</summary>
        Public Function GetScripts(ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer) As IEnumerable(Of IScript)
            Return mlstScripts.Where(Function(s) s.ExchangeId = pintExchangeId AndAlso s.MarketId = pintMarketId)
        End Function

        Private Function GetContracts(ByVal pstrExchangeId As String, ByVal pstrMarketId As String) As IEnumerable(Of ContractBase)
            Dim lintExchangeId As Integer = CInt(Val(pstrExchangeId))
            Dim lintMarketId As Integer = CInt(Val(pstrMarketId))
            Return mlstScripts.OfType(Of ContractBase).Where(Function(c) c.ExchangeId = lintExchangeId AndAlso (lintMarketId = 0 OrElse c.MarketId = lintMarketId))
        End Function

        Private Shared Function SameText(ByVal pstrA As String, ByVal pstrB As String) As Boolean
            Return String.Equals(If(pstrA, "").Trim, If(pstrB, "").Trim, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function WithBlank(ByVal pobjItems As IEnumerable(Of String), ByVal pblnAddBlankValue As Boolean) As String()
            If pblnAddBlankValue Then Return (New String() {""}).Concat(pobjItems).ToArray()
            Return pobjItems.ToArray()
        End Function

#Region " GET SCRIPT "

        ''' <summary>By exchange, token and market; Nothing when the master has no such script.</summary>
        Public Function GetScript(ByVal pintExchangeId As Integer, ByVal plngToken As Long, ByVal pintMarketId As Integer) As IScript
            Return GetScripts(pintExchangeId, pintMarketId).FirstOrDefault(Function(s) s.Token = plngToken)
        End Function

        ''' <summary>A security by exchange, market, symbol and series (trimmed, any case).</summary>
        Public Function GetScript(ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer, ByVal pstrSymbol As String, ByVal pstrSeries As String) As IScript
            Return GetScripts(pintExchangeId, pintMarketId).OfType(Of SecurityBase).FirstOrDefault(Function(s) SameText(s.Symbol, pstrSymbol) AndAlso SameText(s.Series, pstrSeries))
        End Function

        ''' <summary>
        ''' A contract by exchange, market, symbol, instrument, long expiry (GetLongExpiryDateForScript),
        ''' stored strike (GetActualStrikePrice) and option type.
        ''' </summary>
        Public Function GetScript(ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer, ByVal pstrSymbol As String, ByVal pstrInstrumentName As String, ByVal pstrExpiryDate As String, ByVal pstrStrikePrice As String, ByVal pstrOptionType As String) As IScript
            Dim lintExpiry As Long = CLng(Val(pstrExpiryDate))
            Dim lintStrike As Long = CLng(Val(pstrStrikePrice))
            Return GetScripts(pintExchangeId, pintMarketId).OfType(Of ContractBase).FirstOrDefault(Function(c) SameText(c.Symbol, pstrSymbol) AndAlso SameText(c.InstrumentName, pstrInstrumentName) _
                AndAlso c.ExpiryDate = lintExpiry AndAlso c.StrikePrice = lintStrike AndAlso SameText(c.OptionType, pstrOptionType))
        End Function

#End Region

#Region " EXPIRY DATES, STRIKES AND LISTS "

        ''' <summary>
        ''' The stored expiry (seconds, as text) of the exchange and market's contracts expiring on the
        ''' shown day; "" when none does.
        ''' </summary>
        Public Function GetLongExpiryDateForScript(ByVal pstrExchangeId As String, ByVal pstrDisplayExpiryDate As String, ByVal pstrMarketId As String) As String
            Dim lobjContract As ContractBase = GetContracts(pstrExchangeId, pstrMarketId).FirstOrDefault(Function(c) SameText(c.DisplayExpiryDate, pstrDisplayExpiryDate))
            If lobjContract Is Nothing Then Return ""
            Return lobjContract.ExpiryDate.ToString()
        End Function

        ''' <summary>
        ''' The shown strike in the exchange's units: currency strikes carry four decimals, the others
        ''' two (as the contracts' DisplayStrikePrice divides them). Blank gives "0".
        ''' </summary>
        Public Shared Function GetActualStrikePrice(ByVal pstrStrikePrice As String, ByVal pstrMarketId As String) As String
            Dim ldblStrike As Double = 0
            If pstrStrikePrice Is Nothing OrElse Not Double.TryParse(pstrStrikePrice.Trim, NumberStyles.Float, CultureInfo.InvariantCulture, ldblStrike) Then Return "0"
            Dim ldblFactor As Double = If(CStr(pstrMarketId).Trim = Constants.General.MKT_CURRENCY_VALUE, 10000, 100)
            Return CLng(Math.Round(ldblStrike * ldblFactor)).ToString()
        End Function

        ''' <summary>
        ''' The exchange's expiry days, earliest first; every market's when the market is blank.
        ''' </summary>
        Public ReadOnly Property FetchScriptExpiryDates(ByVal pstrExchangeId As String, Optional ByVal pstrMarketId As String = "") As String()
            Get
                Return GetContracts(pstrExchangeId, pstrMarketId).OrderBy(Function(c) c.ExpiryDate).Select(Function(c) c.DisplayExpiryDate).Distinct().ToArray()
            End Get
        End Property

        ''' <summary>
        ''' The symbols of an exchange and market, sorted; a non-blank instrument or series narrows
        ''' them, and a leading "" is added when asked. pblnAddAllValue adds "All" after it.
        ''' </summary>
        Public Function GetScriptSymbols(ByVal pstrExchangeId As String, ByVal pstrMarketId As String, ByVal pstrInstrumentName As String, ByVal pstrSeries As String, ByVal pblnAddBlankValue As Boolean, ByVal pblnAddAllValue As Boolean) As String()
            Dim lobjSymbols As IEnumerable(Of String) = GetScripts(CInt(Val(pstrExchangeId)), CInt(Val(pstrMarketId))).OfType(Of SecurityBase).Where(Function(s) _
                (String.IsNullOrWhiteSpace(pstrInstrumentName) OrElse (TypeOf s Is ContractBase AndAlso SameText(DirectCast(s, ContractBase).InstrumentName, pstrInstrumentName))) _
                AndAlso (String.IsNullOrWhiteSpace(pstrSeries) OrElse SameText(s.Series, pstrSeries))).Select(Function(s) s.Symbol).Distinct().OrderBy(Function(s) s)
            If pblnAddAllValue Then lobjSymbols = (New String() {"All"}).Concat(lobjSymbols)
            Return WithBlank(lobjSymbols, pblnAddBlankValue)
        End Function

        ''' <summary>The instrument names of an exchange and market's contracts, sorted.</summary>
        Public Function GetInstrumentNames(ByVal pstrExchangeId As String, ByVal pstrMarketId As String) As String()
            Dim lstrNames As New List(Of String)
            For Each lobjContract As ContractBase In GetContracts(pstrExchangeId, pstrMarketId)
                If Not lstrNames.Contains(lobjContract.InstrumentName) Then lstrNames.Add(lobjContract.InstrumentName)
            Next
            lstrNames.Sort()
            Return lstrNames.ToArray()
        End Function

        ''' <summary>
        ''' The expiry days of a symbol's contracts (of one instrument when it is given), earliest
        ''' first.
        ''' </summary>
        Public Function GetExpiryDates(ByVal pstrExchangeId As String, ByVal pstrMarketId As String, ByVal pstrSymbol As String, ByVal pstrInstrumentName As String, ByVal pblnAddBlankValue As Boolean, ByVal pblnAddAllValue As Boolean) As String()
            Dim lobjDates As IEnumerable(Of String) = GetContracts(pstrExchangeId, pstrMarketId).Where(Function(c) SameText(c.Symbol, pstrSymbol) _
                AndAlso (String.IsNullOrWhiteSpace(pstrInstrumentName) OrElse SameText(c.InstrumentName, pstrInstrumentName))).OrderBy(Function(c) c.ExpiryDate).Select(Function(c) c.DisplayExpiryDate).Distinct()
            If pblnAddAllValue Then lobjDates = (New String() {"All"}).Concat(lobjDates)
            Return WithBlank(lobjDates, pblnAddBlankValue)
        End Function

        ''' <summary>The groups of an exchange and market's securities, sorted.</summary>
        Public Function GetDistinctGroup(ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer, ByVal pblnAddBlankValue As Boolean) As String()
            Return WithBlank(GetScripts(pintExchangeId, pintMarketId).Where(Function(s) Not String.IsNullOrEmpty(s.Group)).Select(Function(s) s.Group).Distinct().OrderBy(Function(s) s), pblnAddBlankValue)
        End Function

        ''' <summary>The series of every security, sorted.</summary>
        Public Function GetDistinctSeries(ByVal pblnAddBlankValue As Boolean) As String()
            Return WithBlank(mlstScripts.OfType(Of SecurityBase).Where(Function(s) Not TypeOf s Is ContractBase AndAlso Not String.IsNullOrEmpty(s.Series)).Select(Function(s) s.Series).Distinct().OrderBy(Function(s) s), pblnAddBlankValue)
        End Function

#End Region

    End Class

End Namespace
