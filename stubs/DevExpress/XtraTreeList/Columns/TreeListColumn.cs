// Stands in for DevExpress (DevExpress.XtraTreeList.Columns): a tree-list column is a column of the DataGridView under
// the TreeList; its caption, width and visibility are the grid column's.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListColumn
    {
        internal readonly DataGridViewTextBoxColumn GridColumn = new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable, MinimumWidth = 2 };
        string fieldName = "";

        public string Caption { get { return GridColumn.HeaderText; } set { GridColumn.HeaderText = value ?? ""; } }
        public string FieldName { get { return fieldName; } set { fieldName = value ?? ""; GridColumn.Name = fieldName; } }
        public int Width { get { return GridColumn.Width; } set { GridColumn.Width = value < 2 ? 2 : value; } }
        public bool Visible { get { return GridColumn.Visible; } set { GridColumn.Visible = value; } }
        /// <summary>The column's position in TreeList.Columns, which is also the index of its value in a node.</summary>
        public int AbsoluteIndex { get; internal set; } = -1;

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

        /// <summary>Adds a new column and returns it.</summary>
        public TreeListColumn Add()
        {
            var column = new TreeListColumn();
            Add(column);
            return column;
        }

        public void AddRange(TreeListColumn[] columns) { foreach (var c in columns) Add(c); }

        protected override void InsertItem(int index, TreeListColumn item) { base.InsertItem(index, item); Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed(); }
        protected override void SetItem(int index, TreeListColumn item) { base.SetItem(index, item); Changed(); }
        protected override void ClearItems() { base.ClearItems(); Changed(); }

        void Changed()
        {
            for (int i = 0; i < Count; i++) this[i].AbsoluteIndex = i;
            treeList.ColumnsChanged();
        }
    }
}
