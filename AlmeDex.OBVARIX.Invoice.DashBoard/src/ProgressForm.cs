/*
 * A fixed-size dialog whose only control is a progress bar filling the client area; callers drive
 * it through SetProgressBarValue, which clamps the value and repaints at once.
 */
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>A small window with a progress bar, driven from 0 to 100 by SetProgressBarValue.</summary>
    public class ProgressForm : DevExpress.XtraEditors.XtraForm
    {
        private readonly ProgressBar progressBar = new ProgressBar { Dock = DockStyle.Fill, Minimum = 0, Maximum = 100 };

        public ProgressForm()
        {
            Text = "Fattura Elettronica Pro";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(360, 28);
            Controls.Add(progressBar);
        }

        public void SetProgressBarValue(int value)
        {
            // ProgressBar.Value throws for values outside Minimum..Maximum, so the input is
            // clamped first: 130 becomes 100, and -5 becomes 0.
            progressBar.Value = System.Math.Max(0, System.Math.Min(100, value));
            progressBar.Refresh();
        }
    }
}
