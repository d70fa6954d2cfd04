// Stands in for DevExpress (DevExpress.XtraTreeList.Nodes): a node is a row of the DataGridView under the TreeList and
// holds one value per column, by the column's AbsoluteIndex.
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace DevExpress.XtraTreeList.Nodes
{
    public class TreeListNode
    {
        readonly List<object> values;

        internal TreeListNode(TreeList treeList, object[] values)
        {
            TreeList = treeList;
            this.values = new List<object>(values ?? new object[0]);
        }

        internal TreeList TreeList { get; }

        public object GetValue(int columnIndex) { return columnIndex >= 0 && columnIndex < values.Count ? values[columnIndex] : null; }

        public void SetValue(int columnIndex, object value)
        {
            while (values.Count <= columnIndex) values.Add(null);
            values[columnIndex] = value;
            TreeList.NodeChanged(this);
        }

        public object this[int columnIndex] { get { return GetValue(columnIndex); } set { SetValue(columnIndex, value); } }

        internal object[] Values { get { return values.ToArray(); } }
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

        protected override void InsertItem(int index, TreeListNode item) { base.InsertItem(index, item); treeList.NodeInserted(index, item); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); treeList.RowsChanged(); }
        protected override void SetItem(int index, TreeListNode item) { base.SetItem(index, item); treeList.RowsChanged(); }
        protected override void ClearItems() { base.ClearItems(); treeList.RowsChanged(); }
    }
}
