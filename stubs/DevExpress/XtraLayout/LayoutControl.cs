// Stands in for DevExpress (DevExpress.XtraLayout): a layout control is a WinForms panel; its items hold the controls
// it lays out, and an item's control is placed at the item's bounds inside it.
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    public class BaseLayoutItem : Component
    {
        Rectangle bounds;

        public string Name { get; set; } = "";
        public string Text { get; set; } = "";
        public bool TextVisible { get; set; } = true;
        internal LayoutControlGroup Group { get; set; }
        public Point Location { get { return bounds.Location; } set { bounds.Location = value; Place(); } }
        public Size Size { get { return bounds.Size; } set { bounds.Size = value; Place(); } }
        internal Rectangle Bounds { get { return bounds; } }

        internal virtual void Place() { }
    }

    public class LayoutControlItem : BaseLayoutItem
    {
        Control control;

        public Control Control { get { return control; } set { control = value; Place(); } }

        internal override void Place()
        {
            var owner = Group?.Owner;
            if (control == null || owner == null || Size.IsEmpty) return;
            if (control.Parent != owner) owner.Controls.Add(control);
            control.Bounds = Bounds;
        }
    }

    public class SimpleSeparator : BaseLayoutItem
    {
    }

    public class LayoutItemCollection : Collection<BaseLayoutItem>
    {
        readonly LayoutControlGroup group;
        internal LayoutItemCollection(LayoutControlGroup group) { this.group = group; }
        public void AddRange(BaseLayoutItem[] items) { foreach (var i in items) Add(i); }
        protected override void InsertItem(int index, BaseLayoutItem item) { base.InsertItem(index, item); item.Group = group; item.Place(); }
    }

    public class LayoutControlGroup : BaseLayoutItem
    {
        public LayoutControlGroup() { Items = new LayoutItemCollection(this); }

        public LayoutItemCollection Items { get; }
        public bool GroupBordersVisible { get; set; } = true;
        internal LayoutControl Owner { get { return ownerControl ?? Group?.Owner; } set { ownerControl = value; foreach (var i in Items) i.Place(); } }
        LayoutControl ownerControl;

        internal override void Place() { foreach (var i in Items) i.Place(); }
    }

    public class OptionsPrintControl
    {
        public bool AllowFitToPage { get; set; }
    }

    public class LayoutControl : Panel, ISupportInitialize
    {
        LayoutControlGroup root;

        public LayoutControl() { Root = new LayoutControlGroup(); }

        public LayoutControlGroup Root { get { return root; } set { root = value; if (value != null) value.Owner = this; } }
        public OptionsPrintControl OptionsPrint { get; } = new OptionsPrintControl();

        public void BeginInit() { }
        public void EndInit() { }
    }
}
