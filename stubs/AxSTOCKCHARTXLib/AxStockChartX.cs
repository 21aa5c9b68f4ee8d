// Stands in for AxSTOCKCHARTXLib.AxStockChartX, the ActiveX stock chart control
// (a renderer) that frmChart (001_Chart) hosts. An ActiveX control (AxHost) cannot be shown under
// Mono, so this is a plain Control holding only the members frmChart uses: it keeps the bars it is
// given and draws them in the price style, scale, axes, grid, labels and crosshairs it is set to,
// lets the user draw the line study chosen and raises the chart events frmChart listens to.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace AxSTOCKCHARTXLib
{
    /// <summary>
    /// Keeps a list of price bars and of user-drawn line studies, and paints the bars from the
    /// first to the last visible record, with a volume strip below the price area. Each paint first
    /// recomputes the plot rectangle and the padded price range of the visible bars. The
    /// record-to-pixel and price-to-pixel mappings read that rectangle and range, so mouse hit
    /// tests and new studies use the layout of the last paint. AppendBar moves the visible window
    /// on when real-time scroll is set and the view ends at the last bar, then checks the last two
    /// closes against each trend line.
    /// </summary>
    public class AxStockChartX : Control
    {
        private struct Bar
        {
            public DateTime Date;
            public double Open, High, Low, Close, Volume;
        }

        private class Study
        {
            public LineStudy Type;
            public string Name;
            public double Record1, Price1, Record2, Price2;
        }

        private const int AXIS_WIDTH = 60;
        private const int LABEL_HEIGHT = 16;
        private static readonly double[] FIB_LEVELS = { 0.382, 0.5, 0.618 };

        private readonly List<Bar> mobjBars = new List<Bar>();
        private readonly List<Study> mobjStudies = new List<Study>();
        private int mintFirstVisible;
        private int mintLastVisible = -1;
        private Point? mobjDragStart;
        private Point mobjMouse = new Point(-1, -1);
        private Rectangle mobjPlot;
        private double mdblMin, mdblMax;

        public event _DStockChartXEvents_EnumSeriesEventHandler EnumSeriesEvent;
        public event _DStockChartXEvents_TrendLinePenetrationEventHandler TrendLinePenetration;
        public event EventHandler HideDialog;
        public event EventHandler ShowInfoPanel;
        public event EventHandler ShowDialog;
        public event EventHandler OnLButtonDown;
        public event _DStockChartXEvents_ItemLeftClickEventHandler ItemLeftClick;
        public event _DStockChartXEvents_MouseMoveEventHandler MouseMoveEvent;
        public event _DStockChartXEvents_SelectSeriesEventHandler SelectSeries;
        public event _DStockChartXEvents_UserDrawingCompleteEventHandler UserDrawingComplete;
        public event _DStockChartXEvents_PaintEventHandler PaintEvent;
        public event _DStockChartXEvents_ItemDoubleClickEventHandler ItemDoubleClick;
        public event _DStockChartXEvents_ItemRightClickEventHandler ItemRightClick;
        public event _DStockChartXEvents_EnumIndicatorEventHandler EnumIndicator;
        public event _DStockChartXEvents_EnumPriceStyleEventHandler EnumPriceStyle;

        public AxStockChartX()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
        }

        public PriceStyle PriceStyle { get; set; }
        public ScaleType ScaleType { get; set; }
        public ScaleAlignment ScaleAlignment { get; set; }
        public bool XGrid { get; set; }
        public bool YGrid { get; set; }
        public bool ThreeDStyle { get; set; }
        /// <summary>When set, a view showing the last bar moves on as bars are appended.</summary>
        public bool RealTimeScroll { get; set; }
        public int RightMargin { get; set; }
        public bool ShowXLabels { get; set; }
        public bool PanelSeparator { get; set; }
        public bool PanelBorders { get; set; }
        public bool DisplayTitles { get; set; }
        public bool LegendBox { get; set; }
        public bool CrossHairs { get; set; }
        public string Symbol { get; set; }
        /// <summary>The line study the next drag of the left button draws; None once it is drawn.</summary>
        public LineStudy DrawingTool { get; set; }

        public int RecordCount => mobjBars.Count;

        public int FirstVisibleRecord
        {
            get => mintFirstVisible;
            set => mintFirstVisible = Math.Max(0, Math.Min(value, mobjBars.Count - 1));
        }

        public int LastVisibleRecord
        {
            get => mintLastVisible;
            set => mintLastVisible = Math.Max(mintFirstVisible, Math.Min(value, mobjBars.Count - 1));
        }

        /// <summary>Raises EnumPriceStyle once for every price style the chart draws.</summary>
        public void EnumPriceStyles()
        {
            foreach (PriceStyle lobjStyle in Enum.GetValues(typeof(PriceStyle)))
                EnumPriceStyle?.Invoke(this, new _DStockChartXEvents_EnumPriceStyleEvent(lobjStyle, lobjStyle.ToString()));
        }

        public void AppendBar(DateTime pdtmDate, double pdblOpen, double pdblHigh, double pdblLow, double pdblClose, double pdblVolume)
        {
            bool lblnAtEnd = mintLastVisible == mobjBars.Count - 1;
            mobjBars.Add(new Bar { Date = pdtmDate, Open = pdblOpen, High = pdblHigh, Low = pdblLow, Close = pdblClose, Volume = pdblVolume });
            if (mintLastVisible < 0 || (lblnAtEnd && RealTimeScroll))
            {
                mintLastVisible = mobjBars.Count - 1;
                if (mintFirstVisible > 0)
                    mintFirstVisible += 1;
            }
            CheckPenetration();
        }

        /// <summary>Changes the last bar (the bar still being built).</summary>
        public void EditLastBar(double pdblOpen, double pdblHigh, double pdblLow, double pdblClose, double pdblVolume)
        {
            if (mobjBars.Count == 0)
                return;
            Bar lobjBar = mobjBars[mobjBars.Count - 1];
            lobjBar.Open = pdblOpen; lobjBar.High = pdblHigh; lobjBar.Low = pdblLow; lobjBar.Close = pdblClose; lobjBar.Volume = pdblVolume;
            mobjBars[mobjBars.Count - 1] = lobjBar;
        }

        /// <summary>Redraws the chart.</summary>
        public new void Update()
        {
            Invalidate();
        }

        // A trend line is penetrated when the closes of the two last bars lie on its two sides.
        private void CheckPenetration()
        {
            int n = mobjBars.Count;
            if (n < 2)
                return;
            foreach (Study lobjStudy in mobjStudies)
            {
                if (lobjStudy.Type != LineStudy.TrendLine || lobjStudy.Record1 == lobjStudy.Record2)
                    continue;
                double ldblSlope = (lobjStudy.Price2 - lobjStudy.Price1) / (lobjStudy.Record2 - lobjStudy.Record1);
                double ldblBefore = mobjBars[n - 2].Close - (lobjStudy.Price1 + ldblSlope * (n - 2 - lobjStudy.Record1));
                double ldblAfter = mobjBars[n - 1].Close - (lobjStudy.Price1 + ldblSlope * (n - 1 - lobjStudy.Record1));
                if (ldblBefore <= 0 && ldblAfter > 0)
                    TrendLinePenetration?.Invoke(this, new _DStockChartXEvents_TrendLinePenetrationEvent(lobjStudy.Name, 1));
                else if (ldblBefore >= 0 && ldblAfter < 0)
                    TrendLinePenetration?.Invoke(this, new _DStockChartXEvents_TrendLinePenetrationEvent(lobjStudy.Name, -1));
            }
        }

        #region Coordinates
        private int VisibleCount => mintLastVisible < mintFirstVisible ? 0 : mintLastVisible - mintFirstVisible + 1;

        private double Scale(double pdblPrice)
        {
            return ScaleType == ScaleType.Semilog ? Math.Log(Math.Max(pdblPrice, 1e-9)) : pdblPrice;
        }

        private float PriceToY(double pdblPrice)
        {
            double ldblRange = Scale(mdblMax) - Scale(mdblMin);
            if (ldblRange <= 0) ldblRange = 1;
            return (float)(mobjPlot.Bottom - (Scale(pdblPrice) - Scale(mdblMin)) / ldblRange * mobjPlot.Height);
        }

        private double YToPrice(int y)
        {
            double ldblRange = Scale(mdblMax) - Scale(mdblMin);
            double ldblScaled = Scale(mdblMin) + (mobjPlot.Bottom - y) * ldblRange / Math.Max(1, mobjPlot.Height);
            return ScaleType == ScaleType.Semilog ? Math.Exp(ldblScaled) : ldblScaled;
        }

        private float BarWidth => (float)(mobjPlot.Width - RightMargin) / Math.Max(1, VisibleCount);

        private float RecordToX(double pdblRecord)
        {
            return (float)(mobjPlot.Left + (pdblRecord - mintFirstVisible + 0.5) * BarWidth);
        }

        private double XToRecord(int x)
        {
            return (x - mobjPlot.Left) / BarWidth - 0.5 + mintFirstVisible;
        }

        private void Layout(out Rectangle pobjVolume)
        {
            Rectangle lobjArea = ClientRectangle;
            int lintTop = DisplayTitles ? LABEL_HEIGHT : 2;
            int lintBottom = ShowXLabels ? LABEL_HEIGHT : 2;
            int lintLeft = ScaleAlignment == ScaleAlignment.Left ? AXIS_WIDTH : 2;
            int lintRight = ScaleAlignment == ScaleAlignment.Right ? AXIS_WIDTH : 2;
            int lintHeight = Math.Max(10, lobjArea.Height - lintTop - lintBottom);
            int lintVolume = lintHeight / 5;
            mobjPlot = new Rectangle(lintLeft, lintTop, Math.Max(10, lobjArea.Width - lintLeft - lintRight), lintHeight - lintVolume);
            pobjVolume = new Rectangle(mobjPlot.Left, mobjPlot.Bottom, mobjPlot.Width, lintVolume);
            mdblMin = double.MaxValue; mdblMax = double.MinValue;
            for (int i = mintFirstVisible; i <= mintLastVisible; i++)
            {
                mdblMin = Math.Min(mdblMin, mobjBars[i].Low);
                mdblMax = Math.Max(mdblMax, mobjBars[i].High);
            }
            if (mdblMin > mdblMax) { mdblMin = 0; mdblMax = 1; }
            double ldblPad = (mdblMax - mdblMin) * 0.05;
            if (ldblPad == 0) ldblPad = Math.Max(Math.Abs(mdblMax) * 0.01, 0.01);
            mdblMin = ScaleType == ScaleType.Semilog ? Math.Max(mdblMin - ldblPad, mdblMin / 2) : mdblMin - ldblPad;
            mdblMax += ldblPad;
        }
        #endregion

        #region Drawing
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            Rectangle lobjVolume;
            Layout(out lobjVolume);
            using (Pen lobjGrid = new Pen(Color.Gainsboro))
            using (Font lobjFont = new Font(FontFamily.GenericSansSerif, 7.5f))
            {
                int lintAxisX = ScaleAlignment == ScaleAlignment.Right ? mobjPlot.Right + 2 : 2;
                for (int i = 0; i <= 5; i++)
                {
                    float y = mobjPlot.Top + i * mobjPlot.Height / 5f;
                    if (YGrid) g.DrawLine(lobjGrid, mobjPlot.Left, y, mobjPlot.Right, y);
                    g.DrawString(YToPrice((int)y).ToString("0.00"), lobjFont, Brushes.Black, lintAxisX, y - 6);
                }
                int lintStep = Math.Max(1, VisibleCount / 6);
                for (int i = mintFirstVisible; i <= mintLastVisible; i += lintStep)
                {
                    float x = RecordToX(i);
                    if (XGrid) g.DrawLine(lobjGrid, x, mobjPlot.Top, x, lobjVolume.Bottom);
                    if (ShowXLabels) g.DrawString(mobjBars[i].Date.ToString("HH:mm"), lobjFont, Brushes.Black, x - 12, lobjVolume.Bottom + 1);
                }
                if (DisplayTitles && Symbol != null) g.DrawString(Symbol, Font, Brushes.Black, mobjPlot.Left, 1);
                DrawBars(g, lobjVolume);
                foreach (Study lobjStudy in mobjStudies) DrawStudy(g, lobjStudy);
                if (PanelSeparator) g.DrawLine(Pens.DimGray, mobjPlot.Left, mobjPlot.Bottom, mobjPlot.Right, mobjPlot.Bottom);
                if (PanelBorders) { g.DrawRectangle(Pens.Black, mobjPlot); g.DrawRectangle(Pens.Black, lobjVolume); }
                if (LegendBox && mintLastVisible >= 0)
                {
                    Bar b = mobjBars[mintLastVisible];
                    string lstrLegend = string.Format("O {0}  H {1}  L {2}  C {3}  V {4}", b.Open, b.High, b.Low, b.Close, b.Volume);
                    SizeF lobjSize = g.MeasureString(lstrLegend, lobjFont);
                    g.FillRectangle(Brushes.LightYellow, mobjPlot.Left + 4, mobjPlot.Top + 4, lobjSize.Width, lobjSize.Height);
                    g.DrawString(lstrLegend, lobjFont, Brushes.Black, mobjPlot.Left + 4, mobjPlot.Top + 4);
                }
                if (CrossHairs && ClientRectangle.Contains(mobjMouse))
                {
                    g.DrawLine(Pens.Gray, mobjMouse.X, mobjPlot.Top, mobjMouse.X, lobjVolume.Bottom);
                    g.DrawLine(Pens.Gray, mobjPlot.Left, mobjMouse.Y, mobjPlot.Right, mobjMouse.Y);
                }
            }
            PaintEvent?.Invoke(this, new _DStockChartXEvents_PaintEvent());
        }

        private void DrawBars(Graphics g, Rectangle pobjVolume)
        {
            double ldblMaxVolume = 1;
            for (int i = mintFirstVisible; i <= mintLastVisible; i++) ldblMaxVolume = Math.Max(ldblMaxVolume, mobjBars[i].Volume);
            float lsngHalf = Math.Max(1f, BarWidth * 0.35f);
            PointF? lobjPrevious = null;
            for (int i = mintFirstVisible; i <= mintLastVisible; i++)
            {
                Bar b = mobjBars[i];
                float x = RecordToX(i);
                float lsngVolume = (float)(b.Volume / ldblMaxVolume * (pobjVolume.Height - 2));
                g.FillRectangle(Brushes.SteelBlue, x - lsngHalf, pobjVolume.Bottom - lsngVolume, lsngHalf * 2, lsngVolume);
                float yO = PriceToY(b.Open), yH = PriceToY(b.High), yL = PriceToY(b.Low), yC = PriceToY(b.Close);
                Pen lobjPen = b.Close >= b.Open ? Pens.Green : Pens.Red;
                switch (PriceStyle)
                {
                    case PriceStyle.Candlestick:
                        if (ThreeDStyle) g.FillRectangle(Brushes.LightGray, x - lsngHalf + 2, Math.Min(yO, yC) + 2, lsngHalf * 2, Math.Max(1, Math.Abs(yO - yC)));
                        g.DrawLine(lobjPen, x, yH, x, yL);
                        g.FillRectangle(b.Close >= b.Open ? Brushes.Green : Brushes.Red, x - lsngHalf, Math.Min(yO, yC), lsngHalf * 2, Math.Max(1, Math.Abs(yO - yC)));
                        break;
                    case PriceStyle.Bar:
                        g.DrawLine(lobjPen, x, yH, x, yL);
                        g.DrawLine(lobjPen, x - lsngHalf, yO, x, yO);
                        g.DrawLine(lobjPen, x, yC, x + lsngHalf, yC);
                        break;
                    case PriceStyle.Line:
                        if (lobjPrevious.HasValue) g.DrawLine(Pens.Blue, lobjPrevious.Value, new PointF(x, yC));
                        lobjPrevious = new PointF(x, yC);
                        break;
                }
            }
        }

        private void DrawStudy(Graphics g, Study s)
        {
            PointF a = new PointF(RecordToX(s.Record1), PriceToY(s.Price1));
            PointF b = new PointF(RecordToX(s.Record2), PriceToY(s.Price2));
            RectangleF r = RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y));
            Pen p = Pens.DarkOrange;
            switch (s.Type)
            {
                case LineStudy.TrendLine: g.DrawLine(p, a, b); break;
                case LineStudy.Ellipse: g.DrawEllipse(p, r); break;
                case LineStudy.Rectangle: g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height); break;
                case LineStudy.SpeedLines:
                    foreach (double f in new[] { 1d, 2d / 3, 1d / 3 }) g.DrawLine(p, a, new PointF(b.X, a.Y + (float)((b.Y - a.Y) * f)));
                    break;
                case LineStudy.GannFan:
                    foreach (double f in new[] { 0.5, 1d, 2d }) g.DrawLine(p, a, new PointF(b.X, a.Y + (float)((b.Y - a.Y) * f)));
                    break;
                case LineStudy.FibonacciFan:
                    foreach (double f in FIB_LEVELS) g.DrawLine(p, a, new PointF(b.X, b.Y - (float)((b.Y - a.Y) * f)));
                    break;
                case LineStudy.FibonacciArcs:
                    double d = Math.Sqrt((b.X - a.X) * (b.X - a.X) + (b.Y - a.Y) * (b.Y - a.Y));
                    foreach (double f in FIB_LEVELS)
                    {
                        float rad = (float)(d * f);
                        g.DrawArc(p, b.X - rad, b.Y - rad, rad * 2, rad * 2, a.Y < b.Y ? 180 : 0, 180);
                    }
                    break;
                case LineStudy.FibonacciRetracements:
                    foreach (double f in new[] { 0d, 0.382, 0.5, 0.618, 1d })
                    {
                        float y = b.Y + (float)((a.Y - b.Y) * f);
                        g.DrawLine(p, r.Left, y, mobjPlot.Right, y);
                    }
                    break;
            }
        }
        #endregion

        #region Mouse
        private Study HitStudy(Point pobjPoint)
        {
            foreach (Study s in mobjStudies)
            {
                RectangleF r = RectangleF.FromLTRB(Math.Min(RecordToX(s.Record1), RecordToX(s.Record2)) - 3, Math.Min(PriceToY(s.Price1), PriceToY(s.Price2)) - 3,
                    Math.Max(RecordToX(s.Record1), RecordToX(s.Record2)) + 3, Math.Max(PriceToY(s.Price1), PriceToY(s.Price2)) + 3);
                if (r.Contains(pobjPoint)) return s;
            }
            return null;
        }

        private int RecordAt(int x)
        {
            int lintRecord = (int)Math.Round(XToRecord(x));
            return lintRecord >= mintFirstVisible && lintRecord <= mintLastVisible ? lintRecord : -1;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            OnLButtonDown?.Invoke(this, EventArgs.Empty);
            if (DrawingTool != LineStudy.None) mobjDragStart = e.Location;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            Study lobjHit = HitStudy(e.Location);
            if (e.Button == MouseButtons.Right)
            {
                ItemRightClick?.Invoke(this, new _DStockChartXEvents_ItemRightClickEvent(lobjHit?.Name ?? "", e.X, e.Y));
                return;
            }
            if (e.Button != MouseButtons.Left) return;
            if (mobjDragStart.HasValue)
            {
                Point a = mobjDragStart.Value;
                mobjDragStart = null;
                Study s = new Study { Type = DrawingTool, Name = DrawingTool + "" + (mobjStudies.Count + 1),
                    Record1 = XToRecord(a.X), Price1 = YToPrice(a.Y), Record2 = XToRecord(e.X), Price2 = YToPrice(e.Y) };
                mobjStudies.Add(s);
                DrawingTool = LineStudy.None;
                Invalidate();
                UserDrawingComplete?.Invoke(this, new _DStockChartXEvents_UserDrawingCompleteEvent(s.Type, s.Name));
            }
            else if (lobjHit != null)
                ItemLeftClick?.Invoke(this, new _DStockChartXEvents_ItemLeftClickEvent(lobjHit.Name));
            else if (RecordAt(e.X) >= 0)
            {
                Bar b = mobjBars[RecordAt(e.X)];
                if (e.Y >= PriceToY(b.High) - 3 && e.Y <= PriceToY(b.Low) + 3)
                    SelectSeries?.Invoke(this, new _DStockChartXEvents_SelectSeriesEvent(Symbol + ".Close"));
            }
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            Study lobjHit = HitStudy(e.Location);
            if (lobjHit != null)
                ItemDoubleClick?.Invoke(this, new _DStockChartXEvents_ItemDoubleClickEvent(lobjHit.Name));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            mobjMouse = e.Location;
            if (CrossHairs) Invalidate();
            MouseMoveEvent?.Invoke(this, new _DStockChartXEvents_MouseMoveEvent(e.X, e.Y, RecordAt(e.X)));
        }
        #endregion
    }
}
