/*
 * Hosts an AxStockChartX chart control together with a toolbar, a price-style combo box and a set
 * of context menu items, and sets up the form's construction, disposal and the properties that
 * bind each child control's events to the form's handlers. The constructor subscribes the form's
 * own lifecycle and keyboard events, records the instance in a static weak-reference list, seeds
 * the chart state fields and only then calls InitializeComponent. Assigning a control to one of
 * the properties runs a setter that detaches the form's handler from the control being replaced
 * before attaching it to the new one, so reassignment moves a subscription instead of duplicating
 * it. Many context menu items share one of two click handlers, so those handlers receive clicks
 * from several different items.
 */
using AxSTOCKCHARTXLib;
using CommonDialog;
using ContractSelector;
using Constants;
using GUI;
using HTTPRequestHelper;
using RecordSplitter;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Utilities;
using DataForStocks;
using Microsoft.VisualBasic.CompilerServices;

namespace Chart
{
    public partial class frmChart : GUI.cmpForm
    {
        /// <summary>
        /// Static, so one list is shared by every frmChart instance; it holds weak references,
        /// which let registered forms be garbage collected even while listed. Access is serialized
        /// by locking on the list object itself.
        /// </summary>
        private static List<WeakReference> __ENCList = new List<WeakReference>();
        private static int SizeVarition = 200;
        [DebuggerNonUserCode]
        private static void __ENCAddToList(object value)
        {
            // Locking serializes concurrent registrations, because the compaction below rewrites
            // entries in place and shrinks the list, which would corrupt it if two calls
            // interleaved.
            lock (__ENCList)
            {
                // Compaction runs only when the next Add would otherwise force the list to grow,
                // so dead entries are purged in batches rather than on every call. On the very
                // first call Count and Capacity are both 0, the loop does nothing, RemoveRange(0,
                // 0) removes nothing, and the call falls through to Add.
                if (__ENCList.Count == __ENCList.Capacity)
                {
                    // alive is the write index: live references are copied down into slots 0 to
                    // alive-1, keeping their original order.
                    int alive = 0;
                    // loopTo is Count-1 and the bound is inclusive, so every existing entry is
                    // visited once; an empty list gives loopTo -1 and no iterations.
                    for (int i = 0, loopTo = __ENCList.Count - 1; i <= loopTo; i++)
                    {
                        WeakReference w = (WeakReference)__ENCList[i];
                        if (w.IsAlive == true)
                        {
                            // Skips the self-copy while no dead entry has been passed yet, since
                            // until then the read and write positions are the same.
                            if (i != alive)
                                __ENCList[alive] = __ENCList[i];
                            alive += 1;
                        }
                    }

                    // Example: four entries that are alive, dead, alive, dead leave alive at 2,
                    // the two live references already copied into slots 0 and 1, and
                    // RemoveRange(2, 2) drops the stale tail. When every entry is alive,
                    // RemoveRange(Count, 0) removes nothing.
                    __ENCList.RemoveRange(alive, __ENCList.Count - alive);
                    // Capacity is trimmed to the live count, so Count equals Capacity again and
                    // the Add below grows the list; in the example Capacity becomes 2 and then has
                    // to grow for the third entry.
                    __ENCList.Capacity = __ENCList.Count;
                }

                // The new entry is added after compaction, so it is never examined or removed
                // during the call that registers it.
                __ENCList.Add(new WeakReference(value));
            }
        }

        // Constructor
        public frmChart()
        {
            // The form's own lifecycle events are attached directly here, unlike the child
            // controls, whose handlers are attached through the property setters below.
            Closed += new EventHandler(frmChart_Closed);
            SizeChanged += new EventHandler(frmChart_SizeChanged);
            // Uses a method-group conversion instead of an explicit delegate constructor; the
            // result is the same KeyDown subscription.
            KeyDown += frmChart_keyDown;
            Activated += new EventHandler(frmChart_Activated);
            Closing += new CancelEventHandler(frmChart_Closing);
            Load += new EventHandler(frmChart_Load);
            // Registers this instance in the shared weak-reference list; the weak reference does
            // not keep the form alive once nothing else refers to it.
            __ENCAddToList(this);

            // Chart state starts as a technical chart with the statistic fields, the selected
            // series, the current bar and the row count all at zero.
            mblnIsTechnicalChart = true;
            currentBar = 0;
            mintMax = 0;
            mintMean = 0;
            mintMin = 0;
            mintReg = 0;
            mintSD = 0;
            mintSelectedSeries = 0;
            // vArray starts as a 1-by-1 string array, so it is not null once the constructor has
            // run.
            vArray = new string[1, 1];
            mintRowCount = 0;
            mblnIsDefault = true;
            mblnUseDefaultColors = false;
            // mintIntraDayDiv starts at -1, unlike the other integer state fields, which start at
            // 0.
            mintIntraDayDiv = -1;
            mintChartType = 0;
            // For a reference-type argument GetObjectValue returns the same object, so this stores
            // a fresh object that is distinct for each form instance.
            mobjLockObject = RuntimeHelpers.GetObjectValue(new object());
            // The bar, interval and news lists start empty rather than null, so they can be added
            // to without a null check.
            mobjDividedData = new List<modStartUp.BarData>();
            mobjRealTimeTempIntervalData = new List<modStartUp.BarData>();
            mobjNews = new List<modStartUp.NewsItem>();
            // InitializeComponent runs last, after every field above is set, so anything it
            // triggers through the property setters or handlers sees initialized state instead of
            // defaults.
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            // The component container is disposed only on the explicit Dispose path (disposing
            // true) and only if it exists; the finalizer path skips managed cleanup.
            if (disposing && components != null)
            {
                components.Dispose();
            }

            // The base class disposal runs on every path, including when components is null or
            // disposing is false.
            base.Dispose(disposing);
        }

        /// <summary>
        /// No events are bound to the toolbar, so the setter only stores the reference. The setter
        /// is marked Synchronized, which locks the form instance while it runs; the getter takes no
        /// lock.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStrip tbMain
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _tbMain;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tbMain = value;
            }
        }

        /// <summary>
        /// Public, unlike the other control properties here, which are internal; whichever combo
        /// box is assigned gets cboPriceStyles_SelectedIndexChanged attached and the previous one
        /// loses it.
        /// </summary>
        public virtual cmpCombobox cboPriceStyles
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _cboPriceStyles;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // One delegate serves both removal and addition; delegate removal matches on
                // target and method, so it detaches the handler added by an earlier assignment
                // even though this is a new delegate object.
                EventHandler eventHandler = cboPriceStyles_SelectedIndexChanged;
                // The null check covers the first assignment, when no combo box is held yet;
                // assigning null only detaches the old control and attaches nothing.
                if (_cboPriceStyles != null)
                {
                    _cboPriceStyles.SelectedIndexChanged -= eventHandler;
                }

                // Detaching happens before the field is overwritten, because afterwards the old
                // control would no longer be reachable and would keep calling into this form.
                _cboPriceStyles = value;
                if (_cboPriceStyles != null)
                {
                    _cboPriceStyles.SelectedIndexChanged += eventHandler;
                }
            }
        }

        /// <summary>
        /// Plain accessor pair with no events bound; the setter only stores the label reference.
        /// </summary>
        internal virtual System.Windows.Forms.Label lblPriceStyle
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblPriceStyle;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblPriceStyle = value;
            }
        }

        /// <summary>
        /// Same rebinding pattern as cboPriceStyles, here for the button's Click event and
        /// tbZoomIn_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripButton tbZoomIn
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _tbZoomIn;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Built before the null checks so the same handler identity is used to detach from
                // the old button and attach to the new one.
                EventHandler eventHandler = tbZoomIn_Click;
                if (_tbZoomIn != null)
                {
                    _tbZoomIn.Click -= eventHandler;
                }

                _tbZoomIn = value;
                if (_tbZoomIn != null)
                {
                    _tbZoomIn.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Rebinds tbZoomOut_Click to the Click event of whichever button is assigned, detaching it
        /// from the previous one first.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripButton tbZoomOut
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _tbZoomOut;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = tbZoomOut_Click;
                if (_tbZoomOut != null)
                {
                    _tbZoomOut.Click -= eventHandler;
                }

                _tbZoomOut = value;
                if (_tbZoomOut != null)
                {
                    _tbZoomOut.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// The chart panel has no events bound here; the setter only stores the reference.
        /// </summary>
        internal virtual cmpPanel pnlChart
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _pnlChart;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _pnlChart = value;
            }
        }

        /// <summary>
        /// The setter rebinds seventeen chart events to the form's StockChartX1_ handlers, covering
        /// enumeration callbacks, drawing, painting, mouse and click notifications, dialogs and
        /// focus. Replacing the chart control moves all seventeen subscriptions at once.
        /// </summary>
        internal virtual AxSTOCKCHARTXLib.AxStockChartX StockChartX1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _StockChartX1;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The chart exposes some events through its own delegate types and others, such as
                // HideDialog, Validated and GotFocus, as plain EventHandler events, so the
                // delegate types differ.
                AxSTOCKCHARTXLib._DStockChartXEvents_EnumSeriesEventHandler eventHandler = StockChartX1_EnumSeriesEvent;
                AxSTOCKCHARTXLib._DStockChartXEvents_TrendLinePenetrationEventHandler eventHandler1 = StockChartX1_TrendLinePenetration;
                EventHandler eventHandler2 = StockChartX1_HideDialog;
                EventHandler eventHandler3 = StockChartX1_Validated;
                EventHandler eventHandler4 = StockChartX1_ShowInfoPanel;
                EventHandler eventHandler5 = StockChartX1_ShowDialog;
                EventHandler eventHandler6 = StockChartX1_OnLButtonDown;
                AxSTOCKCHARTXLib._DStockChartXEvents_ItemLeftClickEventHandler eventHandler7 = StockChartX1_ItemLeftClick;
                AxSTOCKCHARTXLib._DStockChartXEvents_MouseMoveEventHandler eventHandler8 = StockChartX1_MouseMoveEvent;
                AxSTOCKCHARTXLib._DStockChartXEvents_SelectSeriesEventHandler eventHandler9 = StockChartX1_SelectSeries;
                AxSTOCKCHARTXLib._DStockChartXEvents_UserDrawingCompleteEventHandler eventHandler10 = StockChartX1_UserDrawingComplete;
                EventHandler eventHandler11 = StockChartX1_GotFocus;
                AxSTOCKCHARTXLib._DStockChartXEvents_PaintEventHandler eventHandler12 = StockChartX1_PaintEvent;
                AxSTOCKCHARTXLib._DStockChartXEvents_ItemDoubleClickEventHandler eventHandler13 = StockChartX1_ItemDoubleClick;
                AxSTOCKCHARTXLib._DStockChartXEvents_ItemRightClickEventHandler eventHandler14 = StockChartX1_ItemRightClick;
                AxSTOCKCHARTXLib._DStockChartXEvents_EnumIndicatorEventHandler eventHandler15 = StockChartX1_EnumIndicator;
                AxSTOCKCHARTXLib._DStockChartXEvents_EnumPriceStyleEventHandler eventHandler16 = StockChartX1_EnumPriceStyle;
                // The detach block must mirror the attach block event for event; an event added to
                // only one block would leave a stale subscription on a replaced chart or a doubled
                // one on the new chart.
                if (_StockChartX1 != null)
                {
                    _StockChartX1.EnumSeriesEvent -= eventHandler;
                    _StockChartX1.TrendLinePenetration -= eventHandler1;
                    _StockChartX1.HideDialog -= eventHandler2;
                    _StockChartX1.Validated -= eventHandler3;
                    _StockChartX1.ShowInfoPanel -= eventHandler4;
                    _StockChartX1.ShowDialog -= eventHandler5;
                    _StockChartX1.OnLButtonDown -= eventHandler6;
                    _StockChartX1.ItemLeftClick -= eventHandler7;
                    _StockChartX1.MouseMoveEvent -= eventHandler8;
                    _StockChartX1.SelectSeries -= eventHandler9;
                    _StockChartX1.UserDrawingComplete -= eventHandler10;
                    _StockChartX1.GotFocus -= eventHandler11;
                    _StockChartX1.PaintEvent -= eventHandler12;
                    _StockChartX1.ItemDoubleClick -= eventHandler13;
                    _StockChartX1.ItemRightClick -= eventHandler14;
                    _StockChartX1.EnumIndicator -= eventHandler15;
                    _StockChartX1.EnumPriceStyle -= eventHandler16;
                }

                // The field is replaced only after every handler has been removed from the old
                // control.
                _StockChartX1 = value;
                // Assigning null stops here, leaving the form with no chart and no chart
                // subscriptions.
                if (_StockChartX1 != null)
                {
                    _StockChartX1.EnumSeriesEvent += eventHandler;
                    _StockChartX1.TrendLinePenetration += eventHandler1;
                    _StockChartX1.HideDialog += eventHandler2;
                    _StockChartX1.Validated += eventHandler3;
                    _StockChartX1.ShowInfoPanel += eventHandler4;
                    _StockChartX1.ShowDialog += eventHandler5;
                    _StockChartX1.OnLButtonDown += eventHandler6;
                    _StockChartX1.ItemLeftClick += eventHandler7;
                    _StockChartX1.MouseMoveEvent += eventHandler8;
                    _StockChartX1.SelectSeries += eventHandler9;
                    _StockChartX1.UserDrawingComplete += eventHandler10;
                    _StockChartX1.GotFocus += eventHandler11;
                    _StockChartX1.PaintEvent += eventHandler12;
                    _StockChartX1.ItemDoubleClick += eventHandler13;
                    _StockChartX1.ItemRightClick += eventHandler14;
                    _StockChartX1.EnumIndicator += eventHandler15;
                    _StockChartX1.EnumPriceStyle += eventHandler16;
                }
            }
        }

        /// <summary>
        /// No handler is bound to this menu item; the setter only stores it.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntV1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntV1;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mntV1 = value;
            }
        }

        /// <summary>
        /// Click goes to mntCntxtSemiLog_Click, which in this file is also the click handler for
        /// fourteen other context menu items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtSemiLog
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtSemiLog;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The same delegate is used for detach and attach, so reassigning this item never
                // leaves two subscriptions on one menu item.
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtSemiLog != null)
                {
                    _mntCntxtSemiLog.Click -= eventHandler;
                }

                _mntCntxtSemiLog = value;
                if (_mntCntxtSemiLog != null)
                {
                    _mntCntxtSemiLog.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to mntCntxtSemiLog_Click rather than a handler of its own, so that handler has to
        /// tell which item was clicked, for example from the sender argument.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtLinera
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtLinera;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // This item's clicks reach the shared handler; changing the handler name here
                // changes which code reacts to this menu item.
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtLinera != null)
                {
                    _mntCntxtLinera.Click -= eventHandler;
                }

                _mntCntxtLinera = value;
                if (_mntCntxtLinera != null)
                {
                    _mntCntxtLinera.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// No handler is bound; the setter only stores the menu item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntView2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntView2;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mntView2 = value;
            }
        }

        /// <summary>
        /// Another item whose clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtAR
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtAR;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtAR != null)
                {
                    _mntCntxtAR.Click -= eventHandler;
                }

                _mntCntxtAR = value;
                if (_mntCntxtAR != null)
                {
                    _mntCntxtAR.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to mntCntxtSemiLog_Click as well; the handler receives this item as its
        /// sender.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtAL
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtAL;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtAL != null)
                {
                    _mntCntxtAL.Click -= eventHandler;
                }

                _mntCntxtAL = value;
                if (_mntCntxtAL != null)
                {
                    _mntCntxtAL.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// No click handler is bound to this menu item; the setter only stores the reference.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem MenuItem20
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _MenuItem20;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _MenuItem20 = value;
            }
        }

        /// <summary>
        /// No click handler is bound; the setter only stores the reference.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntVw3
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntVw3;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mntVw3 = value;
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtXG
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtXG;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtXG != null)
                {
                    _mntCntxtXG.Click -= eventHandler;
                }

                _mntCntxtXG = value;
                if (_mntCntxtXG != null)
                {
                    _mntCntxtXG.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler, the same one used by mntCntxtXG.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtYG
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtYG;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtYG != null)
                {
                    _mntCntxtYG.Click -= eventHandler;
                }

                _mntCntxtYG = value;
                if (_mntCntxtYG != null)
                {
                    _mntCntxtYG.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// No handler is bound; the setter only stores the menu item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem MenuItem21
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _MenuItem21;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _MenuItem21 = value;
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtSD
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtSD;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtSD != null)
                {
                    _mntCntxtSD.Click -= eventHandler;
                }

                _mntCntxtSD = value;
                if (_mntCntxtSD != null)
                {
                    _mntCntxtSD.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtRDS
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtRDS;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtRDS != null)
                {
                    _mntCntxtRDS.Click -= eventHandler;
                }

                _mntCntxtRDS = value;
                if (_mntCntxtRDS != null)
                {
                    _mntCntxtRDS.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtRM
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtRM;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtRM != null)
                {
                    _mntCntxtRM.Click -= eventHandler;
                }

                _mntCntxtRM = value;
                if (_mntCntxtRM != null)
                {
                    _mntCntxtRM.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtXlbls
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtXlbls;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtXlbls != null)
                {
                    _mntCntxtXlbls.Click -= eventHandler;
                }

                _mntCntxtXlbls = value;
                if (_mntCntxtXlbls != null)
                {
                    _mntCntxtXlbls.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtPnlSep
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtPnlSep;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtPnlSep != null)
                {
                    _mntCntxtPnlSep.Click -= eventHandler;
                }

                _mntCntxtPnlSep = value;
                if (_mntCntxtPnlSep != null)
                {
                    _mntCntxtPnlSep.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtPnlBorders
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtPnlBorders;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtPnlBorders != null)
                {
                    _mntCntxtPnlBorders.Click -= eventHandler;
                }

                _mntCntxtPnlBorders = value;
                if (_mntCntxtPnlBorders != null)
                {
                    _mntCntxtPnlBorders.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtDispTiles
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtDispTiles;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtDispTiles != null)
                {
                    _mntCntxtDispTiles.Click -= eventHandler;
                }

                _mntCntxtDispTiles = value;
                if (_mntCntxtDispTiles != null)
                {
                    _mntCntxtDispTiles.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Clicks go to the shared mntCntxtSemiLog_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtLBox
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtLBox;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtLBox != null)
                {
                    _mntCntxtLBox.Click -= eventHandler;
                }

                _mntCntxtLBox = value;
                if (_mntCntxtLBox != null)
                {
                    _mntCntxtLBox.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// No handler is bound; the setter only stores the menu item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem MenuItem22
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _MenuItem22;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _MenuItem22 = value;
            }
        }

        /// <summary>
        /// The last of the fifteen items in this file whose clicks go to mntCntxtSemiLog_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtCrossHrs
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtCrossHrs;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtSemiLog_Click;
                if (_mntCntxtCrossHrs != null)
                {
                    _mntCntxtCrossHrs.Click -= eventHandler;
                }

                _mntCntxtCrossHrs = value;
                if (_mntCntxtCrossHrs != null)
                {
                    _mntCntxtCrossHrs.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// No click handler is bound, unlike the drawing items that follow; the setter only stores
        /// the reference.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtLnDrw
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtLnDrw;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mntCntxtLnDrw = value;
            }
        }

        /// <summary>
        /// Clicks go to mntCntxtTrndLn_Click, which in this file also serves seven other drawing
        /// items, so that handler has to work out which item raised the click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtTrndLn
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtTrndLn;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Detach and attach use the same delegate, so reassigning the item keeps exactly
                // one subscription on the current instance.
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtTrndLn != null)
                {
                    _mntCntxtTrndLn.Click -= eventHandler;
                }

                _mntCntxtTrndLn = value;
                if (_mntCntxtTrndLn != null)
                {
                    _mntCntxtTrndLn.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to mntCntxtTrndLn_Click instead of a handler of its own.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtElipse
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtElipse;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtElipse != null)
                {
                    _mntCntxtElipse.Click -= eventHandler;
                }

                _mntCntxtElipse = value;
                if (_mntCntxtElipse != null)
                {
                    _mntCntxtElipse.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to the shared mntCntxtTrndLn_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtRect
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtRect;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtRect != null)
                {
                    _mntCntxtRect.Click -= eventHandler;
                }

                _mntCntxtRect = value;
                if (_mntCntxtRect != null)
                {
                    _mntCntxtRect.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to the shared mntCntxtTrndLn_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtSpLns
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtSpLns;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtSpLns != null)
                {
                    _mntCntxtSpLns.Click -= eventHandler;
                }

                _mntCntxtSpLns = value;
                if (_mntCntxtSpLns != null)
                {
                    _mntCntxtSpLns.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to the shared mntCntxtTrndLn_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtGF
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtGF;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtGF != null)
                {
                    _mntCntxtGF.Click -= eventHandler;
                }

                _mntCntxtGF = value;
                if (_mntCntxtGF != null)
                {
                    _mntCntxtGF.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to the shared mntCntxtTrndLn_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtFibArcs
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtFibArcs;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtFibArcs != null)
                {
                    _mntCntxtFibArcs.Click -= eventHandler;
                }

                _mntCntxtFibArcs = value;
                if (_mntCntxtFibArcs != null)
                {
                    _mntCntxtFibArcs.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to the shared mntCntxtTrndLn_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntCntxtFibFan
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntCntxtFibFan;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntCntxtFibFan != null)
                {
                    _mntCntxtFibFan.Click -= eventHandler;
                }

                _mntCntxtFibFan = value;
                if (_mntCntxtFibFan != null)
                {
                    _mntCntxtFibFan.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// The last of the eight items in this file wired to mntCntxtTrndLn_Click; its name lacks
        /// the Cntxt infix the others carry, but it binds the same way.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem mntFibRetrc
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _mntFibRetrc;
            }

            [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The delegate points at the shared drawing handler, so clicks on this item arrive
                // there with this item as sender.
                EventHandler eventHandler = mntCntxtTrndLn_Click;
                if (_mntFibRetrc != null)
                {
                    _mntFibRetrc.Click -= eventHandler;
                }

                _mntFibRetrc = value;
                if (_mntFibRetrc != null)
                {
                    _mntFibRetrc.Click += eventHandler;
                }
            }
        }
    }
}
