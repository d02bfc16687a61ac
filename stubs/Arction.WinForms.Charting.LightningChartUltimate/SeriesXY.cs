// Stand-in for Arction LightningChart's XY series and bands (PointLineSeries, SeriesPoint, Band),
// part of a renderer that no registry serves. A series keeps its points for the chart to draw.
using System.Collections.Generic;
using System.Drawing;
using Arction.WinForms.Charting.Axes;
using Arction.WinForms.Charting.Views.ViewXY;

namespace Arction.WinForms.Charting.SeriesXY
{
    public struct SeriesPoint
    {
        public double X;
        public double Y;
    }

    // A point whose Y equals Value breaks the line there.
    public class DataBreakingOptions
    {
        public bool Enabled { get; set; }
        public double Value { get; set; }
    }

    public class LineStyle
    {
        public Color Color { get; set; }
        public LineAntialias AntiAliasing { get; set; }
        public float Width { get; set; }
    }

    public class PointLineSeries
    {
        private readonly ViewXY m_View;

        public PointLineSeries(ViewXY view, AxisX axisX, AxisY axisY)
        {
            m_View = view;
            AxisX = axisX;
            AxisY = axisY;
        }

        public AxisX AxisX { get; }
        public AxisY AxisY { get; }
        public DataBreakingOptions DataBreaking { get; } = new DataBreakingOptions();
        public LineStyle LineStyle { get; } = new LineStyle();
        public bool MouseInteraction { get; set; }
        public List<SeriesPoint> Points { get; } = new List<SeriesPoint>();

        // Points come in rising X order. The chart is redrawn at its EndUpdate.
        public void AddPoints(SeriesPoint[] points, bool invalidate)
        {
            Points.AddRange(points);
            if (m_View.DropOldSeriesData && Points.Count > 0 && Points[0].X < AxisX.Minimum)
                Points.RemoveAll(p => p.X < AxisX.Minimum);
        }
    }

    public class Band
    {
        public Band(ViewXY view, AxisX axisX, AxisY axisY)
        {
            AxisX = axisX;
            AxisY = axisY;
        }

        public AxisX AxisX { get; }
        public AxisY AxisY { get; }
        public bool Behind { get; set; }
        public AxisBinding Binding { get; set; }
        public Fill Fill { get; } = new Fill();
        public double ValueBegin { get; set; }
        public double ValueEnd { get; set; }
        public ChartTitle Title { get; } = new ChartTitle();
        public bool ShowInLegendBox { get; set; }
        public bool MouseInteraction { get; set; }
    }
}
