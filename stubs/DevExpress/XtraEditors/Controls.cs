// Stands in for DevExpress (DevExpress.XtraEditors labels, buttons, panels, group boxes, separators and list boxes):
// each is the WinForms control of that kind, with the appearance and options the project's files set kept on it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors
{
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }
    public enum ImageLocation { Default, TopCenter, TopLeft, TopRight, MiddleCenter, MiddleLeft, MiddleRight, BottomCenter, BottomLeft, BottomRight }
    public enum ImageAlignToText { None, LeftTop, LeftCenter, LeftBottom, RightTop, RightCenter, RightBottom, TopLeft, TopCenter, TopRight, BottomLeft, BottomCenter, BottomRight }

    public class LabelControl : Label
    {
        LabelAutoSizeMode autoSizeMode = LabelAutoSizeMode.Default;

        public LabelControl()
        {
            AutoSize = true;
            Appearance.Changed += (s, e) => ApplyAppearance();
        }

        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHovered { get; } = new AppearanceObject();
        /// <summary>
        /// Only kept in this stub: the text is always shown as plain text, while DevExpress
        /// interprets HTML tags in it when this is true.
        /// </summary>
        public bool AllowHtmlString { get; set; }
        /// <summary>Kept: the label shows no image.</summary>
        public ImageAlignToText ImageAlignToText { get; set; }

        /// <summary>Default and Horizontal size the label to its text; None keeps the size given; Vertical wraps the text to the width.</summary>
        public new LabelAutoSizeMode AutoSizeMode
        {
            get { return autoSizeMode; }
            // Vertical turns AutoSize off in this stub, so the height stays as set; DevExpress
            // grows the height to fit the wrapped text.
            set { autoSizeMode = value; AutoSize = value == LabelAutoSizeMode.Default || value == LabelAutoSizeMode.Horizontal; }
        }

        void ApplyAppearance()
        {
            Appearance.ApplyTo(this);
            if (Appearance.Options.UseTextOptions || Appearance.TextOptions.HAlignment != HorzAlignment.Default || Appearance.TextOptions.VAlignment != VertAlignment.Default)
                TextAlign = Appearance.TextOptions.ToContentAlignment(ContentAlignment.TopLeft);
            AutoEllipsis = Appearance.TextOptions.WordWrap == WordWrap.NoWrap && !AutoSize;
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            if (AppearanceHovered.Options.UseBackColor) BackColor = AppearanceHovered.BackColor;
            if (AppearanceHovered.Options.UseForeColor) ForeColor = AppearanceHovered.ForeColor;
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (AppearanceHovered.Options.UseBackColor || AppearanceHovered.Options.UseForeColor) { ResetBackColor(); ResetForeColor(); ApplyAppearance(); }
        }
    }

    public class SimpleButtonImageOptions
    {
        internal Action Changed;
        Image image;
        ImageLocation location;
        public Image Image { get { return image; } set { image = value; Changed?.Invoke(); } }
        public ImageLocation Location { get { return location; } set { location = value; Changed?.Invoke(); } }
    }

    public class SimpleButton : Button
    {
        BorderStyles buttonStyle;

        public SimpleButton()
        {
            ImageOptions.Changed = () =>
            {
                Image = ImageOptions.Image;
                if (ImageOptions.Location == ImageLocation.MiddleCenter) ImageAlign = ContentAlignment.MiddleCenter;
                // Only TopCenter and MiddleCenter are told apart here, and every other location
                // puts the image before the text; DevExpress places the image at each location it
                // names.
                TextImageRelation = ImageOptions.Location == ImageLocation.TopCenter ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText;
            };
            Appearance.Changed += (s, e) => Appearance.ApplyTo(this);
        }

        public new SimpleButtonImageOptions ImageOptions { get; } = new SimpleButtonImageOptions();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>
        /// Only kept in this stub: no tool tip is shown, while DevExpress shows this text when the
        /// pointer rests on the button.
        /// </summary>
        public string ToolTip { get; set; }

        /// <summary>NoBorder and the flat kinds give a flat button.</summary>
        public BorderStyles ButtonStyle
        {
            get { return buttonStyle; }
            set { buttonStyle = value; FlatStyle = value == BorderStyles.Default || value == BorderStyles.Style3D ? FlatStyle.Standard : FlatStyle.Flat; if (value == BorderStyles.NoBorder) FlatAppearance.BorderSize = 0; }
        }

        /// <summary>Mono's Button leaves its text out when the text and its 4-pixel margins do not fit in the height (a dialog
        /// scaled to a smaller font); the text is then drawn here, centred.</summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (ClientSize.Height - 8 <= Font.Height)
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, Enabled ? ForeColor : SystemColors.GrayText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
        }
    }

    public class PanelControl : Panel, ISupportInitialize
    {
        BorderStyles borderStyle;

        public PanelControl()
        {
            base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            Appearance.Changed += (s, e) => Appearance.ApplyTo(this);
        }

        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();

        public new BorderStyles BorderStyle
        {
            get { return borderStyle; }
            // Every style other than NoBorder draws the same single line in this stub, while
            // DevExpress draws a different border for each style.
            set { borderStyle = value; base.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class GroupControl : GroupBox, ISupportInitialize
    {
        public GroupControl()
        {
            Appearance.Changed += (s, e) => Appearance.ApplyTo(this);
        }

        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A horizontal line across its width.</summary>
    public class SeparatorControl : Control, ISupportInitialize
    {
        public SeparatorControl() { SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true); }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int y = ClientSize.Height / 2;
            e.Graphics.DrawLine(SystemPens.ControlDark, Padding.Left, y, ClientSize.Width - Padding.Right, y);
        }
    }

    public class ListBoxControl : ListBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
