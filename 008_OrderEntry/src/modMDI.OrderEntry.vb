Imports Utilities
Imports Utilities.UtilitiesHelper
Imports System.IO
Imports Microsoft.Data.Sqlite

''' <summary>
''' The globals and helpers of order entry.
''' </summary>
Partial Module modMDI

    Public gobjUtilitySQLScript As New UtilityScritSql()
    ' The user's screen settings (window placements): SQL Server in LDB mode, else SQLite beside the program.
    Public gobjUserScreenFieldsConn As SqlClient.SqlConnection
    Public gobjSQLLiteUserScreenFieldsCon As New SqliteConnection("Data Source=" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UserScreenFields.db"))
    ' The user's transaction password (settings file); gstrTransactionPwd holds it once the user has entered it.
    Public gstrUserTransactionPwd As String = ""

    ''' <summary>The contract the selector names on the given exchange; Nothing when there is none.</summary>
    Public Function GetContractBasedOnExchange(ByVal pctlContractSelector As ContractSelector.ContractSelector, ByVal pstrExchangeId As String) As ContractBase
        Dim lstrMarketId As String = pctlContractSelector.MarketId
        Return TryCast(gobjUtilityScript.GetScript(CInt(Val(pstrExchangeId)), CInt(Val(lstrMarketId)), pctlContractSelector.Symbol, pctlContractSelector.InstrumentName, _
            gobjUtilityScript.GetLongExpiryDateForScript(pstrExchangeId, pctlContractSelector.ExpiryDate, lstrMarketId), _
            UtilityScript.GetActualStrikePrice(pctlContractSelector.DisplayStrikePrice, lstrMarketId), pctlContractSelector.OptionType), ContractBase)
    End Function

    ''' <summary>Empties the contract fields of the selector.</summary>
    Public Sub ClearContract(ByVal pctlContractSelector As ContractSelector.ContractSelector)
        pctlContractSelector.InstrumentName = ""
        pctlContractSelector.Symbol = ""
        pctlContractSelector.ExpiryDate = ""
        pctlContractSelector.DisplayStrikePrice = "-1"
        pctlContractSelector.OptionType = ""
        pctlContractSelector.CurrentToken = 0
    End Sub

End Module
