// Stands in for DevExpress (DevExpress.XtraEditors TextEdit, MemoEdit, ButtonEdit): a WinForms TextBox does the
// editing; a button edit adds its editor buttons beside the box and raises ButtonClick when one is pressed.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>The text box inside a text editor.</summary>
    public class TextBoxMaskBox : TextBox
    {
    }

    public class TextEdit : BaseEdit
    {
        readonly TextBoxMaskBox box = new TextBoxMaskBox();

        public TextEdit()
        {
            Host(box);
            box.TextChanged += (s, e) => TakeUserValue(Properties.Mask.ValueOf(box.Text, EditValue));
            box.KeyPress += (s, e) => { if (Properties.Mask.Refuses(e.KeyChar)) e.Handled = true; };
        }

        public new RepositoryItemTextEdit Properties { get { return (RepositoryItemTextEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemTextEdit(); }

        public TextBoxMaskBox MaskBox { get { return box; } }
        public string SelectedText { get { return box.SelectedText; } set { box.SelectedText = value; } }
        public void Paste() { box.Paste(); }

        protected override void OnPropertiesChanged()
        {
            var p = Properties;
            // A MaxLength of 0 caps the box at 32767 characters here, while DevExpress takes 0 as
            // no limit.
            box.MaxLength = p.MaxLength > 0 ? p.MaxLength : 32767;
            box.UseSystemPasswordChar = p.UseSystemPasswordChar;
            box.PasswordChar = p.PasswordChar;
            base.OnPropertiesChanged();
            // Only DisableTextEditor has an effect in this stub; DevExpress also acts on
            // HideTextEditor, which hides the text box, and this stub ignores it.
            if (p.TextEditStyle == TextEditStyles.DisableTextEditor) box.ReadOnly = true;
        }

        protected override void ShowValue(object value)
        {
            box.Text = value is string s ? s : Properties.GetDisplayText(value);
        }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit()
        {
            MaskBox.Multiline = true;
            MaskBox.AcceptsReturn = true;
            MaskBox.ScrollBars = ScrollBars.Vertical;
            Size = new Size(100, 96);
        }

        public new RepositoryItemMemoEdit Properties { get { return (RepositoryItemMemoEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemMemoEdit(); }
    }

    public class ButtonEdit : TextEdit
    {
        readonly FlowLayoutPanel buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, WrapContents = false, Margin = Padding.Empty };

        public ButtonEdit()
        {
            Controls.Add(buttonPanel);
            buttonPanel.BringToFront();
            MaskBox.BringToFront();
        }

        public new RepositoryItemButtonEdit Properties { get { return (RepositoryItemButtonEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemButtonEdit(); }

        public event ButtonPressedEventHandler ButtonClick;

        /// <summary>Raises ButtonClick for a button, as a press on it does.</summary>
        public void PerformClick(EditorButton button)
        {
            var e = new ButtonPressedEventArgs(button);
            ButtonClick?.Invoke(this, e);
            Properties.RaiseButtonClick(this, e);
        }

        protected override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            buttonPanel.Controls.Clear();
            foreach (var editorButton in Properties.Buttons)
            {
                if (!editorButton.Visible) continue;
                var b = new Button
                {
                    Text = editorButton.DisplayText, Image = editorButton.ImageOptions.Image, Enabled = editorButton.Enabled && Enabled,
                    Margin = Padding.Empty, Padding = Padding.Empty, FlatStyle = FlatStyle.Flat, TabStop = false,
                    Width = editorButton.Width > 0 ? editorButton.Width : Math.Max(20, TextRenderer.MeasureText(editorButton.DisplayText, Font).Width + 6),
                    Height = Math.Max(16, ClientSize.Height),
                };
                var pressed = editorButton;
                b.Click += (s, e) => PerformClick(pressed);
                if (!string.IsNullOrEmpty(editorButton.ToolTip)) ToolTips.Set(b, editorButton.ToolTip);
                buttonPanel.Controls.Add(b);
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            foreach (Control b in buttonPanel.Controls) b.Height = Math.Max(16, ClientSize.Height);
        }
    }
}
