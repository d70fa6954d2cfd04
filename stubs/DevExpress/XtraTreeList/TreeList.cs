// Stands in for DevExpress (DevExpress.XtraTreeList.TreeList): a WinForms DataGridView shows the nodes as rows and the
// columns as its columns, full-row selection; CalcHitInfo finds the node and column under a point. The columns,
// nodes, hit test and options here are those the table search form uses.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList
{
    public class TreeListHitInfo
    {
        public TreeListNode Node { get; internal set; }
        public TreeListColumn Column { get; internal set; }
        /// <summary>True when the point is on a column header.</summary>
        public bool InColumn { get; internal set; }
    }

    public class TreeListAppearanceCollection
    {
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
    }

    public class TreeListOptionsBehavior
    {
        internal Action Changed;
        bool editable = true, readOnly;
        public bool Editable { get { return editable; } set { editable = value; Changed?.Invoke(); } }
        public bool ReadOnly { get { return readOnly; } set { readOnly = value; Changed?.Invoke(); } }
    }

    public class TreeListOptionsCustomization
    {
        internal Action Changed;
        bool allowColumnMoving = true;
        public bool AllowColumnMoving { get { return allowColumnMoving; } set { allowColumnMoving = value; Changed?.Invoke(); } }
    }

    public class TreeListOptionsSelection
    {
        /// <summary>Kept: the whole focused row is highlighted.</summary>
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        /// <summary>Kept: the grid shows no indicator column.</summary>
        public bool UseIndicatorForSelection { get; set; }
    }

    public class TreeListOptionsView
    {
        internal Action Changed;
        bool showColumns = true;
        public bool ShowColumns { get { return showColumns; } set { showColumns = value; Changed?.Invoke(); } }
        /// <summary>Kept: the nodes are shown as a flat list.</summary>
        public bool ShowRoot { get; set; } = true;
    }

    public class TreeList : Control, ISupportInitialize
    {
        internal readonly DataGridView Grid = new DataGridView
        {
            Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false, AllowUserToResizeRows = false,
            RowHeadersVisible = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false,
            AutoGenerateColumns = false, BackgroundColor = SystemColors.Window, BorderStyle = BorderStyle.None,
        };

        public TreeList()
        {
            Columns = new TreeListColumnCollection(this);
            Nodes = new TreeListNodes(this);
            Controls.Add(Grid);
            Grid.Click += (s, e) => OnClick(e);
            Grid.DoubleClick += (s, e) => OnDoubleClick(e);
            Grid.MouseDown += (s, e) => OnMouseDown(e);
            Grid.MouseUp += (s, e) => OnMouseUp(e);
            Grid.KeyDown += (s, e) => OnKeyDown(e);
            Appearance.HeaderPanel.Changed += (s, e) => { if (Appearance.HeaderPanel.Options.UseFont) Grid.ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.Font; };
            OptionsBehavior.Changed = () => Grid.ReadOnly = !OptionsBehavior.Editable || OptionsBehavior.ReadOnly;
            OptionsCustomization.Changed = () => Grid.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
            OptionsView.Changed = () => Grid.ColumnHeadersVisible = OptionsView.ShowColumns;
        }

        public TreeListColumnCollection Columns { get; }
        public TreeListNodes Nodes { get; }
        public TreeListAppearanceCollection Appearance { get; } = new TreeListAppearanceCollection();
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public TreeListOptionsCustomization OptionsCustomization { get; } = new TreeListOptionsCustomization();
        public TreeListOptionsSelection OptionsSelection { get; } = new TreeListOptionsSelection();
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();

        /// <summary>The node and column at a point of the tree list's client area.</summary>
        public TreeListHitInfo CalcHitInfo(Point point)
        {
            var hit = Grid.HitTest(point.X - Grid.Left, point.Y - Grid.Top);
            var info = new TreeListHitInfo();
            if (hit.ColumnIndex >= 0 && hit.ColumnIndex < Columns.Count) info.Column = Columns[hit.ColumnIndex];
            if (hit.Type == DataGridViewHitTestType.Cell && hit.RowIndex >= 0 && hit.RowIndex < Nodes.Count) info.Node = Nodes[hit.RowIndex];
            info.InColumn = hit.Type == DataGridViewHitTestType.ColumnHeader;
            return info;
        }

        internal void ColumnsChanged()
        {
            Grid.Columns.Clear();
            foreach (var c in Columns) Grid.Columns.Add(c.GridColumn);
            RowsChanged();
        }

        internal void RowsChanged()
        {
            Grid.Rows.Clear();
            for (int i = 0; i < Nodes.Count; i++) NodeInserted(i, Nodes[i]);
        }

        internal void NodeInserted(int index, TreeListNode node)
        {
            if (Grid.Columns.Count == 0) return;
            var cells = new object[Grid.Columns.Count];
            for (int c = 0; c < cells.Length; c++) cells[c] = node.GetValue(c);
            Grid.Rows.Insert(index, cells);
        }

        internal void NodeChanged(TreeListNode node)
        {
            int row = Nodes.IndexOf(node);
            if (row < 0 || row >= Grid.Rows.Count) return;
            for (int c = 0; c < Grid.Columns.Count; c++) Grid.Rows[row].Cells[c].Value = node.GetValue(c);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
