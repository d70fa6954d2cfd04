// Stands in for DevExpress (DevExpress.Utils.Drawing): the arguments and painters that draw a part of a control,
// drawn here with plain ControlPaint shapes (no skins).
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils.Drawing
{
    public class GraphicsCache
    {
        public GraphicsCache(Graphics graphics) { Graphics = graphics; }
        public Graphics Graphics { get; }
    }

    public class ObjectInfoArgs
    {
        public ObjectInfoArgs() { }
        public ObjectInfoArgs(GraphicsCache cache) { Cache = cache; }
        public GraphicsCache Cache { get; set; }
        public Graphics Graphics { get { return Cache?.Graphics; } }
        public Rectangle Bounds { get; set; }
    }

    public class StyleObjectInfoArgs : ObjectInfoArgs
    {
        public StyleObjectInfoArgs() { }
        public StyleObjectInfoArgs(GraphicsCache cache) : base(cache) { }
        public AppearanceObject Appearance { get; set; } = new AppearanceObject();
    }

    public class ObjectPainter
    {
        public enum Shape { Button, Border, Panel }
        readonly Shape shape;

        public ObjectPainter() : this(Shape.Panel) { }
        public ObjectPainter(Shape shape) { this.shape = shape; }

        public virtual void DrawObject(ObjectInfoArgs e)
        {
            if (e?.Graphics == null || e.Bounds.Width <= 0 || e.Bounds.Height <= 0) return;
            switch (shape)
            {
                // The button is always drawn in its normal state in this stub, whereas DevExpress
                // button painters draw it by the state set on the arguments (hot, pressed,
                // disabled).
                case Shape.Button: ControlPaint.DrawButton(e.Graphics, e.Bounds, ButtonState.Normal); break;
                case Shape.Border: ControlPaint.DrawBorder(e.Graphics, e.Bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid); break;
                default:
                    using (var brush = new SolidBrush(SystemColors.Control)) e.Graphics.FillRectangle(brush, e.Bounds);
                    break;
            }
        }
    }
}
