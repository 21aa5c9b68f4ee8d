// Stands in for the event types of AxSTOCKCHARTXLib, the .NET wrapper of the ActiveX
// stock chart control that frmChart (001_Chart) hosts: one delegate and one argument class per
// event frmChart subscribes to, named as the ActiveX import names them.
namespace AxSTOCKCHARTXLib
{
    public delegate void _DStockChartXEvents_EnumSeriesEventHandler(object sender, _DStockChartXEvents_EnumSeriesEvent e);
    public delegate void _DStockChartXEvents_TrendLinePenetrationEventHandler(object sender, _DStockChartXEvents_TrendLinePenetrationEvent e);
    public delegate void _DStockChartXEvents_ItemLeftClickEventHandler(object sender, _DStockChartXEvents_ItemLeftClickEvent e);
    public delegate void _DStockChartXEvents_MouseMoveEventHandler(object sender, _DStockChartXEvents_MouseMoveEvent e);
    public delegate void _DStockChartXEvents_SelectSeriesEventHandler(object sender, _DStockChartXEvents_SelectSeriesEvent e);
    public delegate void _DStockChartXEvents_UserDrawingCompleteEventHandler(object sender, _DStockChartXEvents_UserDrawingCompleteEvent e);
    public delegate void _DStockChartXEvents_PaintEventHandler(object sender, _DStockChartXEvents_PaintEvent e);
    public delegate void _DStockChartXEvents_ItemDoubleClickEventHandler(object sender, _DStockChartXEvents_ItemDoubleClickEvent e);
    public delegate void _DStockChartXEvents_ItemRightClickEventHandler(object sender, _DStockChartXEvents_ItemRightClickEvent e);
    public delegate void _DStockChartXEvents_EnumIndicatorEventHandler(object sender, _DStockChartXEvents_EnumIndicatorEvent e);
    public delegate void _DStockChartXEvents_EnumPriceStyleEventHandler(object sender, _DStockChartXEvents_EnumPriceStyleEvent e);

    /// <summary>One series of the chart, raised once per series by EnumSeries.</summary>
    public class _DStockChartXEvents_EnumSeriesEvent
    {
        public string name;
        public _DStockChartXEvents_EnumSeriesEvent(string name) { this.name = name; }
    }

    /// <summary>The last close crossed a drawn trend line; direction 1 upward, -1 downward.</summary>
    public class _DStockChartXEvents_TrendLinePenetrationEvent
    {
        public string name;
        public int direction;
        public _DStockChartXEvents_TrendLinePenetrationEvent(string name, int direction) { this.name = name; this.direction = direction; }
    }

    /// <summary>A left click on a drawn object.</summary>
    public class _DStockChartXEvents_ItemLeftClickEvent
    {
        public string name;
        public _DStockChartXEvents_ItemLeftClickEvent(string name) { this.name = name; }
    }

    /// <summary>The mouse moved over the chart: its point and the record under it (-1 for none).</summary>
    public class _DStockChartXEvents_MouseMoveEvent
    {
        public int x;
        public int y;
        public int record;
        public _DStockChartXEvents_MouseMoveEvent(int x, int y, int record) { this.x = x; this.y = y; this.record = record; }
    }

    /// <summary>A click on the price series.</summary>
    public class _DStockChartXEvents_SelectSeriesEvent
    {
        public string name;
        public _DStockChartXEvents_SelectSeriesEvent(string name) { this.name = name; }
    }

    /// <summary>The user finished drawing the line study of the given type under the given name.</summary>
    public class _DStockChartXEvents_UserDrawingCompleteEvent
    {
        public LineStudy studyType;
        public string name;
        public _DStockChartXEvents_UserDrawingCompleteEvent(LineStudy studyType, string name) { this.studyType = studyType; this.name = name; }
    }

    /// <summary>The chart has been painted.</summary>
    public class _DStockChartXEvents_PaintEvent
    {
    }

    /// <summary>A double click on a drawn object.</summary>
    public class _DStockChartXEvents_ItemDoubleClickEvent
    {
        public string name;
        public _DStockChartXEvents_ItemDoubleClickEvent(string name) { this.name = name; }
    }

    /// <summary>A right click on the chart, on a drawn object (name) or on the chart itself (empty name).</summary>
    public class _DStockChartXEvents_ItemRightClickEvent
    {
        public string name;
        public int x;
        public int y;
        public _DStockChartXEvents_ItemRightClickEvent(string name, int x, int y) { this.name = name; this.x = x; this.y = y; }
    }

    /// <summary>One indicator type; the stand-in draws no indicators and so raises none.</summary>
    public class _DStockChartXEvents_EnumIndicatorEvent
    {
        public string name;
    }

    /// <summary>One price style, raised once per style by EnumPriceStyles.</summary>
    public class _DStockChartXEvents_EnumPriceStyleEvent
    {
        public PriceStyle priceStyle;
        public string name;
        public _DStockChartXEvents_EnumPriceStyleEvent(PriceStyle priceStyle, string name) { this.priceStyle = priceStyle; this.name = name; }
    }

    public enum PriceStyle { Candlestick, Bar, Line }
    public enum ScaleType { Linear, Semilog }
    public enum ScaleAlignment { Right, Left }
    public enum LineStudy { None, TrendLine, Ellipse, Rectangle, SpeedLines, GannFan, FibonacciArcs, FibonacciFan, FibonacciRetracements }
}
