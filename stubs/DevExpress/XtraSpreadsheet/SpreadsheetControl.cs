// Stands in for DevExpress (DevExpress.XtraSpreadsheet.SpreadsheetControl): shows its workbook, one grid a sheet with
// the sheets' tabs below, where the user reads and edits the cells; a tool strip saves it as an xlsx file. No ribbon,
// formula bar or skins.
using System.Windows.Forms;
using DevExpress.Spreadsheet;

namespace DevExpress.XtraSpreadsheet
{
    public class SpreadsheetControl : UserControl
    {
        public SpreadsheetControl()
        {
            var tools = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden };
            tools.Items.Add("Salva con nome...", null, (s, e) => SaveDocumentAs());
            Controls.Add(Document.Tabs);
            Controls.Add(tools);
        }

        public Workbook Document { get; } = new Workbook();

        void SaveDocumentAs()
        {
            using (var dialog = new SaveFileDialog { Filter = "Cartella di lavoro Excel (*.xlsx)|*.xlsx", DefaultExt = "xlsx" })
                if (dialog.ShowDialog(FindForm()) == DialogResult.OK)
                    Document.SaveDocument(dialog.FileName);
        }
    }
}
