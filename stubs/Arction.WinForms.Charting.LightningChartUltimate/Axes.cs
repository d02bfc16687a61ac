// Stand-in for Arction LightningChart's axes (AxisX, AxisY), part of a renderer that no registry
// serves. An axis keeps its range and settings; the X axis scrolls to follow ScrollPosition.
using System.Drawing;
using Arction.WinForms.Charting.Views.ViewXY;

namespace Arction.WinForms.Charting.Axes
{
    public enum AxisValueType { Time }
    public enum XAxisScrollMode { Scrolling }
    public enum YAxesLayout { Stacked, Segmented }
    public enum AxisBinding { XAxis }

    public class GridOptions
    {
        public Color Color { get; set; }
        public LinePattern Pattern { get; set; }
    }

    public abstract class AxisBase
    {
        public ChartTitle Title { get; } = new ChartTitle();
        public GridOptions MajorGrid { get; } = new GridOptions();
        public VisibleOption MinorDivTickStyle { get; } = new VisibleOption();
        public bool ZoomingEnabled { get; set; }
        public bool MouseInteraction { get; set; }
        public bool AutoFormatLabels { get; set; }
        public double Minimum { get; private set; }
        public double Maximum { get; private set; }

        public void SetRange(double minimum, double maximum)
        {
            Minimum = minimum;
            Maximum = maximum;
        }
    }

    public class AxisX : AxisBase
    {
        private double m_dblScrollPosition;

        public AxisValueType ValueType { get; set; }
        public int LabelsAngle { get; set; }
        public XAxisScrollMode ScrollMode { get; set; }

        // Once the position passes the right end, the range moves on with it and keeps its span.
        // Example: a range of 0-10 and a position of 12.5 give 2.5-12.5.
        public double ScrollPosition
        {
            get { return m_dblScrollPosition; }
            set
            {
                m_dblScrollPosition = value;
                if (value > Maximum)
                    SetRange(Minimum + (value - Maximum), value);
            }
        }
    }

    public class AxisY : AxisBase
    {
        public AxisY(ViewXY view)
        {
        }
    }
}
