/*
 * Plots live CAN parameter values against time in a scrolling LightningChart, and lets the user
 * drag, resize and wheel-scale the control on its parent. CreateGraph builds one Y axis and one
 * line series for each entry of the series list, in list order, and subscribes NewCANData to the
 * CAN wrapper. Each matching message is decoded, filtered and passed to AddPoint, which converts
 * its time to seconds since the first message and queues points under a lock. UpdateTimer_Tick
 * drains those queues every 100 ms into the chart, adds filler points for quiet series and draws
 * red bands while a series is inactive. No points are plotted for a series until UpdateControl has
 * attached its CAN parameter, and that call also sets the Y ranges.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Arction.WinForms.Charting;
using Arction.WinForms.Charting.Axes;
using Arction.WinForms.Charting.SeriesXY;
using CalnoLin;
using static CalnoLin.CANProcessorMessages;
using Arction.WinForms.Charting.Views.ViewXY;
using System.Collections;

namespace TimeGraphControl
{
    // Provides an easy way to view multiple CAN parameters in time, with nice zooming and panning features
    public partial class TimeGraph : UserControl
    {
        // Lightning chart control
        private LightningChartUltimate m_oLightningChart;

        // Colour scheme used in the form
        private ColourScheme m_ColourScheme;

        // Used if this control is being moved or sized with the mouse
        private enum SizeMove { NONE, SIZE, MOVE };
        /// <summary>
        /// Chart_MouseMove sets this while no drag is under way, based on where the pointer sits:
        /// SIZE near an edge or corner, MOVE inside, and NONE on the exact border lines.
        /// Chart_MouseDown reads it to decide which drag starts.
        /// </summary>
        private SizeMove CtrlSizeMove;
        private enum SizePoints { TOPLEFT, TOP, TOPRIGHT, RIGHT, BOTTOMRIGHT, BOTTOM, BOTTOMLEFT, LEFT };
        /// <summary>
        /// Which edge or corner a SIZE drag moves; CtrlSize switches on it. It only has meaning
        /// while CtrlSizeMove is SIZE.
        /// </summary>
        private SizePoints CtrlSizePoints;

        /// <summary>
        /// Width in pixels of the edge zones that start a resize. Corner zones are twice this, so 8
        /// by 8 pixels.
        /// </summary>
        private const int SIZE_GRIP_MARGIN = 4;
        /// <summary>
        /// Pixel step used to snap moves and resizes. It is also the amount each wheel notch moves
        /// every side of the control.
        /// </summary>
        private const int GRID_SIZE = 10;
        /// <summary>
        /// Floor for a width or height computed from the right or bottom edge in CtrlSize.
        /// MinimumSize (160 by 120) still rejects the resize afterwards if the result is smaller.
        /// </summary>
        private const int MIN_SIZE = 5;

        // Graph types
        public enum enumGraphType { Stacked, Layered };

        // Graph timespans
        public enum enumGraphTimespan { Timespan_10s, Timespan_30s, Timespan_1m, Timespan_2m, Timespan_5m, Timespan_10m, Timespan_30m, Timespan_1hr };

        // Graph title and type
        private String m_sGraphTitle;
        /// <summary>
        /// CreateGraph maps Stacked to the stacked Y layout and Layered to the segmented one. A
        /// change only takes effect on the next CreateGraph.
        /// </summary>
        private enumGraphType m_eGraphType;
        // Graph timespan, operator will be able to move on this timespan
        private enumGraphTimespan m_eGraphTimespan;

        // List of all series (CAN parameters) that will be displayed on the graph, in order the are to appear
        public class GraphSeriesProperties
        {
            /// <summary>
            /// Name of the CAN parameter. It is the key used to find the series in AddPoint and
            /// UpdateActiveState, and to look up the parameter in UpdateControl.
            /// </summary>
            public String Name;
            /// <summary>
            /// Clone of the parameter found by name, set by UpdateControl. It is null until then,
            /// and NewCANData ignores messages for a series while it is null.
            /// </summary>
            public CANProcessorMessages.CANParameter CANParameter;
            /// <summary>
            /// Points waiting to be drawn. AddPoint enqueues them and UpdateTimer_Tick dequeues
            /// them, both inside a lock on this queue.
            /// </summary>
            public Queue<GraphPoint> colGraphPointsToAdd = new Queue<GraphPoint>();
            /// <summary>
            /// X in seconds and Y of the latest point, kept after the point is drawn. LastValueY is
            /// passed to the parameter's filter as the previous value, and both values are repeated
            /// in filler points.
            /// </summary>
            public double LastValueX, LastValueY;
            /// <summary>
            /// False until the first point is queued. It stops AddPoint from adding a step point,
            /// and the timer from adding filler points, before there is any data.
            /// </summary>
            public bool PlottingStarted;
            /// <summary>
            /// Milliseconds counted by the timer since this series last had queued points. It is
            /// reset to 0 when points are drained.
            /// </summary>
            public long TimeSincePointAdded;
            /// <summary>
            /// Activity flag copied from the CAN message status by UpdateActiveState.
            /// </summary>
            public bool IsActive;
            /// <summary>
            /// Set when IsActive flips, and cleared by the timer after it opens or closes a band,
            /// so each change is handled on exactly one tick.
            /// </summary>
            public bool IsActiveChanged;
        }
        /// <summary>
        /// Series in display order. Index i in this list is index i in the chart's YAxes and
        /// PointLineSeries, because CreateGraph adds them in this order; the range update and the
        /// timer both rely on that.
        /// </summary>
        private List<GraphSeriesProperties> m_lstGraphSeries;

        // XY geometry
        public class GraphPoint
        {
            /// <summary>
            /// Seconds since the first CAN message received by this control.
            /// </summary>
            public double Value_X;
            /// <summary>
            /// Parameter value, or NaN to make the line break.
            /// </summary>
            public double Value_Y;
        }

        // CAN monitoring
        private bool m_bPause;

        // Number of active/monitored parameters contained in the Parameter List passed in
        private int m_iNumActiveParameters = -1;

        // Events
        public delegate void ChartEventHandler(object source, EventArgs e);
        /// <summary>
        /// Both events are raised with this control as the source: ContextEdit from the Edit menu
        /// item, and CloseControl from the Close menu item or the Delete key.
        /// </summary>
        public event ChartEventHandler ContextEdit;
        public event ChartEventHandler ContextProperites;
        public event ChartEventHandler CloseControl;

        // Location and dimensions strings will allow us to add the control to the config file


        private bool m_bDragging;
        /// <summary>
        /// Start state for a drag. StartX and StartY are the pointer position inside the control
        /// when a move begins. StartL, StartT, StartW and StartH are the bounds when a resize
        /// begins, and CtrlSize updates them after every accepted step.
        /// </summary>
        private int m_iStartX, m_iStartY, m_iStartL, m_iStartT, m_iStartW, m_iStartH;

        /// <summary>
        /// X offset subtracted from every CAN time. The value -1 means no message has arrived yet,
        /// and the first one sets it. All series share it, so they share one time origin.
        /// </summary>
        private double m_dblXAxisStartOffset = -1;
        /// <summary>
        /// Largest X drawn so far across all series; the X axis scroll position follows it.
        /// </summary>
        private double m_dblLastPointValue;

        /// <summary>
        /// Round-trips the location as text, for storing the control's layout.
        /// </summary>
        public String LocationString
        {
            // Point.ToString gives text in the form {X=10,Y=20}.
            get { return this.Location.ToString(); }
            set
            {
                // The setter expects that same form. Splitting on ',' and removing braces, '=',
                // 'X' and 'Y' leaves "10" and "20". Each part is parsed as a 16-bit integer, so
                // values outside the Int16 range, or any leftover text, throw.
                String[] sLoc = value.Split(Convert.ToChar(","));
                for (int i = 0; i < sLoc.Length; i++)
                {
                    sLoc[i] = sLoc[i].Replace("{", "");
                    sLoc[i] = sLoc[i].Replace("=", "");
                    sLoc[i] = sLoc[i].Replace("}", "");
                    sLoc[i] = sLoc[i].Replace("X", "");
                    sLoc[i] = sLoc[i].Replace("Y", "");
                }
                this.Location = new Point(Convert.ToInt16(sLoc[0]), Convert.ToInt16(sLoc[1]));
            }
        }

        /// <summary>
        /// The same round-trip for the size; Size.ToString gives {Width=326, Height=246}.
        /// </summary>
        public String Dimensions
        {
            get { return this.Size.ToString(); }
            set
            {
                // Removing braces, '=', 'Width' and 'Height' leaves "326" and " 246". The integer
                // parse accepts the leading space.
                String[] sDim = value.Split(Convert.ToChar(","));
                for (int i = 0; i < sDim.Length; i++)
                {
                    sDim[i] = sDim[i].Replace("{", "");
                    sDim[i] = sDim[i].Replace("=", "");
                    sDim[i] = sDim[i].Replace("}", "");
                    sDim[i] = sDim[i].Replace("Width", "");
                    sDim[i] = sDim[i].Replace("Height", "");
                }
                this.Size = new Size(Convert.ToInt16(sDim[0]), Convert.ToInt16(sDim[1]));
            }
        }
        /// <summary>
        /// Used as the chart's name and title; it is only applied by the next CreateGraph.
        /// </summary>
        public String GraphTitle
        {
            get { return m_sGraphTitle; }
            set
            {
                m_sGraphTitle = value;
            }
        }

        public enumGraphType GraphType
        {
            get { return m_eGraphType; }
            set { m_eGraphType = value; }
        }

        /// <summary>
        /// Sets the visible X window, from 10 s up to 1 hour, on the next CreateGraph.
        /// </summary>
        public enumGraphTimespan GraphTimespan
        {
            get { return m_eGraphTimespan; }
            set { m_eGraphTimespan = value; }
        }

        /// <summary>
        /// Exposes the live list. The GraphSeriesString setter clears and refills this same
        /// instance.
        /// </summary>
        public List<GraphSeriesProperties> GraphSeriesList
        {
            get { return m_lstGraphSeries; }
            set { m_lstGraphSeries = value; }
        }

        /// <summary>
        /// Series list as text, with names joined by '|', for example "RPM|Oil Temp".
        /// </summary>
        public String GraphSeriesString
        {
            get
            {
                String sSeries = "";
                foreach (GraphSeriesProperties gsp in m_lstGraphSeries)
                {
                    sSeries += (sSeries != "" ? "|" : "");
                    sSeries += gsp.Name;
                }
                return sSeries;
            }
            // Each '|' item is split on ':', and only the part before the first ':' is kept as the
            // name, so "RPM:1|Speed" gives the series RPM and Speed. All other series state is
            // lost, and CreateGraph rebuilds the axes. An empty string leaves a graph with no
            // series.
            set
            {
                String sSeries = value;
                m_lstGraphSeries.Clear();
                if (sSeries != "")
                {
                    String[] arrSeries = sSeries.Split(Convert.ToChar("|"));
                    foreach (String sSeriesData in arrSeries)
                    {
                        String[] arrSeriesData = sSeriesData.Split(Convert.ToChar(":"));
                        GraphSeriesProperties gsp = new GraphSeriesProperties();
                        gsp.Name = arrSeriesData[0];
                        m_lstGraphSeries.Add(gsp);
                    }
                }
                CreateGraph();
            }
        }

        /// <summary>
        /// -1 until UpdateControl runs; after that, the number of series whose name matched a CAN
        /// parameter.
        /// </summary>
        public int NumActiveParameters
        {
            get { return m_iNumActiveParameters; }
        }

        /// <summary>
        /// Sets the chart deployment key before any chart exists, because CreateGraph creates the
        /// chart later.
        /// </summary>
        public TimeGraph()
        {
            String sLicence = "YOUR-LIGHTNINGCHART-DEPLOYMENT-KEY";
            Arction.WinForms.Charting.LightningChartUltimate.SetDeploymentKey(sLicence);
            m_iNumActiveParameters = -1;
            m_ColourScheme = new ColourScheme();
            m_lstGraphSeries = new List<GraphSeriesProperties>();
            // MinimumSize is also the lower limit checked by wheel scaling and by edge resizing.
            this.MinimumSize = new System.Drawing.Size(160, 120);

            InitializeComponent();
        }

        /// <summary>
        /// Can be called again after the title, type, timespan, colour scheme or series list
        /// changes. The chart itself is created once, while axes, series and styling are rebuilt on
        /// every call.
        /// </summary>
        public void CreateGraph()
        {
            // The chart is created only on the first call and docked to fill panelChart.
            if (m_oLightningChart == null)
            {
                m_oLightningChart = new LightningChartUltimate();
                m_oLightningChart.Parent = panelChart;
                m_oLightningChart.Dock = System.Windows.Forms.DockStyle.Fill;
            }

            // BeginUpdate and EndUpdate batch every change below into one redraw.
            m_oLightningChart.BeginUpdate();

            m_oLightningChart.ViewXY.DropOldSeriesData = true;

            // Set name of this chart
            m_oLightningChart.Name = m_sGraphTitle;

            // Graph title
            m_oLightningChart.Title.Text = m_sGraphTitle;

            btnPause.BackColor = m_ColourScheme.BackgroundColour;
            btnPause.ForeColor = m_ColourScheme.TextColour;
            // Keeps the pause button in front of the chart, which shares panelChart with it.
            btnPause.BringToFront();

            // Set background colours
            m_oLightningChart.Background.Color = m_ColourScheme.BackgroundColour;
            m_oLightningChart.Background.GradientFill = GradientFill.Solid;
            m_oLightningChart.ViewXY.GraphBackground.Color = Color.FromArgb(255, 20, 20, 20);
            m_oLightningChart.ViewXY.GraphBackground.GradientFill = GradientFill.Solid;

            // Title color and highlight
            m_oLightningChart.Title.Color = Color.FromArgb(255, 65, 196, 220);
            m_oLightningChart.Title.MouseHighlight = MouseOverHighlight.None;

            // Any other value leaves the Y layout as it was.
            switch (m_eGraphType)
            {
                case enumGraphType.Stacked:
                    // Axis layout type - vertically stacked charts
                    m_oLightningChart.ViewXY.AxisLayout.YAxesLayout = YAxesLayout.Stacked;
                    break;
                case enumGraphType.Layered:
                    // Axis layout type - each axis in its own segment
                    m_oLightningChart.ViewXY.AxisLayout.YAxesLayout = YAxesLayout.Segmented;
                    break;
            }                        

            // All mouse zoom and pan is turned off, so mouse actions on the chart go to this
            // control's own move, resize and wheel handlers.
            m_oLightningChart.ViewXY.ZoomPanOptions.LeftMouseButtonAction = MouseButtonAction.None;
            m_oLightningChart.ViewXY.ZoomPanOptions.RightMouseButtonAction = MouseButtonAction.None;
            m_oLightningChart.ViewXY.ZoomPanOptions.MiddleMouseButtonAction = MouseButtonAction.None;
            m_oLightningChart.ViewXY.ZoomPanOptions.MultiTouchZoomEnabled = false;

            AxisX axisX;
            axisX = m_oLightningChart.ViewXY.XAxes[0];
            axisX.Title.Color = m_ColourScheme.TextColour;
            axisX.Title.MouseHighlight = MouseOverHighlight.None;
            axisX.MajorGrid.Color = Color.FromArgb(35, 255, 255, 255);
            axisX.MajorGrid.Pattern = ((LinePattern)(-1));
            axisX.MinorDivTickStyle.Visible = true;
            // The range is changed only by the timespan and by the scroll position the timer sets.
            axisX.ZoomingEnabled = false;
            axisX.MouseInteraction = false;
            
            // Axis titles
            axisX.ValueType = AxisValueType.Time;
            axisX.Title.Text = "Time (s)";

            // Enable auto formatting, so axis labels can be formatted automatically if needed
            axisX.AutoFormatLabels = true;

            // Axis labels rotate
            axisX.LabelsAngle = 90;

            // Axis range - scrolling
            axisX.ScrollMode = XAxisScrollMode.Scrolling;
            // The range is in seconds, matching the X values AddPoint produces; for example,
            // Timespan_5m gives 0 to 300. An unlisted value keeps the range the axis already had.
            switch (m_eGraphTimespan)
            {
                case enumGraphTimespan.Timespan_10s:
                    axisX.SetRange(0, 10);
                    break;
                case enumGraphTimespan.Timespan_30s:
                    axisX.SetRange(0, 30);
                    break;
                case enumGraphTimespan.Timespan_1m:
                    axisX.SetRange(0, 60);
                    break;
                case enumGraphTimespan.Timespan_2m:
                    axisX.SetRange(0, 120);
                    break;
                case enumGraphTimespan.Timespan_5m:
                    axisX.SetRange(0, 300);
                    break;
                case enumGraphTimespan.Timespan_10m:
                    axisX.SetRange(0, 600);
                    break;
                case enumGraphTimespan.Timespan_30m:
                    axisX.SetRange(0, 1800);
                    break;
                case enumGraphTimespan.Timespan_1hr:
                    axisX.SetRange(0, 3600);
                    break;
            }
            // Kept so that each new line series below is bound to this X axis.
            m_XAxis = axisX;

            // Remove all Y axes, as we will be adding more
            m_oLightningChart.ViewXY.YAxes.Clear();
            // Axes and series are cleared together so that both stay paired by position with
            // m_lstGraphSeries. Points already drawn go away with the old series.
            m_oLightningChart.ViewXY.PointLineSeries.Clear();

            // Setup a new Y axis for each series
            foreach (GraphSeriesProperties gsp in m_lstGraphSeries)
            {
                int iAxisCount = m_oLightningChart.ViewXY.YAxes.Count;

                AxisY axisY;
                axisY = new AxisY(m_oLightningChart.ViewXY);
                // Axis title
                axisY.Title.Color = m_ColourScheme.TextColour;
                axisY.Title.MouseHighlight = MouseOverHighlight.None;
                axisY.MajorGrid.Color = Color.FromArgb(35, 255, 255, 255);
                axisY.MajorGrid.Pattern = ((LinePattern)(-1));
                axisY.MinorDivTickStyle.Visible = true;
                axisY.MouseInteraction = false;
                axisY.ZoomingEnabled = false;

                // Add to graph
                m_oLightningChart.ViewXY.YAxes.Add(axisY);

                // Axis titles
                axisY.Title.Text = gsp.Name;
                // The axis starts with an empty 0 to 0 range. UpdateGraphRangesUI later sets the
                // parameter's viewable range and a title that includes the unit.
                axisY.SetRange(0, 0);

                // Enable auto formatting, so axis labels can be formatted automatically if needed
                axisY.AutoFormatLabels = true;

                // PointLineSeries
                PointLineSeries pointLineSeries1;
                pointLineSeries1 = new PointLineSeries(m_oLightningChart.ViewXY, m_XAxis, axisY);
                // NaN values leave a gap in the line. AddPoint and ViewableOrBreak use NaN for
                // out-of-range values to get that gap.
                pointLineSeries1.DataBreaking.Enabled = true;
                pointLineSeries1.DataBreaking.Value = double.NaN;

                pointLineSeries1.LineStyle.Color = Color.FromArgb(255, 65, 196, 220);
                pointLineSeries1.LineStyle.AntiAliasing = LineAntialias.Normal;
                pointLineSeries1.LineStyle.Width = 1f;
                pointLineSeries1.MouseInteraction = false;
                
                m_oLightningChart.ViewXY.PointLineSeries.Add(pointLineSeries1);
            }

            m_oLightningChart.ViewXY.LegendBoxes[0].Visible = false;
            // Legends shadow
            if (m_oLightningChart.ViewXY.LegendBoxes != null)
            {
                foreach (LegendBoxXY legend in m_oLightningChart.ViewXY.LegendBoxes)
                {
                    legend.Shadow.Visible = true;
                }
            }

            m_oLightningChart.EndUpdate();

            // Each handler is removed before it is added, so repeated CreateGraph calls do not
            // stack them. Both the control and the chart are wired because the chart covers most
            // of the control and receives the mouse events over that area.
            this.MouseMove -= Chart_MouseMove;
            this.MouseMove += Chart_MouseMove;
            this.MouseDown -= Chart_MouseDown;
            this.MouseDown += Chart_MouseDown;
            this.MouseUp -= Chart_MouseUp;
            this.MouseUp += Chart_MouseUp;
            this.MouseWheel -= Chart_MouseWheel;
            this.MouseWheel += Chart_MouseWheel;

            m_oLightningChart.MouseMove -= Chart_MouseMove;
            m_oLightningChart.MouseMove += Chart_MouseMove;
            m_oLightningChart.MouseDown -= Chart_MouseDown;
            m_oLightningChart.MouseDown += Chart_MouseDown;
            m_oLightningChart.MouseUp -= Chart_MouseUp;
            m_oLightningChart.MouseUp += Chart_MouseUp;
            m_oLightningChart.MouseWheel -= Chart_MouseWheel;
            m_oLightningChart.MouseWheel += Chart_MouseWheel;

            // Handlers from an earlier call to CreateGraph are removed before being added again,
            // so each handler is attached once and Dispose removes it.
            CANWrapper.Instance().CANMessageRcvd -= new CANWrapper.CANMessageRcvdEventHandler(NewCANData);
            CANWrapper.Instance().CANMessageRcvd += new CANWrapper.CANMessageRcvdEventHandler(NewCANData);
            // The timer drains queued points every 100 ms. The filler step in UpdateTimer_Tick is
            // taken from this interval.
            UpdateTimer.Interval = 100;
            UpdateTimer.Enabled = true;      
               
        }

        /// <summary>
        /// Handler for every received CAN message. Only standard and extended data frames are used.
        /// Each series whose parameter has the same ID, the same extended flag and a matching
        /// multiplex state gets the decoded, filtered value at time CANTime.
        /// </summary>
        public void NewCANData(iFaceCANMsg CANMsg, uint CANTime)
        {
            //   Write in pull graph data
            if (CANMsg.MsgType == iFaceCANMsgType.IFACE_CAN_MSG_STD || CANMsg.MsgType == iFaceCANMsgType.IFACE_CAN_MSG_EXT)
            {
                foreach (GraphSeriesProperties gsp in GraphSeriesList)
                {
                    bool blnExtendedID = CANMsg.MsgType == iFaceCANMsgType.IFACE_CAN_MSG_EXT;
                    if (gsp.CANParameter != null && gsp.CANParameter.MsgID == CANMsg.ID &&
                        gsp.CANParameter.ExtenedID == blnExtendedID &&
                        gsp.CANParameter.CheckMultiplexState(CANMsg.Data))
                    {
                        double dblRawVal = gsp.CANParameter.CalculateOutputValue(CANMsg.Data);
                        // The filter takes the previous plotted value, LastValueY, as its history.
                        double dblNewVal = gsp.CANParameter.GetFiltertedValue(gsp.LastValueY, dblRawVal);
                        // One message can match several series when they decode different
                        // parameters from it; each of them gets its own point.
                        AddPoint(gsp.Name, CANTime, dblNewVal);
                    }
                }
            }
        }

        /// <summary>
        /// Refreshes each series' parameter and activity from the CAN processor's lists, then the Y
        /// axis ranges. Parameters are looked up by name and cloned, so each series holds its own
        /// copy.
        /// </summary>
        public void UpdateControl()
        {
            // Update the active/enable/visible status CAN parameters
            int iActiveParameters = 0;
            CANProcessorMessages CANProcessor = CANProcessorMessages.Instance();
            foreach (TimeGraph.GraphSeriesProperties gsp in GraphSeriesList)
            {
                // The lock is on CANMsgList's SyncRoot and covers both the lookup and the scan of
                // CANMsgList.
                lock (CANMsgList.SyncRoot)
                {
                    CANProcessorMessages.CANParameter cp = CANProcessor.GetCANParameterByName(gsp.Name);
                    if (cp != null)
                    {
                        gsp.CANParameter = cp.Clone();
                        iActiveParameters++;   

                        foreach (CANProcessorMessages.CANMessageStatus cms in CANProcessorMessages.CANMsgList)
                        {
                            // The first status with the same ID and the same standard or extended
                            // type sets the series' active state. The frame type is compared along
                            // with the ID because a standard frame and an extended frame can share
                            // a number.
                            if (cms.CANMsg.ID == cp.MsgID && (cms.CANMsg.MsgType == iFaceCANMsgType.IFACE_CAN_MSG_EXT) == cp.ExtenedID)
                            {
                                String sCANTime = cms.TimeString;
                                UpdateActiveState(gsp.Name, cms.IsActive);
                                break;
                            }
                        }
                    }
                }
            }

            // A series whose name is not found is not counted; for example, three series with one
            // unknown name give 2.
            m_iNumActiveParameters = iActiveParameters;

            // With no matched series, the Y axes are left unchanged.
            if (m_iNumActiveParameters > 0)
                UpdateGraphRanges();
        }

        /// <summary>
        /// Checks every resolved series against its Y axis and applies ranges and titles only when
        /// something differs. For example, a parameter named Speed with MinViewable 0, MaxViewable
        /// 100 and unit rpm needs the range 0 to 100 and the title "Speed (rpm)".
        /// </summary>
        public void UpdateGraphRanges()
        {
            bool blnUpdate = false;
            int i = 0;
            foreach (TimeGraph.GraphSeriesProperties gsp in m_lstGraphSeries)
            {
                // The axes are matched to series by position, so YAxes must be in the same order
                // as m_lstGraphSeries, as CreateGraph builds them. CANParameter is still null for
                // a series whose name was not found, and that series is skipped here.
                if (gsp.CANParameter == null)
                {
                    i++;
                    continue;
                }

                if (m_oLightningChart.ViewXY.YAxes[i].Minimum != gsp.CANParameter.MinViewable)
                    blnUpdate = true;

                if (m_oLightningChart.ViewXY.YAxes[i].Maximum != gsp.CANParameter.MaxViewable)
                    blnUpdate = true;

                // An empty unit gives just the name, without brackets.
                String sTitle = gsp.Name + (gsp.CANParameter.Unit != "" ? " (" + gsp.CANParameter.Unit + ")" : "");
                if (m_oLightningChart.ViewXY.YAxes[i].Title.Text != sTitle)
                    blnUpdate = true;

                i++;
            }

            if (blnUpdate)
            {
                // When called from a thread other than the control's, BeginInvoke queues the chart
                // changes on the UI thread and returns at once.
                if (InvokeRequired)
                    this.BeginInvoke(new Action(UpdateGraphRangesUI));
                else
                    UpdateGraphRangesUI();
            }
        }

        /// <summary>
        /// Applies the range and title for every resolved series in one batched update. Unresolved
        /// series still use up their index position but are left untouched.
        /// </summary>
        private void UpdateGraphRangesUI()
        {
            m_oLightningChart.BeginUpdate();

            int i = 0;
            foreach (TimeGraph.GraphSeriesProperties gsp in m_lstGraphSeries)
            {
                if (gsp.CANParameter == null)
                {
                    i++;
                    continue;
                }
                m_oLightningChart.ViewXY.YAxes[i].SetRange(gsp.CANParameter.MinViewable, gsp.CANParameter.MaxViewable);
                m_oLightningChart.ViewXY.YAxes[i].Title.Text = gsp.Name + (gsp.CANParameter.Unit != "" ? " (" + gsp.CANParameter.Unit + ")" : "");
                i++;
            }

            m_oLightningChart.EndUpdate();
        }

        /// <summary>
        /// Flags a change only when the value really differs, so repeated statuses with the same
        /// state do not make the timer open new bands. Unknown names are ignored.
        /// </summary>
        public void UpdateActiveState(String sName, bool blnIsActive)
        {
            TimeGraph.GraphSeriesProperties gsp = m_lstGraphSeries.FirstOrDefault(gp => gp.Name == sName);
            if (gsp != null && gsp.IsActive != blnIsActive)
            {
                gsp.IsActive = blnIsActive;
                gsp.IsActiveChanged = true;
            }
        }

        // A value outside the series' viewable range is drawn as a break.
        private static double ViewableOrBreak(GraphSeriesProperties gsp, double dblYValue)
        {
            // Both bounds are inclusive: with a range of 0 to 100, the value 100 is drawn and
            // 100.5 becomes NaN.
            return (dblYValue >= gsp.CANParameter.MinViewable && dblYValue <= gsp.CANParameter.MaxViewable) ? dblYValue : double.NaN;
        }

        // Based on name, add a point to the correct graph
        public void AddPoint(String sName, double dblXValue, double dblYValue)
        {
            // Any exception in here, such as one from a series whose CANParameter is still null,
            // is caught and the point is dropped.
            try
            {
                // Only the first series with this name receives the point.
                GraphSeriesProperties gsp = m_lstGraphSeries.FirstOrDefault(gp => gp.Name == sName);
                if (gsp != null)
                {
                    // Time is measured in seconds from the first point received
                    if (m_dblXAxisStartOffset == -1)
                    {
                        m_dblXAxisStartOffset = dblXValue;
                    }
                    // CAN time is divided by 1000. With a first message at 5000 and a later one at
                    // 7500, the later X value is 2.5 s.
                    dblXValue = (dblXValue - m_dblXAxisStartOffset) / 1000f;

                    GraphPoint gpPrevPoint = null;
                    GraphPoint gpNewPoint = new GraphPoint();

                    // If the value is in the scale's range we can plot a point, or if the previous point was in the scale's
                    // range then we need to plot a brake point
                    if (dblYValue >= gsp.CANParameter.MinViewable && dblYValue <= gsp.CANParameter.MaxViewable)
                    {
                        // Once plotting has started, a point is first queued at the new X with the
                        // previous Y, so the line holds the old value until the new time and then
                        // steps. For example, a last Y of 40 and a new sample of 55 at 3.0 s give
                        // (3.0, 40) and then (3.0, 55). If the old value was out of range, that
                        // step point is NaN instead.
                        if (gsp.PlottingStarted)
                        {
                            gpPrevPoint = new GraphPoint();
                            gpPrevPoint.Value_X = dblXValue;
                            gpPrevPoint.Value_Y = ViewableOrBreak(gsp, gsp.LastValueY);
                        }

                        gpNewPoint.Value_X = dblXValue;
                        gpNewPoint.Value_Y = dblYValue;
                    }
                    else
                    {
                        // An out-of-range value queues only a NaN point, which breaks the line
                        // until a value comes back into range.
                        gpNewPoint.Value_X = dblXValue;
                        gpNewPoint.Value_Y = double.NaN;
                    }                    

                    // LastValueY keeps the raw value, even when it is out of range; later step and
                    // filler points pass it through ViewableOrBreak.
                    gsp.PlottingStarted = true;                    
                    gsp.LastValueX = dblXValue;
                    gsp.LastValueY = dblYValue;

                    // Add the point (and optinal break point) to the queue
                    lock (gsp.colGraphPointsToAdd)
                    {
                        if (gpPrevPoint != null)
                            gsp.colGraphPointsToAdd.Enqueue(gpPrevPoint);
                        gsp.colGraphPointsToAdd.Enqueue(gpNewPoint);

                        // maximum of 1 hour of data (number of points will depend on the configuration)
                        int MaxPoints = 3600000; // assume 1ms per message
                        // Above the cap, one oldest point is dropped per add. The queue only
                        // builds up this far while the timer is not draining it, for example while
                        // paused.
                        if (gsp.colGraphPointsToAdd.Count > MaxPoints)
                        {
                            gsp.colGraphPointsToAdd.Dequeue();
                        }
                    }                    
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Set by CreateGraph and used as the X axis of each new line series.
        /// </summary>
        private AxisX m_XAxis;

        /// <summary>
        /// Latest inactive band for each series. The timer extends it while the series is inactive
        /// and ends it when the series becomes active again.
        /// </summary>
        private Dictionary<GraphSeriesProperties, Band> m_dictActiveBands = new Dictionary<GraphSeriesProperties, Band>();

        /// <summary>
        /// Runs every 100 ms on the UI thread once CreateGraph enables it. While paused, nothing is
        /// drained, so AddPoint keeps queuing and the whole backlog is drawn on the first tick
        /// after resume.
        /// </summary>
        private void UpdateTimer_Tick(object sender, EventArgs e)
        {
            if (m_oLightningChart != null)
            {
                if (!m_bPause)
                {
                    // For each data series we need to check if there are any points that need to be added to the controls
                    int iSeriesCount = 0;
                    // iSeriesCount walks the list in step with the chart's series and Y axes, so
                    // position i is series i.
                    foreach (GraphSeriesProperties gsp in m_lstGraphSeries)
                    {
                        SeriesPoint[] seriesPoints = null;
                        lock (gsp.colGraphPointsToAdd)
                        {
                            if (gsp.colGraphPointsToAdd.Count > 0)
                            {
                                // The whole queue is copied into an array under the lock. The
                                // chart is then updated outside the lock, so AddPoint is only
                                // blocked while the copy runs.
                                seriesPoints = new SeriesPoint[gsp.colGraphPointsToAdd.Count];
                                int i = 0;
                                while (gsp.colGraphPointsToAdd.Count > 0)
                                {
                                    GraphPoint gp = gsp.colGraphPointsToAdd.Dequeue();

                                    seriesPoints[i].X = gp.Value_X;
                                    seriesPoints[i].Y = gp.Value_Y;
                                    if (seriesPoints[i].X > m_dblLastPointValue)
                                        m_dblLastPointValue = seriesPoints[i].X;

                                    i++;
                                }
                                gsp.TimeSincePointAdded = 0;
                            }
                            else if (gsp.PlottingStarted)
                            {
                                // When no message has arrived for more than 100 ms, the last value
                                // (or a break if it was outside the viewable range) is repeated
                                // 0.1 s after the last X. This keeps the trace moving
                                // with the scrolling axis. Example: LastValueX 12.3 gives a filler
                                // point at 12.4 on each quiet tick.
                                gsp.TimeSincePointAdded += UpdateTimer.Interval;

                                // The count grows by 100 per tick and must exceed 100, so the
                                // first quiet tick adds nothing and the second, at 200 ms, adds
                                // the first filler. A filler does not reset the count, so every
                                // quiet tick after that adds one more.
                                int iTimeThresholdMs = 100;
                                if(gsp.TimeSincePointAdded > iTimeThresholdMs)
                                {
                                    double dblCalculatedXValue = gsp.LastValueX + (Convert.ToDouble(UpdateTimer.Interval) / 1000f);

                                    seriesPoints = new SeriesPoint[1];
                                    seriesPoints[0].X = dblCalculatedXValue;
                                    seriesPoints[0].Y = ViewableOrBreak(gsp, gsp.LastValueY);

                                    gsp.LastValueX = dblCalculatedXValue;

                                    if (dblCalculatedXValue > m_dblLastPointValue)
                                        m_dblLastPointValue = dblCalculatedXValue;
                                }
                            }
                            // Active plot band
                            Band gspBand;
                            // A change to inactive opens a new zero-width band at the last X on
                            // this series' Y axis. A change to active sets the open band's end to
                            // the last X once and then leaves it there.
                            if (gsp.IsActiveChanged)
                            {
                                gsp.IsActiveChanged = false;
                                if (!gsp.IsActive)
                                {
                                    // Each series keeps a reference to its own latest band, so
                                    // when several series are inactive at the same time, each
                                    // series extends only its own band.
                                    Band inactiveBand = new Band(m_oLightningChart.ViewXY, m_oLightningChart.ViewXY.XAxes[0], m_oLightningChart.ViewXY.YAxes[iSeriesCount]);
                                    inactiveBand.Behind = true;
                                    inactiveBand.Binding = AxisBinding.XAxis;
                                    inactiveBand.Fill.Color = Color.FromArgb(100, Color.Red);
                                    inactiveBand.Fill.GradientColor = ChartTools.CalcGradient(inactiveBand.Fill.Color, Color.FromArgb(100, Color.Black), 30);
                                    inactiveBand.Fill.GradientDirection = 0;
                                    inactiveBand.ValueBegin = gsp.LastValueX;
                                    inactiveBand.ValueEnd = gsp.LastValueX;
                                    inactiveBand.Title.Visible = false;
                                    inactiveBand.ShowInLegendBox = false;
                                    inactiveBand.MouseInteraction = false;
                                    m_oLightningChart.ViewXY.Bands.Add(inactiveBand);
                                    m_dictActiveBands[gsp] = inactiveBand;
                                }
                                else if (m_dictActiveBands.TryGetValue(gsp, out gspBand))
                                {
                                    gspBand.ValueEnd = gsp.LastValueX;
                                }
                            }

                            // While the series is inactive, the band end follows LastValueX, which
                            // filler points keep moving forward.
                            if (!gsp.IsActive && m_dictActiveBands.TryGetValue(gsp, out gspBand))
                            {
                                gspBand.ValueEnd = gsp.LastValueX;
                            }
                        }

                        // Points are added in one batch per series, and the X axis scrolls to the
                        // newest X of any series.
                        if (seriesPoints != null)
                        {
                            m_oLightningChart.BeginUpdate();
                            m_oLightningChart.ViewXY.PointLineSeries[iSeriesCount].AddPoints(seriesPoints, false);
                            m_oLightningChart.ViewXY.XAxes[0].ScrollPosition = m_dblLastPointValue;
                            m_oLightningChart.EndUpdate();
                        }

                        iSeriesCount++;
                    }
                }
            }
        }

        /// <summary>
        /// Toggles whether the timer drains the queues; the button's colours are swapped while
        /// paused.
        /// </summary>
        private void btnPause_Click(object sender, EventArgs e)
        {
            m_bPause = !m_bPause;

            if (m_bPause)
            {
                btnPause.BackColor = m_ColourScheme.TextColour;
                btnPause.ForeColor = m_ColourScheme.BackgroundColour;
            }
            else
            {
                btnPause.BackColor = m_ColourScheme.BackgroundColour;
                btnPause.ForeColor = m_ColourScheme.TextColour;
            }


        }

        /// <summary>
        /// The scheme is applied to the chart and the pause button by the next CreateGraph.
        /// </summary>
        public void SetColourScheme(ColourScheme Scheme)
        {
            m_ColourScheme = Scheme;
        }

        public ColourScheme GetColourScheme()
        {
            return m_ColourScheme;
        }

        // Context menu item EDIT selected
        private void editToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // If "Edit" event attached to this contorl, fire it (pass back a reference to this control)
            if (ContextEdit != null)
            {
                ContextEdit(this, new EventArgs());
            }

        }

        private void closeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (CloseControl != null)
            {
                CloseControl(this, new EventArgs());
            }
        }

        private void propertiesToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Delete raises the same CloseControl event as the Close menu item.
        /// </summary>
        private void TimeGraph_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete)
            {
                if (CloseControl != null)
                {
                    CloseControl(this, new EventArgs());
                }
            }
        }

        /// <summary>
        /// Starts a drag only if hovering set SIZE or MOVE. A resize stores the current bounds and
        /// a move stores the pointer position. The parent's layout is suspended when the drag
        /// starts.
        /// </summary>
        private void Chart_MouseDown(object sender, MouseEventArgs e)
        {
            this.BringToFront();
            if (CtrlSizeMove == SizeMove.SIZE)
            {
                m_iStartL = this.Left;
                m_iStartT = this.Top;
                m_iStartW = this.Width;
                m_iStartH = this.Height;

                m_bDragging = true;

                this.Parent.SuspendLayout();
            }
            else if (CtrlSizeMove == SizeMove.MOVE)
            {
                m_iStartX = e.X;
                m_iStartY = e.Y;

                m_bDragging = true;

                this.Parent.SuspendLayout();
            }
        }

        /// <summary>
        /// Ends any drag; the next MouseMove picks a mode again from the pointer position.
        /// </summary>
        private void Chart_MouseUp(object sender, MouseEventArgs e)
        {
            m_bDragging = false;
        }

        /// <summary>
        /// With no drag under way, it classifies the pointer position: corners first, as 8-pixel
        /// squares, then the 4-pixel edges, then the interior as a move. For example, with a width
        /// of 326, a pointer at (320, 2) is in the top-right corner. During a drag, it hands off to
        /// CtrlMove or CtrlSize.
        /// </summary>
        private void Chart_MouseMove(object sender, MouseEventArgs e)
        {
            if (!m_bDragging)
            {
                if (e.Y < SIZE_GRIP_MARGIN * 2 && e.X < SIZE_GRIP_MARGIN * 2)
                {
                    this.Cursor = Cursors.SizeNWSE;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.TOPLEFT;
                }
                else if (e.Y < SIZE_GRIP_MARGIN * 2 && e.X > this.Width - (SIZE_GRIP_MARGIN * 2))
                {
                    this.Cursor = Cursors.SizeNESW;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.TOPRIGHT;
                }
                else if (e.Y > this.Height - (SIZE_GRIP_MARGIN * 2) && e.X < SIZE_GRIP_MARGIN * 2)
                {
                    this.Cursor = Cursors.SizeNESW;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.BOTTOMLEFT;
                }
                else if (e.Y > this.Height - (SIZE_GRIP_MARGIN * 2) && e.X > this.Width - (SIZE_GRIP_MARGIN * 2))
                {
                    this.Cursor = Cursors.SizeNWSE;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.BOTTOMRIGHT;
                }
                else if (e.X < SIZE_GRIP_MARGIN)
                {
                    this.Cursor = Cursors.SizeWE;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.LEFT;
                }
                else if (e.X > this.Width - SIZE_GRIP_MARGIN)
                {
                    this.Cursor = Cursors.SizeWE;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.RIGHT;
                }
                else if (e.Y < SIZE_GRIP_MARGIN)
                {
                    this.Cursor = Cursors.SizeNS;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.TOP;
                }
                else if (e.Y > this.Height - SIZE_GRIP_MARGIN)
                {
                    this.Cursor = Cursors.SizeNS;
                    CtrlSizeMove = SizeMove.SIZE;
                    CtrlSizePoints = SizePoints.BOTTOM;
                }
                else if (e.X > SIZE_GRIP_MARGIN && e.X < this.Width - SIZE_GRIP_MARGIN &&
                        e.Y > SIZE_GRIP_MARGIN && e.Y < this.Height - SIZE_GRIP_MARGIN)
                {
                    this.Cursor = Cursors.Arrow;
                    CtrlSizeMove = SizeMove.MOVE;
                }
                else
                {
                    // Positions exactly on a 4-pixel border line fail every test above and fall
                    // through to NONE.
                    this.Cursor = Cursors.Arrow;
                    CtrlSizeMove = SizeMove.NONE;
                }
            }
            else
            {
                if (CtrlSizeMove == SizeMove.MOVE)
                {
                    CtrlMove(e);
                }
                else if (CtrlSizeMove == SizeMove.SIZE)
                {
                    CtrlSize(e);
                }
            }
        }

        /// <summary>
        /// Each notch scales the control around its centre by one grid step per side. A 326 by 246
        /// control at (100, 100) becomes 346 by 266 at (90, 90) on wheel up, or 306 by 226 at (110,
        /// 110) on wheel down.
        /// </summary>
        private void Chart_MouseWheel(object sender, MouseEventArgs e)
        {
            Size sizeTmp = this.Size;
            Point ptTmp = this.Location;

            bool blnSizeUp = false;
            if (e.Delta < 0)
            {
                ptTmp.X = this.Location.X + GRID_SIZE;
                ptTmp.Y = this.Location.Y + GRID_SIZE;
                sizeTmp.Width = sizeTmp.Width - (GRID_SIZE * 2);
                sizeTmp.Height = sizeTmp.Height - (GRID_SIZE * 2);
            }
            else
            {
                ptTmp.X = this.Location.X - GRID_SIZE;
                ptTmp.Y = this.Location.Y - GRID_SIZE;
                sizeTmp.Width = sizeTmp.Width + (GRID_SIZE * 2);
                sizeTmp.Height = sizeTmp.Height + (GRID_SIZE * 2);
                blnSizeUp = true;
            }

            bool blnResize = false;
            // The change is dropped if it would go below MinimumSize, or, when growing, if the new
            // corner would pass the parent form's scrolled origin.
            if (sizeTmp.Width < MinimumSize.Width || sizeTmp.Height < MinimumSize.Height)
            {
                blnResize = true;
            }
            else if (blnSizeUp)
            {
                if (ptTmp.X < 0 - ParentForm.HorizontalScroll.Value || ptTmp.Y < 0 - ParentForm.VerticalScroll.Value)
                    blnResize = true;
            }

            if (!blnResize)
            {
                this.SuspendLayout();
                this.Size = sizeTmp;
                this.Location = ptTmp;
                this.ResumeLayout();
            }
        }

        /// <summary>
        /// While resizing, it only invalidates, which queues a repaint; otherwise Refresh repaints
        /// at once.
        /// </summary>
        private void Chart_Resize(object sender, EventArgs e)
        {
            if (CtrlSizeMove == SizeMove.SIZE)
                this.Invalidate();
            else
                this.Refresh();
        }

        /// <summary>
        /// Mouse coordinates are relative to the control, which moves along with the pointer, so
        /// the offset from the press point is the step to take. For example, a press at X 50 and a
        /// pointer at 73 give a 20-pixel move; a Left of 37 becomes 57 and then snaps down to 50.
        /// </summary>
        private void CtrlMove(MouseEventArgs e)
        {
            int iX = ((e.X - m_iStartX) / GRID_SIZE) * GRID_SIZE;
            int iY = ((e.Y - m_iStartY) / GRID_SIZE) * GRID_SIZE;

            int iTmpLeft = this.Left + iX;
            int iTmpTop = this.Top + iY;

            // Left and Top are kept at or beyond the parent form's scrolled origin.
            if (iTmpLeft < 0 - ParentForm.HorizontalScroll.Value)
                iTmpLeft = 0 - ParentForm.HorizontalScroll.Value;

            if (iTmpTop < 0 - ParentForm.VerticalScroll.Value)
                iTmpTop = 0 - ParentForm.VerticalScroll.Value;

            this.SuspendLayout();
            this.Left = iTmpLeft - (iTmpLeft % GRID_SIZE);
            this.Top = iTmpTop - (iTmpTop % GRID_SIZE);
            this.ResumeLayout();
        }

        /// <summary>
        /// iX and iY are the pointer position inside the control, snapped down to the grid. Right
        /// and bottom edges set the width or height directly from them. Left and top edges move the
        /// origin by them and change the size by the opposite amount.
        /// </summary>
        private void CtrlSize(MouseEventArgs e)
        {
            int CurrLeft = this.Left;
            int CurrWidth = this.Width;
            int CurrTop = this.Top;
            int CurrHeight = this.Height;
            int iX = (e.X / GRID_SIZE) * GRID_SIZE;
            int iY = (e.Y / GRID_SIZE) * GRID_SIZE;

            switch (CtrlSizePoints)
            {
                case SizePoints.TOPLEFT:
                    CurrLeft = m_iStartL + iX;
                    // The ternary always yields -iX, so the width shrinks as the left edge moves
                    // right. For example, a start Left of 100 and Width of 300 with the pointer at
                    // X -20 give a Left of 80 and a Width of 320.
                    CurrWidth = m_iStartW + (iX > 0 ? -iX : Math.Abs(iX));
                    CurrTop = m_iStartT + iY;
                    CurrHeight = m_iStartH + (iY > 0 ? -iY : Math.Abs(iY));
                    break;
                case SizePoints.TOP:
                    CurrTop = m_iStartT + iY;
                    CurrHeight = m_iStartH + (iY > 0 ? -iY : Math.Abs(iY));
                    break;
                case SizePoints.TOPRIGHT:
                    // For example, a pointer at X 247 snaps to 240, which becomes the new width.
                    CurrWidth = iX > MIN_SIZE ? iX : MIN_SIZE;
                    CurrTop = m_iStartT + iY;
                    CurrHeight = m_iStartH + (iY > 0 ? -iY : Math.Abs(iY));
                    break;
                case SizePoints.RIGHT:
                    CurrWidth = iX > MIN_SIZE ? iX : MIN_SIZE;
                    break;
                case SizePoints.BOTTOMRIGHT:
                    CurrWidth = iX > MIN_SIZE ? iX : MIN_SIZE;
                    CurrHeight = iY > MIN_SIZE ? iY : MIN_SIZE;
                    break;
                case SizePoints.BOTTOM:
                    CurrHeight = iY > MIN_SIZE ? iY : MIN_SIZE;
                    break;
                case SizePoints.BOTTOMLEFT:
                    CurrLeft = m_iStartL + iX;
                    CurrWidth = m_iStartW + (iX > 0 ? -iX : Math.Abs(iX));
                    CurrHeight = iY > MIN_SIZE ? iY : MIN_SIZE;
                    break;
                case SizePoints.LEFT:
                    CurrLeft = m_iStartL + iX;
                    CurrWidth = m_iStartW + (iX > 0 ? -iX : Math.Abs(iX));
                    break;
            }

            bool blnResize = false;
            // A result below MinimumSize, or an origin past the form's scrolled origin, leaves
            // both the bounds and the start values unchanged.
            if (CurrHeight < this.MinimumSize.Height || CurrWidth < this.MinimumSize.Width)
            {
                blnResize = true;
            }

            if (CurrLeft < 0 - ParentForm.HorizontalScroll.Value || CurrTop < 0 - ParentForm.VerticalScroll.Value)
                blnResize = true;

            if (!blnResize)
            {
                // Accepted bounds become the new start values, because the left and top edges are
                // measured from them on the next move.
                m_iStartL = CurrLeft;
                m_iStartW = CurrWidth;
                m_iStartT = CurrTop;
                m_iStartH = CurrHeight;

                this.SuspendLayout();
                this.SetBounds(CurrLeft, CurrTop, CurrWidth, CurrHeight);
                this.ResumeLayout();
            }
        }

        /// <summary>
        /// Detaches the mouse and CAN handlers and stops and disposes the timer, so neither the CAN
        /// wrapper nor the timer calls into a disposed control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.MouseMove -= Chart_MouseMove;
                this.MouseDown -= Chart_MouseDown;
                this.MouseUp -= Chart_MouseUp;
                this.MouseWheel -= Chart_MouseWheel;

                if (m_oLightningChart != null)
                {
                    m_oLightningChart.MouseMove -= Chart_MouseMove;
                    m_oLightningChart.MouseDown -= Chart_MouseDown;
                    m_oLightningChart.MouseUp -= Chart_MouseUp;
                    m_oLightningChart.MouseWheel -= Chart_MouseWheel;
                }

                CANWrapper.Instance().CANMessageRcvd -= NewCANData;

                if (UpdateTimer != null)
                {
                    UpdateTimer.Enabled = false;
                    UpdateTimer.Dispose();
                    UpdateTimer = null;
                }
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
