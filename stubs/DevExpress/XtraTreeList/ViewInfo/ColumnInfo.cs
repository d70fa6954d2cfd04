// Stands in for DevExpress (DevExpress.XtraTreeList.ViewInfo): where the tree list shows each column header, read from
// the DataGridView underneath.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils.Drawing;
using DevExpress.XtraTreeList.Columns;

namespace DevExpress.XtraTreeList.ViewInfo
{
    /// <summary>A column header: its bounds, and the part of them where the caption is drawn.</summary>
    public class ColumnInfo : ObjectInfoArgs
    {
        internal ColumnInfo(TreeListColumn column, Rectangle bounds, Font font)
        {
            Bounds = bounds;
            CaptionRect = Rectangle.Inflate(bounds, -4, 0);
            Caption = column.GetCaption();
            Font = font;
        }

        public Rectangle CaptionRect { get; set; }
        public string Caption { get; set; }
        internal Font Font { get; }
        internal SortOrder SortOrder { get; set; } = SortOrder.None;
    }

    public class TreeListViewInfo
    {
        readonly TreeList treeList;

        internal TreeListViewInfo(TreeList treeList)
        {
            this.treeList = treeList;
            ColumnsInfo = new ColumnsInfoList(this);
        }

        public ColumnsInfoList ColumnsInfo { get; }

        public class ColumnsInfoList
        {
            readonly TreeListViewInfo owner;
            internal ColumnsInfoList(TreeListViewInfo owner) { this.owner = owner; }

            /// <summary>The header of a column as shown now (empty bounds when it is hidden or scrolled away).</summary>
            public ColumnInfo this[TreeListColumn column]
            {
                get
                {
                    var grid = owner.treeList.Grid;
                    var bounds = column.GridColumn.DataGridView == grid ? grid.GetCellDisplayRectangle(column.GridColumn.Index, -1, false) : Rectangle.Empty;
                    bounds.Offset(grid.Left, grid.Top);
                    return new ColumnInfo(column, bounds, grid.ColumnHeadersDefaultCellStyle.Font ?? grid.Font);
                }
            }
        }
    }
}
