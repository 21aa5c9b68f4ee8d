using System.Windows.Forms;
using GUI;

namespace Chart
{
    public partial class frmChart
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ToolStrip _tbMain;
        private cmpCombobox _cboPriceStyles;
        private System.Windows.Forms.Label _lblPriceStyle;
        private System.Windows.Forms.ToolStripButton _tbZoomIn;
        private System.Windows.Forms.ToolStripButton _tbZoomOut;
        private cmpPanel _pnlChart;
        private AxSTOCKCHARTXLib.AxStockChartX _StockChartX1;
        private System.Windows.Forms.ToolStripMenuItem _mntV1;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtSemiLog;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtLinera;
        private System.Windows.Forms.ToolStripMenuItem _mntView2;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtAR;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtAL;
        private System.Windows.Forms.ToolStripMenuItem _MenuItem20;
        private System.Windows.Forms.ToolStripMenuItem _mntVw3;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtXG;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtYG;
        private System.Windows.Forms.ToolStripMenuItem _MenuItem21;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtSD;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtRDS;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtRM;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtXlbls;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtPnlSep;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtPnlBorders;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtDispTiles;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtLBox;
        private System.Windows.Forms.ToolStripMenuItem _MenuItem22;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtCrossHrs;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtLnDrw;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtTrndLn;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtElipse;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtRect;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtSpLns;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtGF;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtFibArcs;
        private System.Windows.Forms.ToolStripMenuItem _mntCntxtFibFan;
        private System.Windows.Forms.ToolStripMenuItem _mntFibRetrc;
        private ContextMenuStrip mnuContext;

        // The controls are assigned through the properties, whose setters attach the handlers.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            tbMain = new ToolStrip();
            tbZoomIn = new ToolStripButton();
            tbZoomOut = new ToolStripButton();
            lblPriceStyle = new Label();
            cboPriceStyles = new cmpCombobox();
            pnlChart = new cmpPanel();
            StockChartX1 = new AxSTOCKCHARTXLib.AxStockChartX();
            mnuContext = new ContextMenuStrip(components);
            mntV1 = new ToolStripMenuItem();
            mntCntxtSemiLog = new ToolStripMenuItem();
            mntCntxtLinera = new ToolStripMenuItem();
            mntView2 = new ToolStripMenuItem();
            mntCntxtAR = new ToolStripMenuItem();
            mntCntxtAL = new ToolStripMenuItem();
            MenuItem20 = new ToolStripMenuItem();
            mntVw3 = new ToolStripMenuItem();
            mntCntxtXG = new ToolStripMenuItem();
            mntCntxtYG = new ToolStripMenuItem();
            MenuItem21 = new ToolStripMenuItem();
            mntCntxtSD = new ToolStripMenuItem();
            mntCntxtRDS = new ToolStripMenuItem();
            mntCntxtRM = new ToolStripMenuItem();
            mntCntxtXlbls = new ToolStripMenuItem();
            mntCntxtPnlSep = new ToolStripMenuItem();
            mntCntxtPnlBorders = new ToolStripMenuItem();
            mntCntxtDispTiles = new ToolStripMenuItem();
            mntCntxtLBox = new ToolStripMenuItem();
            MenuItem22 = new ToolStripMenuItem();
            mntCntxtCrossHrs = new ToolStripMenuItem();
            mntCntxtLnDrw = new ToolStripMenuItem();
            mntCntxtTrndLn = new ToolStripMenuItem();
            mntCntxtElipse = new ToolStripMenuItem();
            mntCntxtRect = new ToolStripMenuItem();
            mntCntxtSpLns = new ToolStripMenuItem();
            mntCntxtGF = new ToolStripMenuItem();
            mntCntxtFibArcs = new ToolStripMenuItem();
            mntCntxtFibFan = new ToolStripMenuItem();
            mntFibRetrc = new ToolStripMenuItem();
            tbMain.SuspendLayout();
            pnlChart.SuspendLayout();
            SuspendLayout();
            //
            // tbMain
            //
            tbMain.Items.AddRange(new ToolStripItem[] { tbZoomIn, tbZoomOut });
            tbMain.Name = "tbMain";
            tbMain.Dock = DockStyle.Top;
            tbZoomIn.Name = "tbZoomIn";
            tbZoomIn.Text = "Zoom In";
            tbZoomOut.Name = "tbZoomOut";
            tbZoomOut.Text = "Zoom Out";
            //
            // lblPriceStyle, cboPriceStyles
            //
            lblPriceStyle.Name = "lblPriceStyle";
            lblPriceStyle.Text = "Price Style";
            lblPriceStyle.AutoSize = true;
            lblPriceStyle.Location = new System.Drawing.Point(150, 5);
            cboPriceStyles.Name = "cboPriceStyles";
            cboPriceStyles.DropDownStyle = ComboBoxStyle.DropDownList;
            cboPriceStyles.Location = new System.Drawing.Point(220, 1);
            cboPriceStyles.Size = new System.Drawing.Size(110, 21);
            //
            // pnlChart, StockChartX1
            //
            pnlChart.Name = "pnlChart";
            pnlChart.Dock = DockStyle.Fill;
            pnlChart.Controls.Add(StockChartX1);
            StockChartX1.Name = "StockChartX1";
            StockChartX1.Dock = DockStyle.Fill;
            StockChartX1.XGrid = true;
            StockChartX1.YGrid = true;
            StockChartX1.RealTimeScroll = true;
            StockChartX1.ShowXLabels = true;
            StockChartX1.PanelSeparator = true;
            StockChartX1.DisplayTitles = true;
            //
            // mnuContext and its items
            //
            mnuContext.Name = "mnuContext";
            mnuContext.Items.AddRange(new ToolStripItem[] { mntV1, mntView2, MenuItem20, mntVw3, MenuItem21, mntCntxtSD, mntCntxtRDS, mntCntxtRM, mntCntxtXlbls, mntCntxtPnlSep, mntCntxtPnlBorders, mntCntxtDispTiles, mntCntxtLBox, MenuItem22, mntCntxtCrossHrs, mntCntxtLnDrw });
            mntV1.DropDownItems.AddRange(new ToolStripItem[] { mntCntxtSemiLog, mntCntxtLinera });
            mntView2.DropDownItems.AddRange(new ToolStripItem[] { mntCntxtAR, mntCntxtAL });
            mntVw3.DropDownItems.AddRange(new ToolStripItem[] { mntCntxtXG, mntCntxtYG });
            mntCntxtLnDrw.DropDownItems.AddRange(new ToolStripItem[] { mntCntxtTrndLn, mntCntxtElipse, mntCntxtRect, mntCntxtSpLns, mntCntxtGF, mntCntxtFibArcs, mntCntxtFibFan, mntFibRetrc });
            mntV1.Name = "mntV1";
            mntV1.Text = "Scale";
            mntCntxtSemiLog.Name = "mntCntxtSemiLog";
            mntCntxtSemiLog.Text = "Semi-log";
            mntCntxtLinera.Name = "mntCntxtLinera";
            mntCntxtLinera.Text = "Linear";
            mntCntxtLinera.Checked = true;
            mntView2.Name = "mntView2";
            mntView2.Text = "Axis";
            mntCntxtAR.Name = "mntCntxtAR";
            mntCntxtAR.Text = "Align Right";
            mntCntxtAR.Checked = true;
            mntCntxtAL.Name = "mntCntxtAL";
            mntCntxtAL.Text = "Align Left";
            MenuItem20.Name = "MenuItem20";
            MenuItem20.Text = "-";
            MenuItem20.Enabled = false;
            mntVw3.Name = "mntVw3";
            mntVw3.Text = "Grid";
            mntCntxtXG.Name = "mntCntxtXG";
            mntCntxtXG.Text = "X Grid";
            mntCntxtXG.Checked = true;
            mntCntxtYG.Name = "mntCntxtYG";
            mntCntxtYG.Text = "Y Grid";
            mntCntxtYG.Checked = true;
            MenuItem21.Name = "MenuItem21";
            MenuItem21.Text = "-";
            MenuItem21.Enabled = false;
            mntCntxtSD.Name = "mntCntxtSD";
            mntCntxtSD.Text = "3D Style";
            mntCntxtRDS.Name = "mntCntxtRDS";
            mntCntxtRDS.Text = "Real-time Scroll";
            mntCntxtRDS.Checked = true;
            mntCntxtRM.Name = "mntCntxtRM";
            mntCntxtRM.Text = "Right Margin";
            mntCntxtXlbls.Name = "mntCntxtXlbls";
            mntCntxtXlbls.Text = "X Labels";
            mntCntxtXlbls.Checked = true;
            mntCntxtPnlSep.Name = "mntCntxtPnlSep";
            mntCntxtPnlSep.Text = "Panel Separator";
            mntCntxtPnlSep.Checked = true;
            mntCntxtPnlBorders.Name = "mntCntxtPnlBorders";
            mntCntxtPnlBorders.Text = "Panel Borders";
            mntCntxtDispTiles.Name = "mntCntxtDispTiles";
            mntCntxtDispTiles.Text = "Display Titles";
            mntCntxtDispTiles.Checked = true;
            mntCntxtLBox.Name = "mntCntxtLBox";
            mntCntxtLBox.Text = "Legend Box";
            MenuItem22.Name = "MenuItem22";
            MenuItem22.Text = "-";
            MenuItem22.Enabled = false;
            mntCntxtCrossHrs.Name = "mntCntxtCrossHrs";
            mntCntxtCrossHrs.Text = "Crosshairs";
            mntCntxtLnDrw.Name = "mntCntxtLnDrw";
            mntCntxtLnDrw.Text = "Line Drawing";
            mntCntxtTrndLn.Name = "mntCntxtTrndLn";
            mntCntxtTrndLn.Text = "Trend Line";
            mntCntxtElipse.Name = "mntCntxtElipse";
            mntCntxtElipse.Text = "Ellipse";
            mntCntxtRect.Name = "mntCntxtRect";
            mntCntxtRect.Text = "Rectangle";
            mntCntxtSpLns.Name = "mntCntxtSpLns";
            mntCntxtSpLns.Text = "Speed Lines";
            mntCntxtGF.Name = "mntCntxtGF";
            mntCntxtGF.Text = "Gann Fan";
            mntCntxtFibArcs.Name = "mntCntxtFibArcs";
            mntCntxtFibArcs.Text = "Fibonacci Arcs";
            mntCntxtFibFan.Name = "mntCntxtFibFan";
            mntCntxtFibFan.Text = "Fibonacci Fan";
            mntFibRetrc.Name = "mntFibRetrc";
            mntFibRetrc.Text = "Fibonacci Retracements";
            //
            // frmChart
            //
            ClientSize = new System.Drawing.Size(640, 420);
            Controls.Add(pnlChart);
            Controls.Add(cboPriceStyles);
            Controls.Add(lblPriceStyle);
            Controls.Add(tbMain);
            cboPriceStyles.BringToFront();
            lblPriceStyle.BringToFront();
            KeyPreview = true;
            Name = "frmChart";
            Text = "Chart";
            tbMain.ResumeLayout(false);
            tbMain.PerformLayout();
            pnlChart.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
