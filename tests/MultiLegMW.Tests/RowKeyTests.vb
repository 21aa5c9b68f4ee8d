Imports MultiLegMW
Imports Xunit

Public Class RowKeyTests

    ''' <summary>A line 61 record: exchange (2), market (3), token (4), best buy (16) and sell (19), key (57).</summary>
    Private Shared Function Line(ByVal token As String, ByVal exchange As String, ByVal market As String, ByVal buy As String, ByVal sell As String, Optional ByVal key As String = "0") As String
        ' All 58 fields start as "0", so index 57 (the key) exists and every field not set below
        ' stays "0".
        Dim fields = Enumerable.Repeat("0", 58).ToArray()
        fields(0) = "61" : fields(2) = exchange : fields(3) = market : fields(4) = token : fields(16) = buy : fields(19) = sell : fields(57) = key
        Return String.Join("|", fields)
    End Function

    <Fact>
    Public Sub RowsFindTheirSecuritiesByTokenExchangeMarketOrByTheKeyOfASecurityWithoutThem()
        ' ID ... FIELD4 (12: the legs) ... NoOfLegs (16), SortType, SortFrequency
        Dim header = String.Join("|", {"1", "1", "W", "0", "", "", "", "", "", "", "", "", "A^5^3,B^2^1", "0", "1", "0", "2", "0", "-1"})
        Dim columns = "C|Columns|2~0|Buy|0|0|16||0~1|Sell|1|1|19||0"
        ' The second line has token, exchange and market all "0", so only its key "77^2^1" can tie
        ' a row to it.
        Dim data = "D|Data|2~" & Line("11", "5", "3", "10", "11") & "~" & Line("0", "0", "0", "20", "21", "77^2^1")
        Dim rows = "R|Rows|1~0|2|1|1|11^5^3|2|1|77^2^1"
        Dim grid As New Global.MultiLegMW.MultiLegMW
        Dim helper As New MarketWatchHelper(String.Join("~", {"0|ok", header, columns, data, rows}), grid, False)

        ' Both securities are found: the first under its token^exchange^market "11^5^3", the
        ' second under its own key.
        Assert.Equal({"11^5^3", "77^2^1"}, helper.MW_Datahash.Keys.Cast(Of String).OrderBy(Function(k) k).ToArray())
        ' Before CurRow is set there is no current row, and getCurrentKey returns Nothing.
        Assert.Null(helper.getCurrentKey(5, 3))
        grid.CurRow = 0
        Assert.Equal("77^2^1", helper.getCurrentKey(2, 1))
        ' True takes the best sell of the row's 5/3 leg (field 19 of the first line, 11). False on
        ' the 2/1 leg takes the best buy (field 16 of the second line, 20).
        Assert.Equal(11.0, helper.getPriceOfCurrentRow(5, 3, True))
        Assert.Equal(20.0, helper.getPriceOfCurrentRow(2, 1, False))
        ' A key with no security behind it gives 0 and does not throw.
        Assert.Equal(0.0, helper.getPrice("99^5^3", True))
    End Sub

End Class
