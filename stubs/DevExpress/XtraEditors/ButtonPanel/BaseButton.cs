// Stands in for DevExpress (DevExpress.XtraEditors.ButtonPanel.BaseButton): a button of a flyout panel's button row.
using System;
using System.Drawing;

namespace DevExpress.XtraEditors.ButtonPanel
{
    public class BaseButton
    {
        internal Action Changed;
        string caption = "";
        bool visible = true, enabled = true;

        public BaseButton() { }
        public BaseButton(string caption) { this.caption = caption ?? ""; }

        public string Caption { get { return caption; } set { caption = value ?? ""; Changed?.Invoke(); } }
        public bool Visible { get { return visible; } set { visible = value; Changed?.Invoke(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Changed?.Invoke(); } }
        public Image Image { get; set; }
        public object Tag { get; set; }
        public string ToolTip { get; set; }
    }
}
