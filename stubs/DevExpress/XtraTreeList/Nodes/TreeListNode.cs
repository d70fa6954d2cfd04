// Stands in for DevExpress (DevExpress.XtraTreeList.Nodes): a node is a row of the DataGridView under the TreeList and
// holds one value per column, by the column's AbsoluteIndex, and its check box state.
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace DevExpress.XtraTreeList.Nodes
{
    public class TreeListNode
    {
        readonly List<object> values;
        bool isChecked;

        internal TreeListNode(TreeList treeList, object[] values)
        {
            TreeList = treeList;
            this.values = new List<object>(values ?? new object[0]);
        }

        internal TreeList TreeList { get; }
        /// <summary>Kept: the tree list here shows no state images.</summary>
        public int StateImageIndex { get; set; } = -1;

        public bool Checked
        {
            get { return isChecked; }
            set { if (isChecked == value) return; isChecked = value; TreeList.NodeChanged(this); }
        }

        /// <summary>Whether the node's row is the selected one.</summary>
        public bool Selected
        {
            get { int row = TreeList.Nodes.IndexOf(this); return row >= 0 && row < TreeList.Grid.RowCount && TreeList.Grid.Rows[row].Selected; }
            set { int row = TreeList.Nodes.IndexOf(this); if (row >= 0 && row < TreeList.Grid.RowCount) TreeList.Grid.Rows[row].Selected = value; }
        }

        public object GetValue(int columnIndex) { return columnIndex >= 0 && columnIndex < values.Count ? values[columnIndex] : null; }

        public void SetValue(int columnIndex, object value)
        {
            while (values.Count <= columnIndex) values.Add(null);
            values[columnIndex] = value;
            TreeList.NodeChanged(this);
        }

        /// <summary>The text the cell of a column shows: its value as a string.</summary>
        public string GetDisplayText(int columnIndex) { return System.Convert.ToString(GetValue(columnIndex)) ?? ""; }

        public object this[int columnIndex] { get { return GetValue(columnIndex); } set { SetValue(columnIndex, value); } }
    }

    public class TreeListNodes : Collection<TreeListNode>
    {
        readonly TreeList treeList;

        internal TreeListNodes(TreeList treeList) { this.treeList = treeList; }

        /// <summary>Adds a node with one value per column and returns it.</summary>
        public TreeListNode Add(object[] values)
        {
            var node = new TreeListNode(treeList, values);
            Add(node);
            return node;
        }

        /// <summary>Puts the same nodes in a new order (after a sort).</summary>
        internal void Reorder(IList<TreeListNode> order)
        {
            for (int i = 0; i < order.Count; i++) Items[i] = order[i];
            treeList.RowsChanged();
        }

        protected override void InsertItem(int index, TreeListNode item) { base.InsertItem(index, item); treeList.RowsChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); treeList.RowsChanged(); }
        protected override void SetItem(int index, TreeListNode item) { base.SetItem(index, item); treeList.RowsChanged(); }
        protected override void ClearItems() { base.ClearItems(); treeList.RowsChanged(); }
    }
}
