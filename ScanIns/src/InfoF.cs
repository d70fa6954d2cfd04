/*
 * Builds a fixed-size modal box entirely in code: it shows the given title, the product name and
 * this assembly's version in the given DevExpress skin.
 */
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace ScanIns
{
    /// <summary>
    /// The "Info" window: the program's title, name and version in the skin given, closed with OK.
    /// </summary>
    public class InfoF : XtraForm
    {
        public InfoF(string title, string skin)
        {
            LookAndFeel.SetSkinStyle(skin);
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 100);
            LabelControl label = new LabelControl();
            label.Location = new Point(12, 12);
            label.Size = new Size(336, 40);
            // The newline puts the title on the first line and the product name and version on the
            // second.
            label.Text = title + "\n" + Application.ProductName + " " + typeof(InfoF).Assembly.GetName().Version;
            SimpleButton ok = new SimpleButton();
            ok.Text = "OK";
            // With DialogResult set, a click closes the dialog and ShowDialog returns OK, so no
            // click handler is needed; AcceptButton below lets Enter do the same.
            ok.DialogResult = DialogResult.OK;
            ok.Location = new Point(273, 65);
            Controls.Add(label);
            Controls.Add(ok);
            AcceptButton = ok;
        }
    }
}
