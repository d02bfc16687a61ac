// Stand-in for Arction LightningChart's XY view (ViewXY and its options), part of a renderer that
// no registry serves. It holds the axes, series, bands and legend boxes that TimeGraph sets up.
using System.Collections.Generic;
using Arction.WinForms.Charting.Axes;
using Arction.WinForms.Charting.SeriesXY;

namespace Arction.WinForms.Charting.Views.ViewXY
{
    public class AxisLayoutOptions
    {
        public YAxesLayout YAxesLayout { get; set; }
    }

    public class ZoomPanOptions
    {
        public MouseButtonAction LeftMouseButtonAction { get; set; }
        public MouseButtonAction RightMouseButtonAction { get; set; }
        public MouseButtonAction MiddleMouseButtonAction { get; set; }
        public bool MultiTouchZoomEnabled { get; set; }
    }

    public class LegendBoxXY
    {
        public bool Visible { get; set; }
        public VisibleOption Shadow { get; } = new VisibleOption();
    }

    // A new view has one X axis and one legend box; Y axes and series are added by the caller.
    public class ViewXY
    {
        public ViewXY()
        {
            XAxes.Add(new AxisX());
            LegendBoxes.Add(new LegendBoxXY());
        }

        // Series let go of points that scroll out to the left of their X axis.
        public bool DropOldSeriesData { get; set; }
        public Fill GraphBackground { get; } = new Fill();
        public AxisLayoutOptions AxisLayout { get; } = new AxisLayoutOptions();
        public ZoomPanOptions ZoomPanOptions { get; } = new ZoomPanOptions();
        public List<AxisX> XAxes { get; } = new List<AxisX>();
        public List<AxisY> YAxes { get; } = new List<AxisY>();
        public List<PointLineSeries> PointLineSeries { get; } = new List<PointLineSeries>();
        public List<Band> Bands { get; } = new List<Band>();
        public List<LegendBoxXY> LegendBoxes { get; } = new List<LegendBoxXY>();
    }
}
