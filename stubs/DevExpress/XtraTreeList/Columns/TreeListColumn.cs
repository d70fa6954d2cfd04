// Stands in for DevExpress (DevExpress.XtraTreeList.Columns): a tree-list column is a column of the DataGridView under
// the TreeList; its caption, width and visibility are the grid column's, and its values are the nodes' values at its
// AbsoluteIndex. A new column is hidden until Visible or VisibleIndex shows it.
using System.Collections.ObjectModel;
using System.Windows.Forms;
using DevExpress.XtraGrid;

namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListOptionsColumn
    {
        internal System.Action Changed;
        bool fixedWidth;
        /// <summary>A column whose width is fixed cannot be resized by the user.</summary>
        public bool FixedWidth { get { return fixedWidth; } set { fixedWidth = value; Changed?.Invoke(); } }
        /// <summary>Kept: the grid's ReadOnly (OptionsBehavior) decides whether cells are edited.</summary>
        public bool AllowEdit { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool ReadOnly { get; set; }
    }

    public class TreeListColumn
    {
        internal readonly DataGridViewTextBoxColumn GridColumn = new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable, MinimumWidth = 2, Visible = false };
        string fieldName = "";
        int visibleIndex = -1;

        public TreeListColumn()
        {
            OptionsColumn.Changed = () => GridColumn.Resizable = OptionsColumn.FixedWidth ? DataGridViewTriState.False : DataGridViewTriState.NotSet;
        }

        internal TreeList TreeList { get; set; }

        public string Name { get; set; } = "";
        public string Caption { get { return GridColumn.HeaderText; } set { GridColumn.HeaderText = value ?? ""; } }
        public string FieldName { get { return fieldName; } set { fieldName = value ?? ""; GridColumn.Name = fieldName; } }
        public int Width { get { return GridColumn.Width; } set { GridColumn.Width = value < MinWidth ? MinWidth : value; } }
        public int MinWidth { get { return GridColumn.MinimumWidth; } set { GridColumn.MinimumWidth = value < 2 ? 2 : value; } }
        public TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();
        public ColumnSortMode SortMode { get; set; }
        /// <summary>The column's position in TreeList.Columns, which is also the index of its value in a node.</summary>
        public int AbsoluteIndex { get; internal set; } = -1;

        /// <summary>Showing a hidden column puts it after the visible ones; hiding it takes it out of their order.</summary>
        public bool Visible
        {
            get { return visibleIndex >= 0; }
            set
            {
                if (value == Visible) return;
                int last = -1;
                if (value && TreeList != null) foreach (var c in TreeList.Columns) if (c.visibleIndex > last) last = c.visibleIndex;
                VisibleIndex = value ? last + 1 : -1;
            }
        }

        /// <summary>The column's place among the visible columns; -1 hides it.</summary>
        public int VisibleIndex
        {
            get { return visibleIndex; }
            set
            {
                visibleIndex = value < 0 ? -1 : value;
                GridColumn.Visible = visibleIndex >= 0;
                TreeList?.ArrangeColumns();
            }
        }

        /// <summary>The text of the column header: the caption, else the field name.</summary>
        public string GetCaption() { return string.IsNullOrEmpty(Caption) ? FieldName : Caption; }
    }

    public class TreeListColumnCollection : Collection<TreeListColumn>
    {
        readonly TreeList treeList;

        internal TreeListColumnCollection(TreeList treeList) { this.treeList = treeList; }

        /// <summary>The column whose FieldName is the given name, or null.</summary>
        public TreeListColumn this[string fieldName]
        {
            get { foreach (var c in this) if (string.Equals(c.FieldName, fieldName, System.StringComparison.OrdinalIgnoreCase)) return c; return null; }
        }

        /// <summary>Adds a new (hidden) column and returns it.</summary>
        public TreeListColumn Add()
        {
            var column = new TreeListColumn();
            Add(column);
            return column;
        }

        public void AddRange(TreeListColumn[] columns) { foreach (var c in columns) Add(c); }

        protected override void InsertItem(int index, TreeListColumn item) { base.InsertItem(index, item); item.TreeList = treeList; Changed(); }
        protected override void RemoveItem(int index) { this[index].TreeList = null; base.RemoveItem(index); Changed(); }
        protected override void SetItem(int index, TreeListColumn item) { this[index].TreeList = null; base.SetItem(index, item); item.TreeList = treeList; Changed(); }
        protected override void ClearItems() { foreach (var c in this) c.TreeList = null; base.ClearItems(); Changed(); }

        void Changed()
        {
            for (int i = 0; i < Count; i++) this[i].AbsoluteIndex = i;
            treeList.ColumnsChanged();
        }
    }
}
