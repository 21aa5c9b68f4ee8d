/*
 * Builds a live intraday chart from market watch lines and handles the form, toolbar, context menu
 * and chart control events. UpdateRealTime runs on the feed's thread. It keeps only lines for the
 * contract set by SetContract and adds each tick to the list for the current interval. When a tick
 * falls in a later interval, it moves the finished bar to the completed list. It then passes a
 * copy of the live bar to ShowBar on the UI thread, which appends or edits the chart's last bar.
 * UpdateRealTime, the mouse-move handler and the Closed handler share both lists, the volume
 * baseline and the bar index under one lock object. A zero interval length, as before SetContract,
 * makes every line be ignored.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using AxSTOCKCHARTXLib;

namespace Chart
{
    public partial class frmChart
    {
        private bool mblnIsTechnicalChart, mblnIsDefault, mblnUseDefaultColors;
        /// <summary>
        /// mintIntraDayDiv is the bar length in minutes; currentBar is the chart index of the bar
        /// being built.
        /// </summary>
        private int currentBar, mintMax, mintMean, mintMin, mintReg, mintSD, mintSelectedSeries, mintRowCount, mintIntraDayDiv, mintChartType;
        private string[,] vArray;
        private object mobjLockObject;
        /// <summary>
        /// mobjDividedData holds finished bars in time order. mobjRealTimeTempIntervalData holds
        /// each tick of the bar being built as a BarData: its four prices all equal the tick price,
        /// and its Volume is the day's cumulative volume at that tick. Every access shown here
        /// takes mobjLockObject.
        /// </summary>
        private List<modStartUp.BarData> mobjDividedData, mobjRealTimeTempIntervalData;
        private List<modStartUp.NewsItem> mobjNews;

        /// <summary>
        /// The first three are compared with fields 4, 2 and 3 of each feed line; mstrSymbol only
        /// titles the form and the chart.
        /// </summary>
        private string mstrToken, mstrExchangeId, mstrMarketId, mstrSymbol;
        // Cumulative volume of the day when the bar being built began.
        private double mdblVolumeBefore;

        /// <summary>
        /// Sets the contract the chart shows (its token, exchange and market as the feed's 61 lines
        /// name them) and the minutes of each intraday bar.
        /// </summary>
        public void SetContract(string pstrToken, string pstrExchangeId, string pstrMarketId, string pstrSymbol, int pintIntraDayDiv)
        {
            mstrToken = pstrToken;
            mstrExchangeId = pstrExchangeId;
            mstrMarketId = pstrMarketId;
            mstrSymbol = pstrSymbol;
            // A length of zero or less makes UpdateRealTime drop every line, which also keeps
            // IntervalStart from taking a remainder by zero.
            mintIntraDayDiv = pintIntraDayDiv;
            Text = pstrSymbol;
            StockChartX1.Symbol = pstrSymbol;
        }

        /// <summary>
        /// Takes a market watch line (61) from the feed; a tick of this chart's contract goes into
        /// the intraday bar of its interval, and a tick of a later interval starts a new bar. May
        /// be called from any thread.
        /// </summary>
        public void UpdateRealTime(string pstrMessage)
        {
            string[] lstrFields = pstrMessage.Split('|');
            if (mintIntraDayDiv <= 0 || lstrFields.Length < 14 || lstrFields[0] != "61" || lstrFields[4] != mstrToken
                || lstrFields[2] != mstrExchangeId || lstrFields[3] != mstrMarketId)
                return;
            double ldblLTP, ldblVolume;
            // Field 8 is the traded price; a missing, unreadable or non-positive price drops the
            // line.
            if (!double.TryParse(lstrFields[8], NumberStyles.Float, CultureInfo.InvariantCulture, out ldblLTP) || ldblLTP <= 0)
                return;
            // If field 7 cannot be read the volume stays 0, and the clamp in BuildBar then keeps
            // the bar volume from going negative.
            double.TryParse(lstrFields[7], NumberStyles.Float, CultureInfo.InvariantCulture, out ldblVolume);
            TimeSpan lobjTime;
            // Field 13 is read as a time of day and added to today's date; if it does not parse,
            // the local clock is used.
            DateTime ldtmTick = TimeSpan.TryParse(lstrFields[13], CultureInfo.InvariantCulture, out lobjTime) ? DateTime.Today + lobjTime : DateTime.Now;

            modStartUp.BarData lobjBar;
            bool lblnNewBar;
            lock (mobjLockObject)
            {
                // A form already disposed gets no more bars.
                if (IsDisposed)
                    return;
                // On the first tick, or after the lists are cleared, the baseline is this tick's
                // own cumulative volume, so the new bar starts at zero volume.
                if (mobjRealTimeTempIntervalData.Count == 0)
                    mdblVolumeBefore = ldblVolume;
                else if (IntervalStart(ldtmTick) > mobjRealTimeTempIntervalData[0].BarDate)
                {
                    // With 5-minute bars, a bar dated 10:05 is finished by a tick at 10:11:20,
                    // whose interval starts at 10:10. The last tick's cumulative volume becomes
                    // the new baseline, so the new bar's volume counts from that tick onward.
                    mobjDividedData.Add(BuildBar());
                    mdblVolumeBefore = mobjRealTimeTempIntervalData[mobjRealTimeTempIntervalData.Count - 1].Volume;
                    mobjRealTimeTempIntervalData.Clear();
                }
                modStartUp.BarData lobjTick = new modStartUp.BarData();
                // Every tick of a bar keeps the first tick's date, so a tick stamped earlier than
                // the live bar's interval is folded into it rather than starting a bar.
                lobjTick.BarDate = mobjRealTimeTempIntervalData.Count == 0 ? IntervalStart(ldtmTick) : mobjRealTimeTempIntervalData[0].BarDate;
                lobjTick.Open = lobjTick.High = lobjTick.Low = lobjTick.Close = ldblLTP;
                lobjTick.Volume = ldblVolume;
                mobjRealTimeTempIntervalData.Add(lobjTick);
                // True only for a bar's first tick, which tells ShowBar to append rather than
                // edit.
                lblnNewBar = mobjRealTimeTempIntervalData.Count == 1;
                lobjBar = BuildBar();
                // The live bar's index equals the count of finished bars, e.g. 0 for the first
                // bar.
                currentBar = mobjDividedData.Count;
            }
            // The chart is touched only on the UI thread; BeginInvoke queues the bar without
            // waiting, and because the struct is passed as a copy, later ticks cannot change it.
            if (InvokeRequired)
                BeginInvoke(new Action<modStartUp.BarData, bool>(ShowBar), lobjBar, lblnNewBar);
            else
                ShowBar(lobjBar, lblnNewBar);
        }

        private DateTime IntervalStart(DateTime pdtmTime)
        {
            // Truncates the time to a multiple of the bar length counted from DateTime's zero
            // tick; for lengths that divide a day, such as 15 minutes, 10:37:12 maps to 10:30:00.
            long llngTicks = TimeSpan.FromMinutes(mintIntraDayDiv).Ticks;
            return new DateTime(pdtmTime.Ticks - pdtmTime.Ticks % llngTicks);
        }

        // The bar of the ticks of the current interval (called under the lock).
        private modStartUp.BarData BuildBar()
        {
            // BarData is a struct, so this is a copy: Open stays the first tick's price and the
            // stored ticks are left unchanged. The list must hold at least one tick.
            modStartUp.BarData lobjBar = mobjRealTimeTempIntervalData[0];
            foreach (modStartUp.BarData lobjTick in mobjRealTimeTempIntervalData)
            {
                lobjBar.High = Math.Max(lobjBar.High, lobjTick.High);
                lobjBar.Low = Math.Min(lobjBar.Low, lobjTick.Low);
                lobjBar.Close = lobjTick.Close;
            }
            // Example: a baseline of 12000 and a last cumulative volume of 12450 give 450; if the
            // cumulative figure has dropped, the result is 0.
            lobjBar.Volume = Math.Max(0, mobjRealTimeTempIntervalData[mobjRealTimeTempIntervalData.Count - 1].Volume - mdblVolumeBefore);
            return lobjBar;
        }

        private void ShowBar(modStartUp.BarData pobjBar, bool pblnNewBar)
        {
            // A call queued by BeginInvoke may run after the form has closed.
            if (IsDisposed)
                return;
            // EditLastBar rewrites the chart's last bar, which is the live bar because it was
            // appended on its first tick.
            if (pblnNewBar)
                StockChartX1.AppendBar(pobjBar.BarDate, pobjBar.Open, pobjBar.High, pobjBar.Low, pobjBar.Close, pobjBar.Volume);
            else
                StockChartX1.EditLastBar(pobjBar.Open, pobjBar.High, pobjBar.Low, pobjBar.Close, pobjBar.Volume);
            StockChartX1.Update();
        }

        #region Form events
        private void frmChart_Load(object sender, EventArgs e)
        {
            cboPriceStyles.Items.Clear();
            // Raises EnumPriceStyle once per style, and its handler fills the combo. The chart's
            // current style is then selected by name, and nothing is selected if that name is not
            // listed.
            StockChartX1.EnumPriceStyles();
            cboPriceStyles.SelectedIndex = cboPriceStyles.Items.IndexOf(StockChartX1.PriceStyle.ToString());
        }

        private void frmChart_Activated(object sender, EventArgs e)
        {
            StockChartX1.Focus();
        }

        // The chart is not made smaller than SizeVarition either way.
        private void frmChart_SizeChanged(object sender, EventArgs e)
        {
            // Only a normal window is held to the minimum. Resizing here raises SizeChanged again,
            // and that second call passes the checks.
            if (WindowState != FormWindowState.Normal)
                return;
            if (Width < SizeVarition)
                Width = SizeVarition;
            if (Height < SizeVarition)
                Height = SizeVarition;
        }

        private void frmChart_keyDown(object sender, KeyEventArgs e)
        {
            // Other keys are left unhandled so they still reach the focused control; KeyPreview
            // lets the form see every key first.
            if (e.KeyCode == Keys.Add || e.KeyCode == Keys.Oemplus)
                tbZoomIn_Click(tbZoomIn, EventArgs.Empty);
            else if (e.KeyCode == Keys.Subtract || e.KeyCode == Keys.OemMinus)
                tbZoomOut_Click(tbZoomOut, EventArgs.Empty);
            else if (e.KeyCode == Keys.Escape)
                Close();
            else
                return;
            e.Handled = true;
        }

        // A line study still being chosen is dropped.
        private void frmChart_Closing(object sender, CancelEventArgs e)
        {
            StockChartX1.DrawingTool = LineStudy.None;
        }

        // Ticks that arrive after closing find no data to add to.
        private void frmChart_Closed(object sender, EventArgs e)
        {
            lock (mobjLockObject)
            {
                mobjRealTimeTempIntervalData.Clear();
                mobjDividedData.Clear();
                mobjNews.Clear();
            }
        }
        #endregion

        #region Tool bar and menu
        private void cboPriceStyles_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboPriceStyles.SelectedIndex < 0)
                return;
            // Relies on the names the chart enumerated into the combo being PriceStyle member
            // names.
            StockChartX1.PriceStyle = (PriceStyle)Enum.Parse(typeof(PriceStyle), cboPriceStyles.Text);
            StockChartX1.Update();
        }

        // Zoom in shows half the bars, ending at the same last bar (at least ten).
        private void tbZoomIn_Click(object sender, EventArgs e)
        {
            // Example: records 0 to 99 visible give 100, and the new first record is 99 - 50 + 1 =
            // 50.
            int lintVisible = StockChartX1.LastVisibleRecord - StockChartX1.FirstVisibleRecord + 1;
            if (lintVisible <= 10)
                return;
            StockChartX1.FirstVisibleRecord = StockChartX1.LastVisibleRecord - lintVisible / 2 + 1;
            StockChartX1.Update();
        }

        // Zoom out shows twice the bars, up to all of them.
        private void tbZoomOut_Click(object sender, EventArgs e)
        {
            // Example: records 50 to 99 give 100, so the first record is 99 - 100 + 1 = 0. With 20
            // to 99 the first would be -60, so the view becomes 0 to 159, keeping the doubled
            // width from the start.
            int lintVisible = (StockChartX1.LastVisibleRecord - StockChartX1.FirstVisibleRecord + 1) * 2;
            int lintFirst = StockChartX1.LastVisibleRecord - lintVisible + 1;
            if (lintFirst < 0)
            {
                StockChartX1.FirstVisibleRecord = 0;
                StockChartX1.LastVisibleRecord = lintVisible - 1;
            }
            else
                StockChartX1.FirstVisibleRecord = lintFirst;
            StockChartX1.Update();
        }

        // Scale, axis, grid, label, panel and crosshair items: a scale or axis item is chosen
        // against its pair, every other item turns its setting on or off.
        private void mntCntxtSemiLog_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem lobjItem = (ToolStripMenuItem)sender;
            if (lobjItem == mntCntxtSemiLog || lobjItem == mntCntxtLinera)
            {
                // The chosen item of a pair is checked and its partner unchecked, so one item of
                // each pair stays checked.
                StockChartX1.ScaleType = lobjItem == mntCntxtSemiLog ? ScaleType.Semilog : ScaleType.Linear;
                mntCntxtSemiLog.Checked = lobjItem == mntCntxtSemiLog;
                mntCntxtLinera.Checked = lobjItem == mntCntxtLinera;
            }
            else if (lobjItem == mntCntxtAR || lobjItem == mntCntxtAL)
            {
                StockChartX1.ScaleAlignment = lobjItem == mntCntxtAL ? ScaleAlignment.Left : ScaleAlignment.Right;
                mntCntxtAR.Checked = lobjItem == mntCntxtAR;
                mntCntxtAL.Checked = lobjItem == mntCntxtAL;
            }
            else
            {
                // A toggle item's new check state is the value given to the chart; Right Margin
                // sets 40 or 0.
                bool lblnOn = !lobjItem.Checked;
                lobjItem.Checked = lblnOn;
                if (lobjItem == mntCntxtXG) StockChartX1.XGrid = lblnOn;
                else if (lobjItem == mntCntxtYG) StockChartX1.YGrid = lblnOn;
                else if (lobjItem == mntCntxtSD) StockChartX1.ThreeDStyle = lblnOn;
                else if (lobjItem == mntCntxtRDS) StockChartX1.RealTimeScroll = lblnOn;
                else if (lobjItem == mntCntxtRM) StockChartX1.RightMargin = lblnOn ? 40 : 0;
                else if (lobjItem == mntCntxtXlbls) StockChartX1.ShowXLabels = lblnOn;
                else if (lobjItem == mntCntxtPnlSep) StockChartX1.PanelSeparator = lblnOn;
                else if (lobjItem == mntCntxtPnlBorders) StockChartX1.PanelBorders = lblnOn;
                else if (lobjItem == mntCntxtDispTiles) StockChartX1.DisplayTitles = lblnOn;
                else if (lobjItem == mntCntxtLBox) StockChartX1.LegendBox = lblnOn;
                else if (lobjItem == mntCntxtCrossHrs) StockChartX1.CrossHairs = lblnOn;
            }
            StockChartX1.Update();
        }

        // The drawing tool chosen is set on the chart, which draws it with the next drag; the
        // item stays checked until the drawing is complete.
        private void mntCntxtTrndLn_Click(object sender, EventArgs e)
        {
            // A sender that is not one of the eight drawing items leaves None, which turns drawing
            // off.
            LineStudy lobjTool = LineStudy.None;
            if (sender == mntCntxtTrndLn) lobjTool = LineStudy.TrendLine;
            else if (sender == mntCntxtElipse) lobjTool = LineStudy.Ellipse;
            else if (sender == mntCntxtRect) lobjTool = LineStudy.Rectangle;
            else if (sender == mntCntxtSpLns) lobjTool = LineStudy.SpeedLines;
            else if (sender == mntCntxtGF) lobjTool = LineStudy.GannFan;
            else if (sender == mntCntxtFibArcs) lobjTool = LineStudy.FibonacciArcs;
            else if (sender == mntCntxtFibFan) lobjTool = LineStudy.FibonacciFan;
            else if (sender == mntFibRetrc) lobjTool = LineStudy.FibonacciRetracements;
            // Only the chosen item ends up checked.
            foreach (ToolStripMenuItem lobjItem in mntCntxtLnDrw.DropDownItems)
                lobjItem.Checked = lobjItem == sender;
            StockChartX1.DrawingTool = lobjTool;
        }
        #endregion

        #region Chart events
        private void StockChartX1_EnumPriceStyle(object sender, _DStockChartXEvents_EnumPriceStyleEvent e)
        {
            cboPriceStyles.Items.Add(e.name);
        }

        private void StockChartX1_UserDrawingComplete(object sender, _DStockChartXEvents_UserDrawingCompleteEvent e)
        {
            foreach (ToolStripMenuItem lobjItem in mntCntxtLnDrw.DropDownItems)
                lobjItem.Checked = false;
        }

        private void StockChartX1_ItemRightClick(object sender, _DStockChartXEvents_ItemRightClickEvent e)
        {
            // e.x and e.y are used as coordinates within the chart control.
            mnuContext.Show(StockChartX1, e.x, e.y);
        }

        private void StockChartX1_OnLButtonDown(object sender, EventArgs e)
        {
            mnuContext.Close();
        }

        // With the crosshairs on, the title shows the bar under the mouse.
        private void StockChartX1_MouseMoveEvent(object sender, _DStockChartXEvents_MouseMoveEvent e)
        {
            // Nothing happens unless Crosshairs is checked, and negative records are ignored.
            if (!mntCntxtCrossHrs.Checked || e.record < 0)
                return;
            modStartUp.BarData lobjBar;
            lock (mobjLockObject)
            {
                // A finished bar is read from its list, and the live bar is rebuilt from its
                // ticks. Any other record leaves the title unchanged.
                if (e.record < mobjDividedData.Count)
                    lobjBar = mobjDividedData[e.record];
                else if (e.record == currentBar && mobjRealTimeTempIntervalData.Count > 0)
                    lobjBar = BuildBar();
                else
                    return;
            }
            // The time is the bar's start as hours and minutes; prices and volume use the default
            // number format of the current culture.
            Text = string.Format("{0}  {1:HH:mm}  O {2}  H {3}  L {4}  C {5}  V {6}", mstrSymbol, lobjBar.BarDate, lobjBar.Open, lobjBar.High, lobjBar.Low, lobjBar.Close, lobjBar.Volume);
        }

        private void StockChartX1_TrendLinePenetration(object sender, _DStockChartXEvents_TrendLinePenetrationEvent e)
        {
            // A positive direction reads as crossing above; zero or negative reads as crossing
            // below.
            Text = mstrSymbol + (e.direction > 0 ? "  crossed above " : "  crossed below ") + e.name;
        }

        private void StockChartX1_SelectSeries(object sender, _DStockChartXEvents_SelectSeriesEvent e)
        {
            mintSelectedSeries = 1;
        }

        // The chart has no indicators, dialogs or info panel of its own, and nothing follows a
        // click on a drawn object or a repaint.
        private void StockChartX1_EnumSeriesEvent(object sender, _DStockChartXEvents_EnumSeriesEvent e) { }
        private void StockChartX1_EnumIndicator(object sender, _DStockChartXEvents_EnumIndicatorEvent e) { }
        private void StockChartX1_HideDialog(object sender, EventArgs e) { }
        private void StockChartX1_ShowDialog(object sender, EventArgs e) { }
        private void StockChartX1_ShowInfoPanel(object sender, EventArgs e) { }
        private void StockChartX1_Validated(object sender, EventArgs e) { }
        private void StockChartX1_GotFocus(object sender, EventArgs e) { }
        private void StockChartX1_ItemLeftClick(object sender, _DStockChartXEvents_ItemLeftClickEvent e) { }
        private void StockChartX1_ItemDoubleClick(object sender, _DStockChartXEvents_ItemDoubleClickEvent e) { }
        private void StockChartX1_PaintEvent(object sender, _DStockChartXEvents_PaintEvent e) { }
        #endregion
    }
}
