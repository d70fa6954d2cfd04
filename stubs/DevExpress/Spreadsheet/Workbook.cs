// Stands in for DevExpress (DevExpress.Spreadsheet workbook and worksheets): each worksheet is a WinForms DataGridView
// (columns A, B, ..., rows 1, 2, ..., grown as cells are written) that holds the values written to its cells and those
// the user types, with their fill colour and font. A new workbook holds "Sheet1"; two sheets may not share a name.
// SaveDocument writes every sheet to an xlsx file through EPPlus (values, colours, fonts, column widths, merges).
// No formulas, number formats or charts.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using OfficeOpenXml;
using OfficeOpenXml.Style;

namespace DevExpress.Spreadsheet
{
    public class Workbook
    {
        /// <summary>One tab a sheet; the spreadsheet control shows it.</summary>
        internal readonly TabControl Tabs = new TabControl { Dock = DockStyle.Fill, Alignment = TabAlignment.Bottom };

        public Workbook()
        {
            Worksheets = new WorksheetCollection(this);
            Worksheets.Add();
        }

        public WorksheetCollection Worksheets { get; }

        /// <summary>Writes the workbook to an xlsx file.</summary>
        public void SaveDocument(string fileName)
        {
            using (var package = new ExcelPackage())
            {
                foreach (var sheet in Worksheets)
                {
                    var target = package.Workbook.Worksheets.Add(sheet.Name);
                    foreach (DataGridViewColumn column in sheet.Grid.Columns)
                        target.Column(column.Index + 1).Width = column.Width / 7.0;
                    foreach (DataGridViewRow row in sheet.Grid.Rows)
                        foreach (DataGridViewCell cell in row.Cells)
                        {
                            if (cell.Value == null && !cell.HasStyle) continue;
                            var range = target.Cells[row.Index + 1, cell.ColumnIndex + 1];
                            range.Value = cell.Value;
                            if (!cell.HasStyle) continue;
                            if (!cell.Style.BackColor.IsEmpty)
                            {
                                range.Style.Fill.PatternType = ExcelFillStyle.Solid;
                                range.Style.Fill.BackgroundColor.SetColor(cell.Style.BackColor);
                            }
                            if (!cell.Style.ForeColor.IsEmpty) range.Style.Font.Color.SetColor(cell.Style.ForeColor);
                            if (cell.Style.Font != null)
                            {
                                range.Style.Font.Bold = cell.Style.Font.Bold;
                                range.Style.Font.Italic = cell.Style.Font.Italic;
                                range.Style.Font.Size = cell.Style.Font.SizeInPoints;
                            }
                        }
                    foreach (var merged in sheet.Merged)
                        target.Cells[merged.Top + 1, merged.Left + 1, merged.Bottom, merged.Right].Merge = true;
                }
                package.SaveAs(new FileInfo(fileName));
            }
        }
    }

    public class WorksheetCollection : IEnumerable<Worksheet>
    {
        readonly Workbook workbook;
        readonly List<Worksheet> sheets = new List<Worksheet>();

        internal WorksheetCollection(Workbook workbook) { this.workbook = workbook; }

        public Worksheet this[int index] { get { return sheets[index]; } }
        public int Count { get { return sheets.Count; } }

        /// <summary>Adds a sheet at the end, named "Sheet" and the first number no sheet has.</summary>
        public Worksheet Add()
        {
            int number = sheets.Count + 1;
            while (sheets.Any(s => s.Name.Equals("Sheet" + number, StringComparison.OrdinalIgnoreCase))) number++;
            var sheet = new Worksheet(workbook, "Sheet" + number);
            sheets.Add(sheet);
            workbook.Tabs.TabPages.Add(sheet.Page);
            return sheet;
        }

        public IEnumerator<Worksheet> GetEnumerator() { return sheets.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Worksheet
    {
        readonly Workbook workbook;

        internal readonly TabPage Page = new TabPage();
        internal readonly DataGridView Grid = new DataGridView
        {
            Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToResizeRows = false, BackgroundColor = Color.White,
            SelectionMode = DataGridViewSelectionMode.CellSelect, RowHeadersWidth = 56,
        };
        /// <summary>The merged areas, in cells (column, row, columns, rows).</summary>
        internal readonly List<Rectangle> Merged = new List<Rectangle>();

        internal Worksheet(Workbook workbook, string name)
        {
            this.workbook = workbook;
            Page.Text = name;
            Page.Controls.Add(Grid);
            Cells = new RangeCollection(this);
            Grow(100, 26);
        }

        /// <summary>The sheet's name; a name that another sheet of the workbook has throws.</summary>
        public string Name
        {
            get { return Page.Text; }
            set
            {
                if (workbook.Worksheets.Any(s => s != this && s.Name.Equals(value, StringComparison.OrdinalIgnoreCase)))
                    throw new ArgumentException("Esiste già un foglio di nome " + value);
                Page.Text = value;
            }
        }

        /// <summary>Cells by reference ("A1", "A1:G1").</summary>
        public RangeCollection Cells { get; }
        public RangeCollection Range { get { return Cells; } }

        /// <summary>Adds rows and columns until the grid has at least these.</summary>
        internal void Grow(int rows, int columns)
        {
            for (int c = Grid.ColumnCount; c < columns; c++)
            {
                int index = Grid.Columns.Add(RangeCollection.ColumnName(c), RangeCollection.ColumnName(c));
                Grid.Columns[index].Width = 64;
                Grid.Columns[index].SortMode = DataGridViewColumnSortMode.NotSortable;
            }
            for (int r = Grid.RowCount; r < rows; r++)
                Grid.Rows[Grid.Rows.Add()].HeaderCell.Value = (r + 1).ToString();
        }
    }
}
