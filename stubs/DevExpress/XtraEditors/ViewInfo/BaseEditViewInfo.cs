// Stands in for DevExpress (DevExpress.XtraEditors.ViewInfo): where an in-place editor draws a cell. Nothing is laid out
// here, so CalcViewInfo keeps the bounds as set.
using System.Drawing;
using DevExpress.Utils;

namespace DevExpress.XtraEditors.ViewInfo
{
    public class BaseEditViewInfo
    {
        public Rectangle Bounds { get; set; }
        public AppearanceObject Appearance { get; set; } = new AppearanceObject();
        public virtual void CalcViewInfo(Graphics g) { }
    }
}
