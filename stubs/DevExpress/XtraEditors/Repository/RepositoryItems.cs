// Stands in for DevExpress (DevExpress.XtraEditors.Repository): the settings of the combo, check, radio, spin, date,
// picture and other editors, with the item lists they show and the events their editors raise.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemComboBox : RepositoryItemButtonEdit
    {
        public RepositoryItemComboBox() { Items.Changed += (s, e) => OnPropertiesChanged(); }

        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
        public bool AutoComplete { get; set; } = true;

        public event EventHandler SelectedIndexChanged;
        internal void RaiseSelectedIndexChanged(object editor) { SelectedIndexChanged?.Invoke(editor, EventArgs.Empty); }

        public override BaseEdit CreateEditor() { return new ComboBoxEdit().UseProperties(this); }
    }

    /// <summary>A drop-down list whose items are checked (its editor here is a plain button edit).</summary>
    public class RepositoryItemCheckedComboBoxEdit : RepositoryItemButtonEdit
    {
        public RepositoryItemCheckedComboBoxEdit() { Items.Changed += (s, e) => OnPropertiesChanged(); }

        public CheckedListBoxItemCollection Items { get; } = new CheckedListBoxItemCollection();
        public bool ShowButtons { get; set; } = true;
        public bool ShowPopupCloseButton { get; set; } = true;
        public bool ShowAllItemVisible { get; set; } = true;
    }

    /// <summary>Settings of a pop-up container editor (its editor here is a plain button edit).</summary>
    public class RepositoryItemPopupContainerEdit : RepositoryItemButtonEdit
    {
    }

    /// <summary>Settings of a tree-list look-up editor (its editor here is a plain button edit).</summary>
    public class RepositoryItemTreeListLookUpEdit : RepositoryItemButtonEdit
    {
    }

    /// <summary>Settings of a path editor: the path is edited as text.</summary>
    public class RepositoryItemBreadCrumbEdit : RepositoryItemButtonEdit
    {
    }

    /// <summary>Settings of an image combo box (its editor here is a plain combo box).</summary>
    public class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
    }

    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        decimal minValue, maxValue;
        bool isFloatValue = true;

        /// <summary>With MinValue and MaxValue both 0 the value has no bounds.</summary>
        public decimal MinValue { get { return minValue; } set { minValue = value; OnPropertiesChanged(); } }
        public decimal MaxValue { get { return maxValue; } set { maxValue = value; OnPropertiesChanged(); } }
        public bool IsFloatValue { get { return isFloatValue; } set { isFloatValue = value; OnPropertiesChanged(); } }

        public override BaseEdit CreateEditor() { return new SpinEdit().UseProperties(this); }
    }

    /// <summary>Settings of the time part that a date editor's calendar shows.</summary>
    public class RepositoryItemTimeEdit : RepositoryItemButtonEdit
    {
    }

    public class RepositoryItemDateEdit : RepositoryItemButtonEdit
    {
        DateTime minValue = DateTime.MinValue, maxValue = DateTime.MinValue;

        public RepositoryItemTimeEdit CalendarTimeProperties { get; } = new RepositoryItemTimeEdit();
        /// <summary>DateTime.MinValue for either bound means no bound.</summary>
        public DateTime MinValue { get { return minValue; } set { minValue = value; OnPropertiesChanged(); } }
        public DateTime MaxValue { get { return maxValue; } set { maxValue = value; OnPropertiesChanged(); } }

        /// <summary>The .NET date format the editor shows: DisplayFormat's, else the mask's, else the short date.</summary>
        internal string DateFormat
        {
            get
            {
                if (!string.IsNullOrEmpty(DisplayFormat.FormatString)) return DisplayFormat.FormatString;
                if (!string.IsNullOrEmpty(Mask.EditMask)) return Mask.EditMask;
                return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            }
        }

        public override string GetDisplayText(object editValue)
        {
            if (editValue is DateTime d) return d.ToString(DateFormat);
            return base.GetDisplayText(editValue);
        }

        public override BaseEdit CreateEditor() { return new DateEdit().UseProperties(this); }
    }

    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";

        public string Caption { get { return caption; } set { caption = value ?? ""; OnPropertiesChanged(); } }
        public CheckStyles CheckStyle { get; set; }
        public object ValueChecked { get; set; } = true;
        public object ValueUnchecked { get; set; } = false;

        public event EventHandler CheckedChanged;
        internal void RaiseCheckedChanged(object editor) { CheckedChanged?.Invoke(editor, EventArgs.Empty); }

        public override string GetDisplayText(object editValue) { return Equals(editValue, ValueChecked) ? "Checked" : "Unchecked"; }
        public override BaseEdit CreateEditor() { return new CheckEdit().UseProperties(this); }
    }

    public class RepositoryItemRadioGroup : RepositoryItem
    {
        int columns;

        public RepositoryItemRadioGroup() { Items.Changed += (s, e) => OnPropertiesChanged(); }

        public RadioGroupItemCollection Items { get; } = new RadioGroupItemCollection();
        /// <summary>Items per row; 0 lays them out in one column when the height holds them, else in one row.</summary>
        public int Columns { get { return columns; } set { columns = value; OnPropertiesChanged(); } }

        public event EventHandler SelectedIndexChanged;
        internal void RaiseSelectedIndexChanged(object editor) { SelectedIndexChanged?.Invoke(editor, EventArgs.Empty); }

        public override string GetDisplayText(object editValue)
        {
            foreach (var item in Items) if (Equals(item.Value, editValue)) return item.Description;
            return base.GetDisplayText(editValue);
        }

        public override BaseEdit CreateEditor() { return new RadioGroup().UseProperties(this); }
    }

    public class RepositoryItemPictureEdit : RepositoryItem
    {
        PictureSizeMode sizeMode;

        public PictureSizeMode SizeMode { get { return sizeMode; } set { sizeMode = value; OnPropertiesChanged(); } }
        public CameraMenuItemVisibility ShowCameraMenuItem { get; set; }
        public bool ShowMenu { get; set; } = true;

        public override BaseEdit CreateEditor() { return new PictureEdit().UseProperties(this); }
    }

    /// <summary>Settings of a progress bar (no editor: nothing here shows one).</summary>
    public class RepositoryItemProgressBar : RepositoryItem
    {
    }

    /// <summary>Settings of a zoom slider (no editor: nothing here shows one).</summary>
    public class RepositoryItemZoomTrackBar : RepositoryItem
    {
    }
}
