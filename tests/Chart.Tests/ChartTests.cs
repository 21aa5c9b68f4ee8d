/*
 * Drives a frmChart through its public methods and menu items the way the price feed and a user
 * would, and checks the resulting state of its StockChartX control. Line builds a feed line of 64
 * pipe-separated fields that are "0" except for the ones the chart reads. The first test covers
 * bar building, zoom and the context menu. The second checks how ticks fall into bars, that other
 * tokens are ignored, and the title text shown under the cross hairs.
 */
using System;
using System.Windows.Forms;
using AxSTOCKCHARTXLib;
using Xunit;

namespace Chart.Tests
{
    public class ChartTests
    {
        // A 61 line as the feed sends it: token, exchange, market, volume, LTP and trade time.
        private static string Line(string token, double ltp, long volume, string time)
        {
            string[] f = new string[64];
            for (int i = 0; i < f.Length; i++) f[i] = "0";
            // The price uses the invariant culture, so a decimal point never becomes a comma on a
            // machine with another culture.
            f[0] = "61"; f[2] = "5"; f[3] = "2"; f[4] = token; f[7] = volume.ToString(); f[8] = ltp.ToString(System.Globalization.CultureInfo.InvariantCulture); f[13] = time;
            return string.Join("|", f) + "|";
        }

        [Fact]
        public void ChartOpensForContractBuildsBarsFromTicksAndFollowsItsMenu()
        {
            using (frmChart chart = new frmChart())
            {
                // With 1 as the last argument, the two ticks of each minute (at :05 and :40) fall
                // into one record, so the 40 minutes below give 40 records, numbered 0 to 39.
                chart.SetContract("1001", "5", "2", "ABC FUT", 1);
                chart.Show();
                Application.DoEvents();
                Assert.Equal(new object[] { "Candlestick", "Bar", "Line" }, new System.Collections.ArrayList(chart.cboPriceStyles.Items).ToArray());

                for (int minute = 0; minute < 40; minute++)
                {
                    chart.UpdateRealTime(Line("1001", 100 + minute, 1000 + minute * 10, "10:" + minute + ":05"));
                    chart.UpdateRealTime(Line("1001", 99 + minute, 1005 + minute * 10, "10:" + minute + ":40"));
                }
                AxStockChartX x = chart.StockChartX1;
                Assert.Equal(40, x.RecordCount);
                Assert.Equal(39, x.LastVisibleRecord);

                chart.cboPriceStyles.SelectedIndex = 2;
                Assert.Equal(PriceStyle.Line, x.PriceStyle);
                // Zooming in on 40 records leaves the last 20 visible (20 to 39), and zooming out
                // returns to the whole range.
                chart.tbZoomIn.PerformClick();
                Assert.Equal(20, x.FirstVisibleRecord);
                chart.tbZoomOut.PerformClick();
                Assert.Equal(0, x.FirstVisibleRecord);
                chart.mntCntxtSemiLog.PerformClick();
                Assert.Equal(ScaleType.Semilog, x.ScaleType);
                // Choosing semi-log unchecks the linear item, so the two scale items act as a
                // pair.
                Assert.False(chart.mntCntxtLinera.Checked);
                chart.mntCntxtXG.PerformClick();
                Assert.False(x.XGrid);
                chart.mntCntxtCrossHrs.PerformClick();
                Assert.True(x.CrossHairs);
                chart.mntCntxtFibFan.PerformClick();
                Assert.Equal(LineStudy.FibonacciFan, x.DrawingTool);
                Assert.True(chart.mntCntxtFibFan.Checked);
                chart.Close();
            }
        }

        [Fact]
        public void TicksOfOneIntervalMakeOneBarAndOtherContractsAreLeftOut()
        {
            using (frmChart chart = new frmChart())
            {
                // With 5 here, 9:15:00 to 9:19:59 make one bar and 9:20:00 starts the second, so
                // token 2002's tick at 9:18:00 would only add a bar if it were counted.
                chart.SetContract("1001", "5", "2", "ABC FUT", 5);
                chart.UpdateRealTime(Line("1001", 100, 500, "9:15:00"));
                chart.UpdateRealTime(Line("1001", 104, 520, "9:17:10"));
                chart.UpdateRealTime(Line("2002", 300, 900, "9:18:00"));
                chart.UpdateRealTime(Line("1001", 98, 560, "9:19:59"));
                chart.UpdateRealTime(Line("1001", 101, 600, "9:20:00"));
                Assert.Equal(2, chart.StockChartX1.RecordCount);
                // The first bar: open 100, high 104, low 98, close 98, volume 560 - 500.
                chart.StockChartX1.FirstVisibleRecord = 0;
                chart.StockChartX1.LastVisibleRecord = 0;
                chart.mntCntxtCrossHrs.PerformClick();
                chart.Show();
                Application.DoEvents();
                // OnMouseMove is not public, so it is called through reflection with a point at
                // half the width; the chart then writes that bar's values into the form's title.
                chart.StockChartX1.GetType().GetMethod("OnMouseMove", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(chart.StockChartX1, new object[] { new MouseEventArgs(MouseButtons.None, 0, chart.StockChartX1.Width / 2, 50, 0) });
                Assert.Equal("ABC FUT  09:15  O 100  H 104  L 98  C 98  V 60", chart.Text);
                chart.Close();
            }
        }
    }
}
