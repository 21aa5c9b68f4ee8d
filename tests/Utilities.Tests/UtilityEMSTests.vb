Imports Utilities.UtilitiesHelper
Imports Xunit

Public Class UtilityEMSTests

    ''' <summary>
    ''' The tables the front end's start hands to InitializeEMS: BSE and NSE trade equity and
    ''' derivatives, INDIAINX commodities (the ids are the table positions).
    ''' </summary>
    <Fact>
    Public Sub NamesAndIdsMapBothWaysAndTheCombosFill()
        Dim lArrExchanges(7) As Integer
        Dim lArrMarkets(7, 10) As Integer
        Dim lArrSegments(7, 10, 6) As Integer
        lArrExchanges(1) = 1 : lArrExchanges(2) = 2 : lArrExchanges(5) = 5
        lArrMarkets(1, 1) = 1 : lArrMarkets(1, 2) = 2 : lArrMarkets(2, 1) = 1 : lArrMarkets(2, 2) = 2 : lArrMarkets(5, 3) = 3
        lArrSegments(1, 1, 1) = 1 : lArrSegments(2, 2, 2) = 2 : lArrSegments(2, 2, 3) = 3 : lArrSegments(5, 3, 5) = 5
        Dim lobjEMS As UtilityEMS = UtilityEMS.GetInstance
        lobjEMS.InitializeEMS(lArrExchanges, lArrMarkets, lArrSegments, 10, 6)

        ' DirectController relays only exchange "5", market "3": INDIAINX commodities.
        Assert.Equal("5", lobjEMS.GetExchangeId("INDIAINX"))
        Assert.Equal("INDIAINX", lobjEMS.GetExchangeString("5"))
        Assert.Equal("3", lobjEMS.GetMarketId("Commodities"))
        Assert.Equal("COMMODITIES", lobjEMS.GetMarketString("3"))
        Assert.Equal("5", lobjEMS.GetSegmentId("COMMFUTURES"))
        Assert.Equal("2", lobjEMS.GetSegmentId("FUTURES"))
        Assert.Equal("COMMFUTURES", lobjEMS.GetSegmentString("5"))
        Assert.Equal("0", lobjEMS.GetExchangeId("NOSUCH"))
        ' An exchange the tables leave out has no name.
        Assert.Equal("", lobjEMS.GetExchangeString("3"))
        Assert.Equal("", lobjEMS.ValidEMSCombination("NSE", "OPTIONS", "DERIVATIVE"))
        Assert.NotEqual("", lobjEMS.ValidEMSCombination("NSE", "EQUITY", "DERIVATIVE"))

        Dim lcboExchange As New ComboBox, lcboMarket As New ComboBox
        lobjEMS.FillExchangeCombo(lcboExchange)
        lobjEMS.FillMarketCombo(lcboMarket, False)
        ' FillExchangeCombo writes "IIBX" over position 1 of the shared table (UtilityEMS.vb).
        Assert.Equal({"All", "IIBX", "NSE", "INDIAINX"}, lcboExchange.Items.Cast(Of String).ToArray())
        Assert.Equal({"EQUITY", "DERIVATIVE", "COMMODITIES"}, lcboMarket.Items.Cast(Of String).ToArray())
    End Sub

End Class
