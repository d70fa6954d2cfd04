// Stands in for DevExpress (DevExpress.Spreadsheet cells, ranges and their formatting): a range is a block of a
// worksheet's grid cells, found by an A1-style reference. Its value is that of its top-left cell (set, it goes to every
// cell); column widths are in 1/300 inch, the unit in which the widths the callers set fit their headings; the
// formatting set between BeginUpdateFormatting and EndUpdateFormatting goes to every cell; a merge keeps the top-left
// value, clears the others and is written to a saved file (the grid shows the cells apart).
using System;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace DevExpress.Spreadsheet
{
    public enum MergeCellsMode { IgnoreIntersections }

    public class RangeCollection
    {
        readonly Worksheet sheet;

        internal RangeCollection(Worksheet sheet) { this.sheet = sheet; }

        /// <summary>The cell or block of cells of a reference such as "B3" or "A1:G1".</summary>
        public Range this[string reference]
        {
            get
            {
                var corners = reference.Split(':');
                int row1, column1, row2, column2;
                Parse(corners[0], out row1, out column1);
                Parse(corners[corners.Length - 1], out row2, out column2);
                return new Range(sheet, Math.Min(row1, row2), Math.Min(column1, column2), Math.Max(row1, row2), Math.Max(column1, column2));
            }
        }

        static void Parse(string cell, out int row, out int column)
        {
            var match = Regex.Match(cell.Trim(), @"^\$?([A-Za-z]{1,3})\$?([1-9][0-9]*)$");
            if (!match.Success) throw new ArgumentException("Riferimento di cella non valido: " + cell);
            column = match.Groups[1].Value.ToUpperInvariant().Aggregate(0, (n, c) => n * 26 + c - 'A' + 1) - 1;
            row = int.Parse(match.Groups[2].Value) - 1;
        }

        /// <summary>A, B, ... Z, AA, AB ... for the column index from 0.</summary>
        internal static string ColumnName(int index)
        {
            string name = "";
            for (index++; index > 0; index = (index - 1) / 26)
                name = (char)('A' + (index - 1) % 26) + name;
            return name;
        }
    }

    public class Range
    {
        readonly Worksheet sheet;
        readonly int top, left, bottom, right;

        internal Range(Worksheet sheet, int top, int left, int bottom, int right)
        {
            this.sheet = sheet;
            this.top = top;
            this.left = left;
            this.bottom = bottom;
            this.right = right;
            sheet.Grow(bottom + 1, right + 1);
        }

        void ForEachCell(Action<DataGridViewCell> action)
        {
            for (int r = top; r <= bottom; r++)
                for (int c = left; c <= right; c++)
                    action(sheet.Grid[c, r]);
        }

        public object Value
        {
            get { return sheet.Grid[left, top].Value; }
            set { ForEachCell(cell => cell.Value = value); }
        }

        /// <summary>The width of the range's columns, in 1/300 inch.</summary>
        public double ColumnWidth
        {
            get { return sheet.Grid.Columns[left].Width * 300.0 / 96; }
            set { for (int c = left; c <= right; c++) sheet.Grid.Columns[c].Width = Math.Max(2, (int)Math.Round(value * 96 / 300)); }
        }

        public Formatting BeginUpdateFormatting() { return new Formatting(); }

        public void EndUpdateFormatting(Formatting formatting)
        {
            ForEachCell(cell => formatting.ApplyTo(cell.Style, sheet.Grid.Font));
        }

        /// <summary>Merges the cells; a range that meets an area already merged is left as it is.</summary>
        public void Merge(MergeCellsMode mode)
        {
            var area = new Rectangle(left, top, right - left + 1, bottom - top + 1);
            if (sheet.Merged.Any(m => m.IntersectsWith(area))) return;
            sheet.Merged.Add(area);
            ForEachCell(cell => { if (cell.RowIndex != top || cell.ColumnIndex != left) cell.Value = null; });
        }
    }

    public class FormattingFont
    {
        internal Color? color;
        internal bool? bold, italic;
        internal double? size;

        public Color Color { get { return color ?? Color.Black; } set { color = value; } }
        public bool Bold { get { return bold ?? false; } set { bold = value; } }
        public bool Italic { get { return italic ?? false; } set { italic = value; } }
        /// <summary>In points.</summary>
        public double Size { get { return size ?? 11; } set { size = value; } }
    }

    public class FormattingFill
    {
        public Color BackgroundColor { get; set; } = Color.Empty;
    }

    /// <summary>The formatting to give a range: only what is set on it is applied.</summary>
    public class Formatting
    {
        public FormattingFont Font { get; } = new FormattingFont();
        public FormattingFill Fill { get; } = new FormattingFill();

        internal void ApplyTo(DataGridViewCellStyle style, Font gridFont)
        {
            if (!Fill.BackgroundColor.IsEmpty) style.BackColor = Fill.BackgroundColor;
            if (Font.color.HasValue) style.ForeColor = Font.color.Value;
            if (Font.bold.HasValue || Font.italic.HasValue || Font.size.HasValue)
            {
                Font current = style.Font ?? gridFont;
                FontStyle fontStyle = current.Style;
                if (Font.bold.HasValue) fontStyle = Font.bold.Value ? fontStyle | FontStyle.Bold : fontStyle & ~FontStyle.Bold;
                if (Font.italic.HasValue) fontStyle = Font.italic.Value ? fontStyle | FontStyle.Italic : fontStyle & ~FontStyle.Italic;
                style.Font = new Font(current.FontFamily, (float)(Font.size ?? current.SizeInPoints), fontStyle);
            }
        }
    }
}
