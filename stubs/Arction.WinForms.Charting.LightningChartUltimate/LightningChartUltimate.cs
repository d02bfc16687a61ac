// Stand-in for Arction LightningChart's WinForms chart (LightningChartUltimate), a renderer that
// no registry serves. It keeps what TimeGraph hands it and paints only the series, as plain lines.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Arction.WinForms.Charting.Axes;
using Arction.WinForms.Charting.SeriesXY;
using Arction.WinForms.Charting.Views.ViewXY;

namespace Arction.WinForms.Charting
{
    public enum GradientFill { Solid }
    public enum MouseOverHighlight { None }
    // TimeGraph passes a raw value; the stand-in draws every line solid.
    public enum LinePattern { }
    public enum LineAntialias { Normal }
    public enum MouseButtonAction { None }

    public class ChartTitle
    {
        public string Text { get; set; } = "";
        public Color Color { get; set; }
        public MouseOverHighlight MouseHighlight { get; set; }
        public bool Visible { get; set; }
    }

    public class Fill
    {
        public Color Color { get; set; }
        public GradientFill GradientFill { get; set; }
        public Color GradientColor { get; set; }
        public double GradientDirection { get; set; }
    }

    public class VisibleOption
    {
        public bool Visible { get; set; }
    }

    public static class ChartTools
    {
        // Blends colour a towards colour b by the given percent (0 gives a, 100 gives b).
        public static Color CalcGradient(Color a, Color b, double percent)
        {
            Func<int, int, int> mix = (x, y) => x + (int)Math.Round((y - x) * percent / 100.0);
            return Color.FromArgb(mix(a.A, b.A), mix(a.R, b.R), mix(a.G, b.G), mix(a.B, b.B));
        }
    }

    public class LightningChartUltimate : Control
    {
        private int m_iUpdateDepth;

        // The stand-in has no licence of its own to check, so it accepts any key.
        public static void SetDeploymentKey(string key)
        {
        }

        public LightningChartUltimate()
        {
            ViewXY = new ViewXY();
            DoubleBuffered = true;
            ResizeRedraw = true;
        }

        public ViewXY ViewXY { get; }
        public ChartTitle Title { get; } = new ChartTitle();
        public Fill Background { get; } = new Fill();

        public void BeginUpdate()
        {
            m_iUpdateDepth++;
        }

        public void EndUpdate()
        {
            if (m_iUpdateDepth > 0 && --m_iUpdateDepth == 0)
                Invalidate();
        }

        // Each Y axis gets a horizontal strip, top to bottom in YAxes order; a series is drawn in
        // its axis's strip, scaled to that axis's range and to the first X axis.
        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(ViewXY.GraphBackground.Color);
            if (ViewXY.XAxes.Count == 0 || ViewXY.YAxes.Count == 0)
                return;
            AxisX x = ViewXY.XAxes[0];
            float h = Height / (float)ViewXY.YAxes.Count;
            foreach (PointLineSeries s in ViewXY.PointLineSeries)
            {
                int i = ViewXY.YAxes.IndexOf(s.AxisY);
                AxisY y = s.AxisY;
                if (i < 0 || x.Maximum <= x.Minimum || y.Maximum <= y.Minimum)
                    continue;
                float top = i * h;
                g.SetClip(new RectangleF(0, top, Width, h));
                var line = new List<PointF>();
                using (var pen = new Pen(s.LineStyle.Color, s.LineStyle.Width))
                {
                    foreach (SeriesPoint p in s.Points)
                    {
                        if (double.IsNaN(p.Y) || (s.DataBreaking.Enabled && p.Y.Equals(s.DataBreaking.Value)))
                        {
                            if (line.Count > 1)
                                g.DrawLines(pen, line.ToArray());
                            line.Clear();
                            continue;
                        }
                        line.Add(new PointF((float)((p.X - x.Minimum) / (x.Maximum - x.Minimum) * Width),
                            top + h - (float)((p.Y - y.Minimum) / (y.Maximum - y.Minimum) * h)));
                    }
                    if (line.Count > 1)
                        g.DrawLines(pen, line.ToArray());
                }
            }
            g.ResetClip();
        }
    }
}
