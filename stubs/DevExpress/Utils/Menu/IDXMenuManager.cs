// Stands in for DevExpress (DevExpress.Utils.Menu.IDXMenuManager): what an editor's MenuManager holds (a bar manager or
// ribbon of the bars stand-in).
namespace DevExpress.Utils.Menu
{
    public interface IDXMenuManager
    {
    }
}
