// Stands in for DevExpress (DevExpress.XtraEditors.Controls editor buttons): the buttons a ButtonEdit shows beside its
// text, and the arguments of its ButtonClick.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using DevExpress.Utils;
using DevExpress.XtraEditors;

namespace DevExpress.XtraEditors.Controls
{
    public class EditorButtonImageOptions
    {
        public Image Image { get; set; }
        public ImageLocation Location { get; set; }
    }

    public class EditorButton
    {
        internal Action Changed;
        string caption = "";
        bool enabled = true, visible = true;
        ButtonPredefines kind;

        public EditorButton() : this(ButtonPredefines.Ellipsis) { }
        public EditorButton(ButtonPredefines kind) { this.kind = kind; }

        /// <summary>
        /// Of these arguments, this stub keeps only kind, caption, width, enabled, visible,
        /// imageOptions, appearance, toolTip and tag. It drops isLeft, shortcut, the hovered,
        /// pressed and disabled appearances, superTip and toolTipAnchor, which DevExpress stores on
        /// the button.
        /// </summary>
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft,
            EditorButtonImageOptions imageOptions, KeyShortcut shortcut, SerializableAppearanceObject appearance,
            SerializableAppearanceObject appearanceHovered, SerializableAppearanceObject appearancePressed,
            SerializableAppearanceObject appearanceDisabled, string toolTip, object tag, object superTip, ToolTipAnchor toolTipAnchor)
            : this(kind)
        {
            this.caption = caption ?? ""; Width = width; this.enabled = enabled; this.visible = visible;
            ImageOptions = imageOptions ?? new EditorButtonImageOptions(); ToolTip = toolTip; Tag = tag;
            if (appearance != null) Appearance = appearance;
        }

        public ButtonPredefines Kind { get { return kind; } set { kind = value; Changed?.Invoke(); } }
        public string Caption { get { return caption; } set { caption = value ?? ""; Changed?.Invoke(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Changed?.Invoke(); } }
        public bool Visible { get { return visible; } set { visible = value; Changed?.Invoke(); } }
        public int Width { get; set; } = -1;
        public EditorButtonImageOptions ImageOptions { get; private set; } = new EditorButtonImageOptions();
        public AppearanceObject Appearance { get; private set; } = new SerializableAppearanceObject();
        public string ToolTip { get; set; }
        public object Tag { get; set; }
        /// <summary>The position of the button in its editor's Buttons.</summary>
        public int Index { get; internal set; } = -1;

        /// <summary>What the button shows: its caption, else a plain sign for its kind.</summary>
        internal string DisplayText
        {
            get
            {
                // These text signs stand in for the glyphs that DevExpress paints for each kind.
                if (caption.Length > 0 || kind == ButtonPredefines.Glyph) return caption;
                switch (kind)
                {
                    case ButtonPredefines.Combo: case ButtonPredefines.DropDown: case ButtonPredefines.Down: return "v";
                    case ButtonPredefines.Up: return "^";
                    case ButtonPredefines.Right: return ">";
                    case ButtonPredefines.Left: return "<";
                    case ButtonPredefines.Plus: return "+";
                    case ButtonPredefines.Minus: return "-";
                    case ButtonPredefines.Close: case ButtonPredefines.Delete: case ButtonPredefines.Clear: return "x";
                    case ButtonPredefines.Search: return "?";
                    case ButtonPredefines.Ok: return "ok";
                    default: return "...";
                }
            }
        }
    }

    public class EditorButtonCollection : Collection<EditorButton>
    {
        internal Action Changed;

        public void AddRange(EditorButton[] buttons) { foreach (var b in buttons) Add(b); }

        protected override void InsertItem(int index, EditorButton item) { base.InsertItem(index, item); Renumber(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Renumber(); }
        protected override void SetItem(int index, EditorButton item) { base.SetItem(index, item); Renumber(); }
        protected override void ClearItems() { base.ClearItems(); Renumber(); }

        void Renumber()
        {
            for (int i = 0; i < Count; i++) { this[i].Index = i; this[i].Changed = () => Changed?.Invoke(); }
            Changed?.Invoke();
        }
    }

    public class ButtonPressedEventArgs : EventArgs
    {
        public ButtonPressedEventArgs(EditorButton button) { Button = button; }
        public EditorButton Button { get; }
    }

    public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);
}
