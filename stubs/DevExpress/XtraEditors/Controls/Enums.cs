// Stands in for DevExpress (DevExpress.XtraEditors.Controls enumerations that the project's files name).
namespace DevExpress.XtraEditors.Controls
{
    /// <summary>Border of an editor or panel: NoBorder shows none, the others a plain single line.</summary>
    public enum BorderStyles { Default, NoBorder, Simple, Flat, HotFlat, UltraFlat, Style3D, Office2003 }
    /// <summary>What an editor button shows: its caption or image for Glyph, else a plain sign for the kind.</summary>
    public enum ButtonPredefines { Glyph, Close, Right, Left, Up, Down, Ok, Plus, Minus, Undo, Redo, Delete, Ellipsis, Combo, DropDown, Search, Clear, Separator }
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
    public enum CheckStyles { Standard, Radio }
    public enum CameraMenuItemVisibility { Auto, Always, Never }
    public enum PictureSizeMode { Clip, Stretch, Zoom, StretchHorizontal, StretchVertical, Squeeze }
}
