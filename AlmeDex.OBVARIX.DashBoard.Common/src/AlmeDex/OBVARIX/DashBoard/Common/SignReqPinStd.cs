/*
 * Builds a fixed-size modal dialog entirely in code: a caption, a masked text box and two buttons
 * whose DialogResult values close the form when clicked, with Enter and Escape routed to them
 * through AcceptButton and CancelButton. Pin reads the text box each time it is called, so
 * pressing OK with nothing typed gives an empty string.
 */
using System.Drawing;
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Asks the smart card PIN for CSignTools: OK closes with DialogResult.OK and the PIN in Pin,
    /// Cancel with DialogResult.Cancel.
    /// </summary>
    public class SignReqPinStd : Form
    {
        /// <summary>
        /// The only state read from outside the form, through Pin.
        /// </summary>
        private readonly TextBox textPin;

        public SignReqPinStd(Form owner)
        {
            Text = "Firma digitale";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            // The owner only chooses where the dialog opens; it is not kept.
            StartPosition = owner != null ? FormStartPosition.CenterParent : FormStartPosition.CenterScreen;
            ClientSize = new Size(280, 100);

            Label label = new Label { Text = "PIN della smart card:", Location = new Point(12, 15), AutoSize = true };
            textPin = new TextBox { Location = new Point(12, 35), Width = 256, UseSystemPasswordChar = true };
            Button buttonOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(112, 65) };
            Button buttonCancel = new Button { Text = "Annulla", DialogResult = DialogResult.Cancel, Location = new Point(193, 65) };

            Controls.AddRange(new Control[] { label, textPin, buttonOk, buttonCancel });
            AcceptButton = buttonOk;
            CancelButton = buttonCancel;
        }

        public string Pin
        {
            get { return textPin.Text; }
        }
    }
}
