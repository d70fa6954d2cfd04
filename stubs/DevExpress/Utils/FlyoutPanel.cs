// Stands in for DevExpress (DevExpress.Utils flyout panels): a panel hidden until ShowPopup, which places it on its
// OwnerControl by Options.AnchorType (Manual: at Options.Location) and brings it to the front; a row of
// OptionsButtonPanel.Buttons above the content raises ButtonClick, and with Options.CloseOnOuterClick a mouse button
// pressed outside the open panel hides it.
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
            if (Options.CloseOnOuterClick && !IsPopupOpen) Application.AddMessageFilter(outerClick ?? (outerClick = new OuterClickFilter(this)));
            IsPopupOpen = true;
            Visible = true;
            BringToFront();
        }

        public void HidePopup() { HidePopup(false); }

        /// <summary>
        /// The panel shows and hides at once in this stub, and the immediate argument is ignored,
        /// whereas DevExpress flyout panels animate opening and closing unless hiding is asked to
        /// be immediate.
        /// </summary>
        public void HidePopup(bool immediate)
        {
            if (outerClick != null) Application.RemoveMessageFilter(outerClick);
            IsPopupOpen = false;
            Visible = false;
        }

        OuterClickFilter outerClick;

        protected override void Dispose(bool disposing)
        {
            if (disposing && outerClick != null) Application.RemoveMessageFilter(outerClick);
            base.Dispose(disposing);
        }

        /// <summary>Hides the open panel when a mouse button goes down outside it.</summary>
        sealed class OuterClickFilter : IMessageFilter
        {
            const int WM_LBUTTONDOWN = 0x201, WM_RBUTTONDOWN = 0x204, WM_MBUTTONDOWN = 0x207;
            readonly FlyoutPanel panel;

            public OuterClickFilter(FlyoutPanel panel) { this.panel = panel; }

            public bool PreFilterMessage(ref Message m)
            {
                if ((m.Msg == WM_LBUTTONDOWN || m.Msg == WM_RBUTTONDOWN || m.Msg == WM_MBUTTONDOWN) && panel.IsPopupOpen
                    && !panel.RectangleToScreen(panel.ClientRectangle).Contains(Control.MousePosition))
                    panel.BeginInvoke((Action)panel.HidePopup);   // after the filters have run, as it takes this one away
                return false;
            }
        }

        /// <summary>Keeps the button row last among the panel's controls, so that it docks first and a content docked to
        /// fill the panel takes the room under it.</summary>
        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control != buttonRow) buttonRow.SendToBack();
        }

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
