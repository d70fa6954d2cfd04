using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// The dashboard's message box with the caller's choice of buttons, icon and default button; it returns the
    /// button the user pressed. It is shown over the active window.
    /// </summary>
    public static class FlyoutMessageBox
    {
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            return MessageBox.Show(Form.ActiveForm, text, caption, buttons, icon, defaultButton);
        }
    }
}
