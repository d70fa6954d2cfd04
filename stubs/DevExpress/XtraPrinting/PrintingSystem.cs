// Stands in for DevExpress (DevExpress.XtraPrinting): the printing system and the link that prints a component are
// declared by the dashboard's form and called nowhere, so they are plain components. There is no print engine: a
// control that is asked for a print preview shows the WinForms one (see RichEditControl and LayoutControl).
using System.ComponentModel;

namespace DevExpress.XtraPrinting
{
    public class PrintingSystem : Component
    {
    }

    public class PrintableComponentLink : Component
    {
    }
}
