Namespace UtilitiesHelper

    ''' <summary>
    ''' The script lookups of the local-database (LDB) mode, with the same members as UtilityScript.
    ''' The scripts are those of the contract master (UtilityScript), which this build loads for
    ''' both modes.
    ''' </summary>
    Public Class UtilityScritSql

        ''' <summary>
        ''' Taken once per object from the shared UtilityScript instance, so these lookups return
        ''' the same IScript objects as UtilityScript's own.
        ''' </summary>
        Private ReadOnly mobjScript As UtilityScript = UtilityScript.GetInstance

        Public Function GetScript(ByVal pintExchangeId As Integer, ByVal plngToken As Long, ByVal pintMarketId As Integer) As IScript
            ' The first script of that exchange and market with the token wins; Nothing when none
            ' has it.
            Return mobjScript.GetScript(pintExchangeId, plngToken, pintMarketId)
        End Function

        Public Function GetScript(ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer, ByVal pstrSymbol As String, ByVal pstrSeries As String) As IScript
            ' Symbol and series compare trimmed and in any case; contracts can match too, since
            ' ContractBase derives from SecurityBase.
            Return mobjScript.GetScript(pintExchangeId, pintMarketId, pstrSymbol, pstrSeries)
        End Function

        Public Function GetScript(ByVal pintExchangeId As Integer, ByVal pintMarketId As Integer, ByVal pstrSymbol As String, ByVal pstrInstrumentName As String, ByVal pstrExpiryDate As String, ByVal pstrStrikePrice As String, ByVal pstrOptionType As String) As IScript
            ' Expiry and strike must be the stored numbers: a non-currency shown strike of 25.5
            ' must first become "2550".
            Return mobjScript.GetScript(pintExchangeId, pintMarketId, pstrSymbol, pstrInstrumentName, pstrExpiryDate, pstrStrikePrice, pstrOptionType)
        End Function

        Public Function GetLongExpiryDateForScript(ByVal pstrExchangeId As String, ByVal pstrDisplayExpiryDate As String, ByVal pstrMarketId As String) As String
            ' A blank or "0" market matches every market of the exchange.
            Return mobjScript.GetLongExpiryDateForScript(pstrExchangeId, pstrDisplayExpiryDate, pstrMarketId)
        End Function

        Public Shared Function GetActualStrikePrice(ByVal pstrStrikePrice As String, ByVal pstrMarketId As String) As String
            ' In the currency market "1.2345" gives "12345".
            Return UtilityScript.GetActualStrikePrice(pstrStrikePrice, pstrMarketId)
        End Function

        Public ReadOnly Property FetchScriptExpiryDates(ByVal pstrExchangeId As String, Optional ByVal pstrMarketId As String = "") As String()
            Get
                ' Distinct keeps each day's first occurrence, so the days stay in expiry order.
                Return mobjScript.FetchScriptExpiryDates(pstrExchangeId, pstrMarketId)
            End Get
        End Property
    End Class

End Namespace
