// Stands in for DevExpress (DevExpress.XtraCharts.ChartControl): a WinForms control that draws its visible series
// plainly with GDI+ (pie and doughnut series as slices in nested rings with the total label in the middle, other series
// as bars) beside a legend of every point and its value; CalcHitInfo returns the point whose slice or bar is under a
// location. No skins, animations, labels on the slices or chart designer.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

namespace DevExpress.XtraCharts
{
    /// <summary>
    /// Only SeriesPoint is kept here; DevExpress's ChartHitInfo also tells which series, legend
    /// item or other chart element lies under the location.
    /// </summary>
    public class ChartHitInfo
    {
        /// <summary>The point under the location, or null.</summary>
        public SeriesPoint SeriesPoint { get; internal set; }
    }

    /// <summary>
    /// Empty in this stub, so a CustomPaint handler gets no Graphics from its arguments; DevExpress
    /// passes the chart's Graphics in them to draw on.
    /// </summary>
    public class CustomPaintEventArgs : EventArgs
    {
    }

    public delegate void CustomPaintEventHandler(object sender, CustomPaintEventArgs e);

    public class ChartControl : Control
    {
        static readonly Color[] Palette =
        {
            Color.FromArgb(91, 155, 213), Color.FromArgb(237, 125, 49), Color.FromArgb(165, 165, 165), Color.FromArgb(255, 192, 0),
            Color.FromArgb(68, 114, 196), Color.FromArgb(112, 173, 71), Color.FromArgb(38, 68, 120), Color.FromArgb(158, 72, 14),
        };

        class Shape
        {
            public SeriesPoint Point;
            public GraphicsPath Path;
        }

        public ChartControl()
        {
            Series = new SeriesCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
        }

        public SeriesCollection Series { get; }

        /// <summary>Raised after the chart has been drawn.</summary>
        public event CustomPaintEventHandler CustomPaint;

        /// <summary>Finds the point whose slice or bar holds the location (client coordinates).</summary>
        public ChartHitInfo CalcHitInfo(int x, int y)
        {
            var hit = new ChartHitInfo();
            foreach (var shape in Layout(ClientRectangle))
                using (shape.Path)
                    if (hit.SeriesPoint == null && shape.Path.IsVisible(x, y))
                        hit.SeriesPoint = shape.Point;
            return hit;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
            CustomPaint?.Invoke(this, new CustomPaintEventArgs());
        }

        IEnumerable<SeriesBase> VisibleSeries() { return Series.Where(s => s.Visible); }

        static Color ColorOf(SeriesPoint point)
        {
            return point.Color.IsEmpty ? Palette[point.Series.Points.IndexOf(point) % Palette.Length] : point.Color;
        }

        /// <summary>Where the slices or bars go: the bounds less the legend on the right.</summary>
        static Rectangle PlotArea(Rectangle bounds)
        {
            int legend = Math.Min(bounds.Width * 2 / 5, 260);
            return new Rectangle(bounds.Left + 8, bounds.Top + 8, Math.Max(bounds.Width - legend - 16, 1), Math.Max(bounds.Height - 16, 1));
        }

        /// <summary>The slice or bar of each visible point with a positive value, laid out in the bounds.</summary>
        List<Shape> Layout(Rectangle bounds)
        {
            var shapes = new List<Shape>();
            Rectangle plot = PlotArea(bounds);
            var pies = VisibleSeries().Where(s => s.View is PieSeriesView).ToList();
            if (pies.Count > 0)
            {
                float outer = Math.Min(plot.Width, plot.Height) / 2f;
                float hole = pies.Any(s => s.View is NestedDoughnutSeriesView) ? outer * 0.4f : 0f;
                float ring = (outer - hole) / pies.Count;
                PointF center = new PointF(plot.Left + plot.Width / 2f, plot.Top + plot.Height / 2f);
                Func<float, RectangleF> circle = r => new RectangleF(center.X - r, center.Y - r, 2 * r, 2 * r);
                for (int i = 0; i < pies.Count; i++)
                {
                    float inner = hole + i * ring;
                    double total = pies[i].Points.Sum(p => Math.Max(p.Value, 0));
                    float start = -90f;
                    foreach (var point in pies[i].Points)
                    {
                        float sweep = total > 0 ? (float)(Math.Max(point.Value, 0) / total * 360) : 0f;
                        if (sweep <= 0) continue;
                        var path = new GraphicsPath();
                        RectangleF rim = circle(inner + ring);
                        if (inner <= 0)
                            path.AddPie(rim.X, rim.Y, rim.Width, rim.Height, start, sweep);
                        else
                        {
                            path.AddArc(rim, start, sweep);
                            path.AddArc(circle(inner), start + sweep, -sweep);
                            path.CloseFigure();
                        }
                        shapes.Add(new Shape { Point = point, Path = path });
                        start += sweep;
                    }
                }
                return shapes;
            }
            var bars = VisibleSeries().ToList();
            var arguments = bars.SelectMany(s => s.Points).Select(p => Convert.ToString(p.Argument)).Distinct().ToList();
            double max = bars.SelectMany(s => s.Points).Select(p => p.Value).DefaultIfEmpty(0).Max();
            // Points of zero or negative value get no bar here, and nothing is drawn when no value
            // is positive; DevExpress draws negative values as bars below the axis.
            if (arguments.Count == 0 || max <= 0) return shapes;
            float group = plot.Width / (float)arguments.Count, bar = group / (bars.Count + 1);
            for (int i = 0; i < bars.Count; i++)
                foreach (var point in bars[i].Points.Where(p => p.Value > 0))
                {
                    float height = (float)(point.Value / max * plot.Height);
                    var path = new GraphicsPath();
                    path.AddRectangle(new RectangleF(plot.Left + arguments.IndexOf(Convert.ToString(point.Argument)) * group + bar / 2 + i * bar, plot.Bottom - height, bar, height));
                    shapes.Add(new Shape { Point = point, Path = path });
                }
            return shapes;
        }

        /// <summary>Draws the chart in the bounds of a graphics (the control's own, or a printed page's).</summary>
        internal void Draw(Graphics g, Rectangle bounds)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            foreach (var shape in Layout(bounds))
                using (shape.Path)
                using (var brush = new SolidBrush(ColorOf(shape.Point)))
                {
                    g.FillPath(brush, shape.Path);
                    g.DrawPath(Pens.White, shape.Path);
                }
            Rectangle plot = PlotArea(bounds);
            var pie = VisibleSeries().Select(s => s.View).OfType<PieSeriesView>().FirstOrDefault();
            // The pattern is drawn here exactly as written; DevExpress replaces placeholders in
            // it, such as {TV}, with the pie's total value.
            if (pie != null && pie.TotalLabel.Visible && !string.IsNullOrEmpty(pie.TotalLabel.TextPattern))
                using (var format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                    g.DrawString(pie.TotalLabel.TextPattern, Font, Brushes.Black, plot, format);
            else if (pie == null)
                g.DrawLine(Pens.Gray, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
            int y = bounds.Top + 8, line = Font.Height + 4;
            foreach (var point in VisibleSeries().SelectMany(s => s.Points))
            {
                using (var brush = new SolidBrush(ColorOf(point)))
                    g.FillRectangle(brush, plot.Right + 16, y + 2, line - 6, line - 6);
                g.DrawString(string.Format("{0}: {1:0.##}", point.Argument, point.Value), Font, Brushes.Black, plot.Right + 16 + line, y);
                y += line;
            }
        }
    }
}
