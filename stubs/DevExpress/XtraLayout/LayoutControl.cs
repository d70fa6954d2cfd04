// Stands in for DevExpress (DevExpress.XtraLayout): a layout control is a WinForms panel that holds its controls where
// they are placed; its groups, items and separators are kept as components (no form of the tree lays them out yet).
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using DevExpress.XtraCharts;

namespace DevExpress.XtraLayout
{
    public class BaseLayoutItem : Component
    {
    }

    public class LayoutControlItem : BaseLayoutItem
    {
    }

    public class LayoutControlGroup : BaseLayoutItem
    {
    }

    public class SimpleSeparator : BaseLayoutItem
    {
    }

    public class OptionsPrintControl
    {
        public bool AllowFitToPage { get; set; }
    }

    public class LayoutControl : Panel, ISupportInitialize
    {
        public OptionsPrintControl OptionsPrint { get; } = new OptionsPrintControl();

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>The WinForms print preview of the charts that the layout holds, placed as on screen inside its
        /// Margin, shrunk to the page when OptionsPrint.AllowFitToPage is set; there is no print engine, so the other
        /// controls are not drawn.</summary>
        public void ShowRibbonPrintPreview()
        {
            using (var document = new PrintDocument { DocumentName = FindForm()?.Text ?? Name })
            using (var preview = new PrintPreviewDialog { Document = document })
            {
                document.PrintPage += (s, e) =>
                {
                    float scale = !OptionsPrint.AllowFitToPage ? 1f : System.Math.Min(1f, System.Math.Min(
                        e.MarginBounds.Width / (float)(Width + Margin.Horizontal), e.MarginBounds.Height / (float)(Height + Margin.Vertical)));
                    e.Graphics.TranslateTransform(e.MarginBounds.Left + Margin.Left * scale, e.MarginBounds.Top + Margin.Top * scale);
                    e.Graphics.ScaleTransform(scale, scale);
                    foreach (var chart in Charts(this))
                    {
                        var at = chart.Location;
                        for (var parent = chart.Parent; parent != this; parent = parent.Parent) at.Offset(parent.Location);
                        chart.Draw(e.Graphics, new Rectangle(at, chart.Size));
                    }
                };
                preview.ShowDialog(FindForm());
            }
        }

        static IEnumerable<ChartControl> Charts(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                if (child is ChartControl chart) yield return chart;
                foreach (var inner in Charts(child)) yield return inner;
            }
        }
    }
}
