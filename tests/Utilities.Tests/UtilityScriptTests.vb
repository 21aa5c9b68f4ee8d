Imports Utilities
Imports Utilities.UtilitiesHelper
Imports Xunit

Public Class UtilityScriptTests

    ''' <summary>
    ''' All three tests read the one instance GetInstance returns, so each result below comes from
    ''' the same loaded contract data.
    ''' </summary>
    Private ReadOnly mobjScript As UtilityScript = UtilityScript.GetInstance

    ''' <summary>Through the ContractMaster.txt that ships beside the program.</summary>
    <Fact>
    Public Sub FindsScriptsByTokenBySeriesAndByContractAndListsExpiriesAndSymbols()
        ' The arguments are exchange, token and market. Going by the EMS tables, exchange 2 and
        ' market 2 are NSE derivatives.
        Dim lobjOption = DirectCast(mobjScript.GetScript(2, 35003, 2), NSEContract)
        Assert.Equal("NIFTY", lobjOption.Symbol)
        Assert.Equal("31-Jan-2030", lobjOption.DisplayExpiryDate)
        Assert.Equal(25000.0, lobjOption.DisplayStrikePrice)

        ' Lookup by market, symbol and series still finds TCS with spaces around the symbol and
        ' with the series in lower case.
        Dim lobjSecurity = DirectCast(mobjScript.GetScript(2, 1, " tcs ", "be"), SecurityBase)
        Assert.Equal(11537L, lobjSecurity.Token)
        Assert.IsType(Of BSESecurity)(mobjScript.GetScript(1, 1, "RELIANCE", "A"))

        ' The display date must first be turned into the stored expiry form. The strike must be
        ' scaled to two decimals (25000 becomes "2500000") before the contract search can match.
        Dim lstrExpiry = mobjScript.GetLongExpiryDateForScript("2", "31-Jan-2030", "2")
        Dim lobjFound = mobjScript.GetScript(2, 2, "NIFTY", "OPTIDX", lstrExpiry, UtilityScript.GetActualStrikePrice("25000", "2"), "PE")
        ' Same symbol, expiry and strike as token 35003, but option type "PE" selects 35004.
        Assert.Equal(35004L, lobjFound.Id)

        ' INDIAINX commodities, the scripts DirectController relays.
        Assert.Equal({"05-Feb-2030", "05-Mar-2030"}, mobjScript.FetchScriptExpiryDates("5", "3"))
        Assert.Equal({"GOLD", "SILVER"}, mobjScript.GetScriptSymbols("5", "3", "", "", False, False))
        ' With the True argument, the list starts with an empty entry. OPTCOM GOLD has only the
        ' February expiry of the market's two.
        Assert.Equal({"", "05-Feb-2030"}, mobjScript.GetExpiryDates("5", "3", "GOLD", "OPTCOM", True, False))
        ' Token 1100001 exists only under market 3 (GOLD, below), so asking under market 1 gives
        ' Nothing.
        Assert.Null(mobjScript.GetScript(5, 1100001, 1))
    End Sub

    ''' <summary>
    ''' Currency strikes carry four decimals, the others two; INDIAINX expiries count from 1970, the
    ''' others from 1980, so the same day gives different stored expiries.
    ''' </summary>
    <Fact>
    Public Sub StrikeAndExpiryFollowTheMarketAndExchange()
        Assert.Equal("845000", UtilityScript.GetActualStrikePrice("84.5", "4"))
        Assert.Equal("8450", UtilityScript.GetActualStrikePrice("84.5", "2"))
        Assert.Equal("0", UtilityScript.GetActualStrikePrice("", "2"))
        ' The strike goes in scaled to four decimals (845000) and comes back as 84.5 through
        ' DisplayStrikePrice.
        Dim lobjCurrency = mobjScript.GetScript(2, 4, "USDINR", "OPTCUR", mobjScript.GetLongExpiryDateForScript("2", "29-Jan-2030", "4"), UtilityScript.GetActualStrikePrice("84.5", "4"), "CE")
        Assert.Equal(84.5, DirectCast(lobjCurrency, ContractBase).DisplayStrikePrice)

        Dim lobjGold = DirectCast(mobjScript.GetScript(5, 1100001, 3), ContractBase)
        Assert.Equal("05-Feb-2030", lobjGold.DisplayExpiryDate)
        ' The stored expiry is seconds from 1970-01-01 to 23:30 on the expiry day.
        Assert.Equal(CLng((New Date(2030, 2, 5, 23, 30, 0) - New Date(1970, 1, 1)).TotalSeconds), lobjGold.ExpiryDate)
        ' 06-Feb-2030 is not one of the listed INDIAINX expiries, and the conversion gives an
        ' empty string.
        Assert.Equal("", mobjScript.GetLongExpiryDateForScript("5", "06-Feb-2030", "3"))
    End Sub

    ''' <summary>The loader fills private members too (NSEContract's banned-period flag).</summary>
    <Fact>
    Public Sub LoaderFillsPrivateMembers()
        Assert.True(DirectCast(mobjScript.GetScript(2, 35005, 2), NSEContract).IsInBannedPeroid)
        Assert.False(DirectCast(mobjScript.GetScript(2, 35001, 2), NSEContract).IsInBannedPeroid)
    End Sub

End Class
