// Stands in for DevExpress (DevExpress.Utils appearance objects): holds the colours, font and text options set on a
// control or repository item and applies them to the WinForms control underneath. No skins, no gradients.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public class AppearanceOptions
    {
        internal Action Changed;
        bool useBackColor, useForeColor, useFont, useTextOptions;
        public bool UseBackColor { get { return useBackColor; } set { useBackColor = value; Changed?.Invoke(); } }
        public bool UseForeColor { get { return useForeColor; } set { useForeColor = value; Changed?.Invoke(); } }
        public bool UseFont { get { return useFont; } set { useFont = value; Changed?.Invoke(); } }
        public bool UseTextOptions { get { return useTextOptions; } set { useTextOptions = value; Changed?.Invoke(); } }
    }

    public class TextOptions
    {
        internal Action Changed;
        HorzAlignment hAlignment;
        VertAlignment vAlignment;
        WordWrap wordWrap;
        public HorzAlignment HAlignment { get { return hAlignment; } set { hAlignment = value; Changed?.Invoke(); } }
        public VertAlignment VAlignment { get { return vAlignment; } set { vAlignment = value; Changed?.Invoke(); } }
        public WordWrap WordWrap { get { return wordWrap; } set { wordWrap = value; Changed?.Invoke(); } }

        /// <summary>The ContentAlignment that the two alignments give (Near/Top by default).</summary>
        public ContentAlignment ToContentAlignment(ContentAlignment defaultAlignment)
        {
            int col = HAlignment == HorzAlignment.Center ? 1 : HAlignment == HorzAlignment.Far ? 2 : HAlignment == HorzAlignment.Near ? 0 : -1;
            int row = VAlignment == VertAlignment.Center ? 1 : VAlignment == VertAlignment.Bottom ? 2 : VAlignment == VertAlignment.Top ? 0 : -1;
            int def = (int)defaultAlignment, defRow = def >= 256 ? 2 : def >= 16 ? 1 : 0, defCol = (def >> (4 * defRow)) == 4 ? 2 : (def >> (4 * defRow)) == 2 ? 1 : 0;
            if (col < 0) col = defCol;
            if (row < 0) row = defRow;
            return (ContentAlignment)((1 << col) << (4 * row));
        }
    }

    /// <summary>Colours, font and text options; Options.UseXxx tell which of them apply (set with the value).</summary>
    public class AppearanceObject
    {
        Color backColor = Color.Empty, backColor2 = Color.Empty, foreColor = Color.Empty;
        Font font;
        FontStyle fontStyleDelta;

        public AppearanceObject()
        {
            Options.Changed = OnChanged;
            TextOptions.Changed = OnChanged;
        }

        /// <summary>Raised when a value changes, so that the control using it repaints with it.</summary>
        public event EventHandler Changed;

        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();

        public Color BackColor { get { return backColor; } set { backColor = value; Options.UseBackColor = !value.IsEmpty; } }
        public Color BackColor2 { get { return backColor2; } set { backColor2 = value; OnChanged(); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; Options.UseForeColor = !value.IsEmpty; } }
        public Font Font { get { return font ?? Control.DefaultFont; } set { font = value; Options.UseFont = value != null; } }
        /// <summary>Styles added to the font that applies.</summary>
        public FontStyle FontStyleDelta { get { return fontStyleDelta; } set { fontStyleDelta = value; OnChanged(); } }

        protected virtual void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }


        /// <summary>Puts the colours and font that apply on a WinForms control (its own values stay where none apply).</summary>
        public void ApplyTo(Control control)
        {
            if (Options.UseBackColor)
            {
                try { control.BackColor = backColor; }
                catch (ArgumentException) { control.BackColor = control.Parent != null ? control.Parent.BackColor : SystemColors.Control; }
            }
            if (Options.UseForeColor) control.ForeColor = foreColor;
            if (Options.UseFont && font != null) control.Font = font;
            if (fontStyleDelta != FontStyle.Regular && (control.Font.Style & fontStyleDelta) != fontStyleDelta)
                control.Font = new Font(control.Font, control.Font.Style | fontStyleDelta);
        }
    }

    public class SerializableAppearanceObject : AppearanceObject
    {
    }
}
