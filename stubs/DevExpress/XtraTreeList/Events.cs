// Stands in for DevExpress (DevExpress.XtraTreeList event arguments): what the tree list hands its handlers while it
// paints a cell or header, styles a cell, sorts two nodes, or checks a node.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors.ViewInfo;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList
{
    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(TreeListNode node) { Node = node; }
        public TreeListNode Node { get; }
    }

    public delegate void NodeEventHandler(object sender, NodeEventArgs e);

    /// <summary>A cell about to be painted: a handler may change its colours or text, or paint it and set Handled.</summary>
    public class CustomDrawNodeCellEventArgs : EventArgs
    {
        internal CustomDrawNodeCellEventArgs(Graphics graphics, Rectangle bounds, TreeListNode node, TreeListColumn column, AppearanceObject appearance)
        {
            Graphics = graphics;
            Bounds = bounds;
            Column = column;
            Appearance = appearance;
            CellValue = node.GetValue(column.AbsoluteIndex);
            CellText = node.GetDisplayText(column.AbsoluteIndex);
            EditViewInfo = new BaseEditViewInfo { Bounds = bounds, Appearance = appearance };
        }

        public Graphics Graphics { get; }
        public Rectangle Bounds { get; }
        public TreeListColumn Column { get; }
        public AppearanceObject Appearance { get; }
        public object CellValue { get; }
        /// <summary>The text the cell shows; a handler may change it.</summary>
        public string CellText { get; set; }
        public BaseEditViewInfo EditViewInfo { get; }
        public bool Handled { get; set; }
    }

    public delegate void CustomDrawNodeCellEventHandler(object sender, CustomDrawNodeCellEventArgs e);

    /// <summary>A column header about to be painted: Painter draws it from ObjectArgs (a ColumnInfo).</summary>
    public class CustomDrawColumnHeaderEventArgs : EventArgs
    {
        internal CustomDrawColumnHeaderEventArgs(Graphics graphics, Rectangle bounds, TreeListColumn column, ObjectInfoArgs objectArgs, ObjectPainter painter)
        {
            Graphics = graphics;
            Bounds = bounds;
            Column = column;
            ObjectArgs = objectArgs;
            Painter = painter;
        }

        public Graphics Graphics { get; }
        public Rectangle Bounds { get; }
        public TreeListColumn Column { get; }
        public ObjectInfoArgs ObjectArgs { get; }
        public ObjectPainter Painter { get; }
        public bool Handled { get; set; }
    }

    public delegate void CustomDrawColumnHeaderEventHandler(object sender, CustomDrawColumnHeaderEventArgs e);

    /// <summary>The colours of a node's cell, asked for before it paints.</summary>
    public class GetCustomNodeCellStyleEventArgs : EventArgs
    {
        internal GetCustomNodeCellStyleEventArgs(TreeListNode node, AppearanceObject appearance)
        {
            Node = node;
            Appearance = appearance;
        }

        public TreeListNode Node { get; }
        public AppearanceObject Appearance { get; }
    }

    public delegate void GetCustomNodeCellStyleEventHandler(object sender, GetCustomNodeCellStyleEventArgs e);

    /// <summary>Two nodes to order by a column: Result holds the comparison, in ascending terms.</summary>
    public class CustomColumnSortEventArgs : EventArgs
    {
        internal CustomColumnSortEventArgs(TreeListNode node1, TreeListNode node2, TreeListColumn column, SortOrder sortOrder)
        {
            Node1 = node1;
            Node2 = node2;
            Column = column;
            SortOrder = sortOrder;
        }

        public TreeListNode Node1 { get; }
        public TreeListNode Node2 { get; }
        public TreeListColumn Column { get; }
        public SortOrder SortOrder { get; }
        public int Result { get; set; }
    }

    public delegate void CustomColumnSortEventHandler(object sender, CustomColumnSortEventArgs e);
}
