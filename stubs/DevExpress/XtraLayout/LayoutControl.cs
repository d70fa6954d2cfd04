// Stands in for DevExpress (DevExpress.XtraLayout): a layout control is a WinForms panel that holds its controls where
// they are placed; its groups, items and separators are kept as components (no form of the tree lays them out yet).
using System.ComponentModel;
using System.Windows.Forms;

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
    }
}
