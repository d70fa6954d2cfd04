// Stands in for DevExpress (DevExpress.XtraTreeList.TreeList): a WinForms DataGridView in virtual mode shows the nodes
// as rows and their values as cells; its first column is the check box of each node (shown with
// OptionsView.ShowCheckBoxes). The custom-draw and style events are raised while the cells and headers paint, a click
// on a header sorts the nodes (CustomColumnSort for the columns that ask for it), and CalcHitInfo finds the node and
// column under a point. The nodes are a flat list: nothing here adds child nodes.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraEditors.ViewInfo;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.ViewInfo;

namespace DevExpress.XtraTreeList
{
    public class TreeListHitInfo
    {
        public TreeListNode Node { get; internal set; }
        public TreeListColumn Column { get; internal set; }
        /// <summary>True when the point is on a column header.</summary>
        public bool InColumn { get; internal set; }
    }

    public class TreeList : Control, ISupportInitialize
    {
        internal readonly DataGridView Grid = new DataGridView
        {
            Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false, AllowUserToResizeRows = false,
            RowHeadersVisible = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false,
            AutoGenerateColumns = false, BackgroundColor = SystemColors.Window, BorderStyle = BorderStyle.None, VirtualMode = true,
        };
        /// <summary>The check box of each node; the tree-list columns follow it in the grid.</summary>
        readonly DataGridViewCheckBoxColumn checkColumn = new DataGridViewCheckBoxColumn { Width = 22, ReadOnly = true, Resizable = DataGridViewTriState.False, SortMode = DataGridViewColumnSortMode.NotSortable, Visible = false };
        TreeListColumn sortColumn;
        SortOrder sortOrder = SortOrder.None;

        public TreeList()
        {
            Columns = new TreeListColumnCollection(this);
            Nodes = new TreeListNodes(this);
            ViewInfo = new TreeListViewInfo(this);
            Grid.Columns.Add(checkColumn);
            Controls.Add(Grid);
            Grid.Click += (s, e) => OnClick(e);
            Grid.DoubleClick += (s, e) => OnDoubleClick(e);
            Grid.MouseDown += (s, e) => OnMouseDown(e);
            Grid.MouseUp += (s, e) => OnMouseUp(e);
            Grid.KeyDown += (s, e) => OnKeyDown(e);
            Grid.CellValueNeeded += Grid_CellValueNeeded;
            Grid.CellValuePushed += (s, e) => { if (e.ColumnIndex > 0 && e.RowIndex < Nodes.Count) Nodes[e.RowIndex].SetValue(e.ColumnIndex - 1, e.Value); };
            Grid.CellContentClick += Grid_CellContentClick;
            Grid.CellPainting += Grid_CellPainting;
            Grid.ColumnHeaderMouseClick += Grid_ColumnHeaderMouseClick;
            Appearance.HeaderPanel.Changed += (s, e) => { if (Appearance.HeaderPanel.Options.UseFont) Grid.ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.Font; };
            OptionsBehavior.Changed = () => Grid.ReadOnly = !OptionsBehavior.Editable || OptionsBehavior.ReadOnly;
            OptionsCustomization.Changed = () => Grid.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
            OptionsView.Changed = () => { Grid.ColumnHeadersVisible = OptionsView.ShowColumns; checkColumn.Visible = OptionsView.ShowCheckBoxes; };
        }

        public TreeListColumnCollection Columns { get; }
        public TreeListNodes Nodes { get; }
        public TreeListViewInfo ViewInfo { get; }
        public TreeListAppearanceCollection Appearance { get; } = new TreeListAppearanceCollection();
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public TreeListOptionsCustomization OptionsCustomization { get; } = new TreeListOptionsCustomization();
        public TreeListOptionsSelection OptionsSelection { get; } = new TreeListOptionsSelection();
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();
        public TreeListOptionsLayout OptionsLayout { get; } = new TreeListOptionsLayout();
        /// <summary>The editors' settings kept with the tree list (the check box the headers draw, for one).</summary>
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        /// <summary>The least width a column may be given.</summary>
        public int MinWidth { get; set; } = 2;
        /// <summary>Kept: the nodes are shown as a flat list, with no indent.</summary>
        public int TreeLevelWidth { get; set; }

        /// <summary>The number of nodes (they are all at the root).</summary>
        public int AllNodesCount { get { return Nodes.Count; } }

        public event CustomDrawNodeCellEventHandler CustomDrawNodeCell;
        public event CustomDrawColumnHeaderEventHandler CustomDrawColumnHeader;
        public event GetCustomNodeCellStyleEventHandler NodeCellStyle;
        public event CustomColumnSortEventHandler CustomColumnSort;
        /// <summary>Raised when the user has checked or unchecked a node's box.</summary>
        public event NodeEventHandler AfterCheckNode;

        public void CheckAll() { foreach (var node in Nodes) node.Checked = true; }
        public void UncheckAll() { foreach (var node in Nodes) node.Checked = false; }
        public List<TreeListNode> GetAllCheckedNodes() { return Nodes.Where(n => n.Checked).ToList(); }

        /// <summary>The node and column at a point of the tree list's client area.</summary>
        public TreeListHitInfo CalcHitInfo(Point point)
        {
            var hit = Grid.HitTest(point.X - Grid.Left, point.Y - Grid.Top);
            var info = new TreeListHitInfo();
            info.Column = ColumnAt(hit.ColumnIndex);
            if (hit.Type == DataGridViewHitTestType.Cell && hit.RowIndex >= 0 && hit.RowIndex < Nodes.Count) info.Node = Nodes[hit.RowIndex];
            info.InColumn = hit.Type == DataGridViewHitTestType.ColumnHeader;
            return info;
        }

        /// <summary>The tree-list column shown in a grid column (null for the check box column).</summary>
        TreeListColumn ColumnAt(int gridIndex) { return gridIndex >= 1 && gridIndex <= Columns.Count ? Columns[gridIndex - 1] : null; }

        internal void ColumnsChanged()
        {
            while (Grid.Columns.Count > 1) Grid.Columns.RemoveAt(1);
            foreach (var c in Columns) Grid.Columns.Add(c.GridColumn);
            ArrangeColumns();
            Grid.Invalidate();
        }

        /// <summary>Puts the visible columns in the order of their VisibleIndex, after the check box column.</summary>
        internal void ArrangeColumns()
        {
            var order = Columns.Where(c => c.GridColumn.DataGridView == Grid).OrderBy(c => c.VisibleIndex < 0 ? int.MaxValue : c.VisibleIndex).ThenBy(c => c.AbsoluteIndex).ToList();
            for (int i = 0; i < order.Count; i++) order[i].GridColumn.DisplayIndex = i + 1;
        }

        internal void RowsChanged()
        {
            Grid.RowCount = Nodes.Count;
            Grid.Invalidate();
        }

        internal void NodeChanged(TreeListNode node)
        {
            int row = Nodes.IndexOf(node);
            if (row >= 0 && row < Grid.RowCount) Grid.InvalidateRow(row);
        }

        void Grid_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            if (e.RowIndex < 0 || e.RowIndex >= Nodes.Count) return;
            var node = Nodes[e.RowIndex];
            e.Value = e.ColumnIndex == 0 ? node.Checked : node.GetValue(e.ColumnIndex - 1);
        }

        void Grid_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex != 0 || e.RowIndex < 0 || e.RowIndex >= Nodes.Count) return;
            var node = Nodes[e.RowIndex];
            node.Checked = !node.Checked;
            AfterCheckNode?.Invoke(this, new NodeEventArgs(node));
        }

        void Grid_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            var column = ColumnAt(e.ColumnIndex);
            if (column == null) return;
            if (e.RowIndex < 0) { PaintHeader(e, column); return; }
            if (e.RowIndex >= Nodes.Count) return;
            var node = Nodes[e.RowIndex];
            bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
            var appearance = new AppearanceObject { BackColor = e.CellStyle.BackColor, ForeColor = e.CellStyle.ForeColor, Font = e.CellStyle.Font };
            NodeCellStyle?.Invoke(this, new GetCustomNodeCellStyleEventArgs(node, appearance));
            if (selected) { appearance.BackColor = e.CellStyle.SelectionBackColor; appearance.ForeColor = e.CellStyle.SelectionForeColor; }
            var args = new CustomDrawNodeCellEventArgs(e.Graphics, e.CellBounds, node, column, appearance);
            CustomDrawNodeCell?.Invoke(this, args);
            e.Handled = true;
            if (args.Handled) return;
            using (var brush = new SolidBrush(appearance.BackColor)) e.Graphics.FillRectangle(brush, e.CellBounds);
            var text = Rectangle.Inflate(e.CellBounds, -2, 0);
            TextRenderer.DrawText(e.Graphics, args.CellText ?? "", appearance.Font, text, appearance.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
            PaintGridLines(e.Graphics, e.CellBounds);
        }

        void PaintGridLines(Graphics g, Rectangle bounds)
        {
            using (var pen = new Pen(Grid.GridColor))
            {
                g.DrawLine(pen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                g.DrawLine(pen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1);
            }
        }

        void PaintHeader(DataGridViewCellPaintingEventArgs e, TreeListColumn column)
        {
            var info = new ColumnInfo(column, e.CellBounds, Appearance.HeaderPanel.Options.UseFont ? Appearance.HeaderPanel.Font : e.CellStyle.Font) { Cache = new GraphicsCache(e.Graphics) };
            if (column == sortColumn) info.SortOrder = sortOrder;
            var painter = new ColumnHeaderPainter();
            var args = new CustomDrawColumnHeaderEventArgs(e.Graphics, e.CellBounds, column, info, painter);
            CustomDrawColumnHeader?.Invoke(this, args);
            if (!args.Handled) painter.DrawObject(info);
            e.Handled = true;
        }

        void Grid_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var column = ColumnAt(e.ColumnIndex);
            if (e.Button != MouseButtons.Left || column == null) return;
            sortOrder = column == sortColumn && sortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
            sortColumn = column;
            Nodes.Reorder(Nodes.OrderBy(n => n, Comparer<TreeListNode>.Create(CompareNodes)).ToList());
        }

        /// <summary>Compares two nodes by the sorted column: CustomColumnSort decides for a column whose SortMode is
        /// Custom, the values (else their texts) for the others; the result is turned round for a descending order.</summary>
        int CompareNodes(TreeListNode node1, TreeListNode node2)
        {
            int index = sortColumn.AbsoluteIndex;
            object value1 = node1.GetValue(index), value2 = node2.GetValue(index);
            int result;
            if (value1 is IComparable comparable && value2 != null && value1.GetType() == value2.GetType()) result = comparable.CompareTo(value2);
            else result = string.Compare(node1.GetDisplayText(index), node2.GetDisplayText(index), StringComparison.CurrentCulture);
            if (sortColumn.SortMode == DevExpress.XtraGrid.ColumnSortMode.Custom)
            {
                var args = new CustomColumnSortEventArgs(node1, node2, sortColumn, sortOrder) { Result = result };
                CustomColumnSort?.Invoke(this, args);
                result = args.Result;
            }
            return sortOrder == SortOrder.Descending ? -result : result;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>Draws a column header: its background, caption and sort arrow (what CustomDrawColumnHeader's Painter
    /// draws for a handler that paints the rest).</summary>
    internal class ColumnHeaderPainter : ObjectPainter
    {
        public ColumnHeaderPainter() : base(Shape.Button) { }

        public override void DrawObject(ObjectInfoArgs e)
        {
            base.DrawObject(e);
            if (!(e is ColumnInfo info) || e.Graphics == null) return;
            var caption = info.CaptionRect;
            if (info.SortOrder != SortOrder.None) caption.Width -= 12;
            TextRenderer.DrawText(e.Graphics, info.Caption, info.Font, caption, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
            if (info.SortOrder == SortOrder.None) return;
            int x = info.Bounds.Right - 12, y = info.Bounds.Top + info.Bounds.Height / 2;
            var arrow = info.SortOrder == SortOrder.Ascending
                ? new[] { new Point(x, y + 2), new Point(x + 8, y + 2), new Point(x + 4, y - 3) }
                : new[] { new Point(x, y - 2), new Point(x + 8, y - 2), new Point(x + 4, y + 3) };
            e.Graphics.FillPolygon(SystemBrushes.ControlDark, arrow);
        }
    }
}
