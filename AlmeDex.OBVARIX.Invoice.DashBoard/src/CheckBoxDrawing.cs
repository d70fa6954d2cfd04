using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Painting shared by the grids: the "select all" box that MainForm and FormGrigliaConsSost draw in the header
    /// of their check column (both reach it with a <c>using static</c> line).
    /// </summary>
    public static class CheckBoxDrawing
    {
        /// <summary>
        /// Draws a check box filling r, ticked when Checked; a read-only editor draws it greyed.
        /// </summary>
        public static void DrawCheckBox(Graphics g, RepositoryItemCheckEdit edit, Rectangle r, bool Checked)
        {
            ButtonState state = Checked ? ButtonState.Checked : ButtonState.Normal;
            if (edit != null && edit.ReadOnly)
                state |= ButtonState.Inactive;
            ControlPaint.DrawCheckBox(g, r, state | ButtonState.Flat);
        }
    }
}
