// Stands in for DevExpress (DevExpress.XtraGrid.ColumnSortMode): how a tree-list column sorts its nodes.
namespace DevExpress.XtraGrid
{
    public enum ColumnSortMode { Default, Value, DisplayText, Custom }
}
