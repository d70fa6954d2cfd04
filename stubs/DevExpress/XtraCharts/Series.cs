// Stands in for DevExpress (DevExpress.XtraCharts series, points and views): a series holds its points (argument,
// value, colour, tag) and its view; any change repaints the chart that shows it. A pie or doughnut view is drawn as
// slices, a series without a view as bars.
using System;
using System.Collections.ObjectModel;
using System.Drawing;

namespace DevExpress.XtraCharts
{
    public class SeriesPoint
    {
        Color color = Color.Empty;

        public SeriesPoint(object argument, double value)
        {
            Argument = argument;
            Value = value;
        }

        internal SeriesBase Series;
        internal double Value { get; }

        public object Argument { get; set; }
        public object Tag { get; set; }
        /// <summary>The colour of the point's bar or slice; Empty takes one from the chart's palette.</summary>
        public Color Color { get { return color; } set { color = value; Series?.Repaint(); } }
    }

    /// <summary>A list of series or points that tells its owner of each change, so that the chart repaints.</summary>
    public class ChartElementCollection<T> : Collection<T>
    {
        readonly Action<T> adopt;
        readonly Action changed;

        internal ChartElementCollection(Action<T> adopt, Action changed) { this.adopt = adopt; this.changed = changed; }

        protected override void InsertItem(int index, T item) { adopt(item); base.InsertItem(index, item); changed(); }
        protected override void SetItem(int index, T item) { adopt(item); base.SetItem(index, item); changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); changed(); }
        protected override void ClearItems() { base.ClearItems(); changed(); }
    }

    public class SeriesPointCollection : ChartElementCollection<SeriesPoint>
    {
        internal SeriesPointCollection(SeriesBase owner) : base(point => point.Series = owner, owner.Repaint) { }
    }

    public abstract class SeriesViewBase
    {
    }

    /// <summary>The text drawn in the middle of a pie or doughnut.</summary>
    public class PieTotalLabel
    {
        public bool Visible { get; set; }
        public string TextPattern { get; set; }
    }

    public class PieSeriesView : SeriesViewBase
    {
        public PieTotalLabel TotalLabel { get; } = new PieTotalLabel();
    }

    /// <summary>Each series with this view is one ring around a hole; the first series is the innermost ring.</summary>
    public class NestedDoughnutSeriesView : PieSeriesView
    {
    }

    public class SeriesBase
    {
        bool visible = true;
        SeriesViewBase view;

        public SeriesBase() { Points = new SeriesPointCollection(this); }

        internal ChartControl Chart;
        internal void Repaint() { Chart?.Invalidate(); }

        public SeriesPointCollection Points { get; }
        public bool Visible { get { return visible; } set { visible = value; Repaint(); } }
        public SeriesViewBase View { get { return view; } set { view = value; Repaint(); } }
    }

    public class Series : SeriesBase
    {
        public string Name { get; set; }
    }

    public class SeriesCollection : ChartElementCollection<Series>
    {
        internal SeriesCollection(ChartControl owner) : base(series => series.Chart = owner, owner.Invalidate) { }
    }
}
