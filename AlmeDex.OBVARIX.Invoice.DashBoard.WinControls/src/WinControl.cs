/*
 * Each helper is a single MessageBox.Show call that fixes the buttons and icon; callers vary only
 * the text and, optionally, the caption.
 */
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.WinControls
{
    /// <summary>
    /// The dashboard's modal message boxes: information, error, and a Yes/No question whose answer is returned.
    /// </summary>
    public static class WinControl
    {
        /// <summary>
        /// Must stay a const, because it is the compile-time default of every caption parameter
        /// below.
        /// </summary>
        public const string DefaultCaption = "Fattura Elettronica Pro";

        public static void DPMessage(string message, string caption = DefaultCaption)
        {
            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static void DPErrorMessage(string message, string caption = DefaultCaption)
        {
            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        public static DialogResult DPAskMessage(string message, string caption = DefaultCaption)
        {
            // With YesNo buttons the result is DialogResult.Yes or DialogResult.No.
            return MessageBox.Show(message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
        }
    }
}
