// Stands in for DevExpress (DevExpress.XtraEditors forms, user controls, input box and WindowsFormsSettings): plain
// WinForms forms that keep their look-and-feel settings; the input box is a small modal form of its own.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;

namespace DevExpress.XtraEditors
{
    public static class WindowsFormsSettings
    {
        /// <summary>The font that XtraForms and XtraUserControls made after it is set take.</summary>
        public static Font DefaultFont { get; set; }
        /// <summary>Kept as a flag: Mono has no per-process DPI setting.</summary>
        public static bool DPIAware { get; private set; }
        public static void SetDPIAware() { DPIAware = true; }
    }

    public class XtraForm : Form
    {
        public XtraForm()
        {
            if (WindowsFormsSettings.DefaultFont != null) Font = WindowsFormsSettings.DefaultFont;
        }

        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();

        /// <summary>Keeps the form within its MinimumSize, which Mono's Form lets a Width or Height set in code pass.</summary>
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, Math.Max(width, MinimumSize.Width), Math.Max(height, MinimumSize.Height), specified);
        }
    }

    public class XtraUserControl : UserControl
    {
        public XtraUserControl()
        {
            if (WindowsFormsSettings.DefaultFont != null) Font = WindowsFormsSettings.DefaultFont;
        }

        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }

    public static class XtraInputBox
    {
        /// <summary>Asks for a text; returns what the user typed on OK, or null on Cancel.</summary>
        public static string Show(string prompt, string title, string defaultResponse)
        {
            using (var form = new XtraForm { Text = title, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false, StartPosition = FormStartPosition.CenterScreen, ClientSize = new Size(360, 110) })
            {
                var label = new Label { Text = prompt, Location = new Point(10, 10), Size = new Size(340, 30) };
                var text = new TextBox { Text = defaultResponse ?? "", Location = new Point(10, 44), Width = 340 };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(194, 76) };
                var cancel = new Button { Text = "Annulla", DialogResult = DialogResult.Cancel, Location = new Point(275, 76) };
                form.Controls.AddRange(new Control[] { label, text, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                return form.ShowDialog() == DialogResult.OK ? text.Text : null;
            }
        }
    }
}
