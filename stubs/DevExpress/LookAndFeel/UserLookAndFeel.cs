// Stands in for DevExpress (DevExpress.LookAndFeel): there is no skin engine, so a look-and-feel keeps the skin name
// and settings given to it, and its painters draw plain WinForms shapes.
using System;
using System.ComponentModel;
using DevExpress.Utils.Drawing;

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        static UserLookAndFeel defaultLookAndFeel;
        string skinName;

        /// <summary>The application's look-and-feel, followed by every one whose UseDefaultLookAndFeel is true.</summary>
        public static UserLookAndFeel Default { get { return defaultLookAndFeel ?? (defaultLookAndFeel = new UserLookAndFeel { UseDefaultLookAndFeel = false }); } }

        public bool UseDefaultLookAndFeel { get; set; } = true;

        public string SkinName
        {
            get { return UseDefaultLookAndFeel && this != Default ? Default.SkinName : skinName ?? ""; }
            set { skinName = value; }
        }

        public void SetSkinStyle(string skinName)
        {
            UseDefaultLookAndFeel = false;
            SkinName = skinName;
        }

        public LookAndFeelPainters Painter { get; } = new LookAndFeelPainters();
    }

    /// <summary>The painters of a look-and-feel: plain button, border and panel drawing.</summary>
    public class LookAndFeelPainters
    {
        public ObjectPainter Button { get; } = new ObjectPainter(ObjectPainter.Shape.Button);
        public ObjectPainter Border { get; } = new ObjectPainter(ObjectPainter.Shape.Border);
        public ObjectPainter GroupPanel { get; } = new ObjectPainter(ObjectPainter.Shape.Panel);
    }

    /// <summary>The component a form drops to set the application's skin: it sets UserLookAndFeel.Default.</summary>
    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel() { }
        public DefaultLookAndFeel(IContainer container) { container?.Add(this); }

        public UserLookAndFeel LookAndFeel { get { return UserLookAndFeel.Default; } }
    }
}
