// Stands in for DevExpress (DevExpress.XtraEditors.BaseEdit): the base of the editors. An editor hosts the WinForms
// control that does the work, holds its EditValue and Properties (a repository item), shows the value in that control,
// takes back what the user types or picks, and raises EditValueChanged on itself and on its Properties.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>The tool tips that the stand-in's controls show.</summary>
    internal static class ToolTips
    {
        static readonly ToolTip shared = new ToolTip();
        public static void Set(Control control, string text) { shared.SetToolTip(control, text ?? ""); }
    }

    public abstract class BaseEdit : Control
    {
        RepositoryItem properties;
        object editValue;
        int showing;
        string toolTip;

        protected BaseEdit()
        {
            Size = new Size(100, 20);
        }

        /// <summary>The WinForms control that shows the value and takes the user's input.</summary>
        protected Control Inner { get; private set; }

        /// <summary>Puts the working control inside the editor, and passes its mouse and key events on as the editor's.</summary>
        protected void Host(Control inner)
        {
            Inner = inner;
            inner.Dock = DockStyle.Fill;
            Controls.Add(inner);
            ForwardEvents(inner);
        }

        internal void ForwardEvents(Control inner)
        {
            inner.Click += (s, e) => OnClick(e);
            inner.DoubleClick += (s, e) => OnDoubleClick(e);
            inner.MouseDown += (s, e) => OnMouseDown(e);
            inner.MouseUp += (s, e) => OnMouseUp(e);
            inner.KeyDown += (s, e) => OnKeyDown(e);
            inner.KeyUp += (s, e) => OnKeyUp(e);
            inner.KeyPress += (s, e) => OnKeyPress(e);
        }

        public RepositoryItem Properties
        {
            get
            {
                if (properties == null)
                {
                    var own = CreateRepositoryItem();
                    own.OwnerEdit = this;
                    UseProperties(own);
                }
                return properties;
            }
        }

        /// <summary>The editor's own kind of repository item.</summary>
        protected abstract RepositoryItem CreateRepositoryItem();

        /// <summary>Makes the given repository item this editor's Properties (a stand-alone item is shared, not copied).</summary>
        public BaseEdit UseProperties(RepositoryItem item)
        {
            if (properties != null) properties.PropertiesChanged -= PropertiesChanged;
            properties = item;
            properties.PropertiesChanged += PropertiesChanged;
            OnPropertiesChanged();
            return this;
        }

        void PropertiesChanged(object sender, EventArgs e) { OnPropertiesChanged(); }

        /// <summary>Shows the settings of Properties in the working control.</summary>
        protected virtual void OnPropertiesChanged()
        {
            if (Inner == null) return;
            var appearance = Enabled || !properties.AppearanceDisabled.Options.UseBackColor ? properties.Appearance : properties.AppearanceDisabled;
            appearance.ApplyTo(Inner);
            if (Inner is TextBoxBase box) box.ReadOnly = properties.ReadOnly;
            if (Inner is TextBox tb) tb.BorderStyle = properties.BorderStyle == BorderStyles.NoBorder ? BorderStyle.None : BorderStyle.FixedSingle;
            ShowEditValue();
        }

        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); if (properties != null) OnPropertiesChanged(); }

        public virtual object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                editValue = value;
                if (showing == 0) ShowEditValue();
                OnEditValueChanged();
            }
        }

        /// <summary>Takes a value the user typed or picked in the working control, and shows the edit value when a
        /// handler of the change has put another one in its place.</summary>
        protected void TakeUserValue(object value)
        {
            if (showing > 0) return;
            showing++;
            try { EditValue = value; } finally { showing--; }
            if (!Equals(editValue, value)) ShowEditValue();
        }

        /// <summary>Shows EditValue in the working control without taking it back as the user's input.</summary>
        protected void ShowEditValue()
        {
            if (Inner == null) return;
            showing++;
            try { ShowValue(editValue); } finally { showing--; }
        }

        protected abstract void ShowValue(object value);

        public event EventHandler EditValueChanged;

        protected virtual void OnEditValueChanged()
        {
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseEditValueChanged(this);
        }

        [Browsable(false)]
        public override string Text
        {
            get { return Inner != null ? Inner.Text : Properties.GetDisplayText(editValue); }
            set { EditValue = value; }
        }

        public bool ReadOnly { get { return Properties.ReadOnly; } set { Properties.ReadOnly = value; } }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>The bar manager or ribbon whose menus the editor would use; kept (the text box has its own menu).</summary>
        public DevExpress.Utils.Menu.IDXMenuManager MenuManager { get; set; }
        public string ToolTip { get { return toolTip; } set { toolTip = value; ToolTips.Set(Inner ?? this, value); } }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (Inner != null && Inner.CanFocus) Inner.Focus();
        }

        protected override void OnControlAdded(ControlEventArgs e) { base.OnControlAdded(e); if (toolTip != null) ToolTips.Set(e.Control, toolTip); }
    }
}
