// Stands in for DevExpress (DevExpress.Utils flyout panels): a panel hidden until ShowPopup, which places it on its
// OwnerControl by Options.AnchorType (Manual: at Options.Location) and brings it to the front; a row of
// OptionsButtonPanel.Buttons raises ButtonClick.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils.Win;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.ButtonPanel;

namespace DevExpress.Utils
{
    public class PeekFormButton : BaseButton
    {
        public PeekFormButton() { }
        public PeekFormButton(string caption) : base(caption) { }
    }

    public class FlyoutPanelOptions
    {
        public PopupToolWindowAnchor AnchorType { get; set; } = PopupToolWindowAnchor.TopLeft;
        public Point Location { get; set; }
        public bool CloseOnOuterClick { get; set; }
    }

    public class FlyoutPanelButtonCollection : Collection<BaseButton>
    {
        internal Action Changed;
        public void AddRange(BaseButton[] buttons) { foreach (var b in buttons) Add(b); }
        protected override void InsertItem(int index, BaseButton item) { base.InsertItem(index, item); item.Changed = Changed; Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
    }

    public class FlyoutPanelButtonOptions
    {
        internal Action Changed;
        bool showButtonPanel;
        int buttonPanelHeight = 30;

        public FlyoutPanelButtonOptions() { Buttons.Changed = () => Changed?.Invoke(); }

        public bool ShowButtonPanel { get { return showButtonPanel; } set { showButtonPanel = value; Changed?.Invoke(); } }
        public int ButtonPanelHeight { get { return buttonPanelHeight; } set { buttonPanelHeight = value; Changed?.Invoke(); } }
        public FlyoutPanelButtonCollection Buttons { get; } = new FlyoutPanelButtonCollection();
    }

    public class FlyoutPanelButtonClickEventArgs : EventArgs
    {
        public FlyoutPanelButtonClickEventArgs(BaseButton button) { Button = button; }
        public BaseButton Button { get; }
    }

    public class FlyoutPanelEventArgs : CancelEventArgs
    {
    }

    public delegate void FlyoutPanelButtonClickEventHandler(object sender, FlyoutPanelButtonClickEventArgs e);
    public delegate void FlyoutPanelEventHandler(object sender, FlyoutPanelEventArgs e);

    public class FlyoutPanel : UserControl, ISupportInitialize
    {
        readonly FlowLayoutPanel buttonRow = new FlowLayoutPanel { Dock = DockStyle.Top, Visible = false, FlowDirection = FlowDirection.RightToLeft };

        public FlyoutPanel()
        {
            Visible = false;
            BorderStyle = BorderStyle.FixedSingle;
            Controls.Add(buttonRow);
            OptionsButtonPanel.Changed = BuildButtons;
        }

        public Control OwnerControl { get; set; }
        public FlyoutPanelOptions Options { get; } = new FlyoutPanelOptions();
        public FlyoutPanelButtonOptions OptionsButtonPanel { get; } = new FlyoutPanelButtonOptions();
        public bool IsPopupOpen { get; private set; }

        public event FlyoutPanelButtonClickEventHandler ButtonClick;
        public event FlyoutPanelEventHandler Showing;

        public void ShowPopup()
        {
            var e = new FlyoutPanelEventArgs();
            Showing?.Invoke(this, e);
            if (e.Cancel) return;
            if (OwnerControl != null && Parent != null)
                Location = PopupLocation();
            IsPopupOpen = true;
            Visible = true;
            BringToFront();
        }

        public void HidePopup() { HidePopup(false); }
        public void HidePopup(bool immediate) { IsPopupOpen = false; Visible = false; }

        /// <summary>Where the panel opens: on its owner's bounds, in its parent's coordinates.</summary>
        Point PopupLocation()
        {
            Rectangle owner = Parent.RectangleToClient(OwnerControl.RectangleToScreen(OwnerControl.ClientRectangle));
            int left = owner.Left, center = owner.Left + (owner.Width - Width) / 2, right = owner.Right - Width;
            int top = owner.Top, middle = owner.Top + (owner.Height - Height) / 2, bottom = owner.Bottom - Height;
            switch (Options.AnchorType)
            {
                case PopupToolWindowAnchor.Manual: return new Point(owner.Left + Options.Location.X, owner.Top + Options.Location.Y);
                case PopupToolWindowAnchor.Top: return new Point(center, top);
                case PopupToolWindowAnchor.TopRight: return new Point(right, top);
                case PopupToolWindowAnchor.Left: return new Point(left, middle);
                case PopupToolWindowAnchor.Center: return new Point(center, middle);
                case PopupToolWindowAnchor.Right: return new Point(right, middle);
                case PopupToolWindowAnchor.BottomLeft: return new Point(left, bottom);
                case PopupToolWindowAnchor.Bottom: return new Point(center, bottom);
                case PopupToolWindowAnchor.BottomRight: return new Point(right, bottom);
                default: return new Point(left, top);
            }
        }

        void BuildButtons()
        {
            buttonRow.Controls.Clear();
            buttonRow.Height = OptionsButtonPanel.ButtonPanelHeight;
            buttonRow.Visible = OptionsButtonPanel.ShowButtonPanel;
            foreach (var button in OptionsButtonPanel.Buttons)
            {
                if (!button.Visible) continue;
                var b = new Button { Text = button.Caption, Image = button.Image, Enabled = button.Enabled, AutoSize = true, TextImageRelation = TextImageRelation.ImageBeforeText };
                var pressed = button;
                b.Click += (s, e) => ButtonClick?.Invoke(this, new FlyoutPanelButtonClickEventArgs(pressed));
                buttonRow.Controls.Add(b);
            }
        }

        public void BeginInit() { }
        public void EndInit() { BuildButtons(); }
    }

    /// <summary>The content panel of a flyout panel.</summary>
    public class FlyoutPanelControl : PanelControl
    {
        public FlyoutPanel FlyoutPanel { get; set; }
    }
}
