// Stands in for DevExpress (DevExpress.XtraPrinting.Preview.PrintPreviewStaticItem): a status text of a print-preview
// bar; shown as any static bar item is, a label in the tool strip or status bar that links it.
namespace DevExpress.XtraPrinting.Preview
{
    public class PrintPreviewStaticItem : DevExpress.XtraBars.BarStaticItem
    {
    }
}
