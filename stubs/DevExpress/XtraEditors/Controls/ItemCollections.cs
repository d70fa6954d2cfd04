// Stands in for DevExpress (DevExpress.XtraEditors.Controls item lists): the real lists of combo, radio and
// checked-combo editors, which tell their editors when they change so that the control shows them.
using System;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace DevExpress.XtraEditors.Controls
{
    /// <summary>A list that says when it changes.</summary>
    public class NotifyingCollection<T> : Collection<T>
    {
        int updating;
        internal event EventHandler Changed;

        public void AddRange(T[] items) { BeginUpdate(); try { foreach (var i in items) Add(i); } finally { EndUpdate(); } }
        public void BeginUpdate() { updating++; }
        public void EndUpdate() { if (--updating <= 0) { updating = 0; OnChanged(); } }

        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void SetItem(int index, T item) { base.SetItem(index, item); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
        internal void OnChanged() { if (updating == 0) Changed?.Invoke(this, EventArgs.Empty); }
    }

    /// <summary>The items of a combo box: any objects, shown by their text.</summary>
    public class ComboBoxItemCollection : NotifyingCollection<object>
    {
    }

    public class RadioGroupItem
    {
        string description = "";
        internal Action Changed;

        public RadioGroupItem() { }
        public RadioGroupItem(object value, string description) { Value = value; this.description = description ?? ""; }
        public RadioGroupItem(object value, string description, bool enabled) : this(value, description) { Enabled = enabled; }

        public object Value { get; set; }
        public string Description { get { return description; } set { description = value ?? ""; Changed?.Invoke(); } }
        public bool Enabled { get; set; } = true;
        public object Tag { get; set; }
        public override string ToString() { return description; }
    }

    public class RadioGroupItemCollection : NotifyingCollection<RadioGroupItem>
    {
        protected override void InsertItem(int index, RadioGroupItem item) { item.Changed = OnChanged; base.InsertItem(index, item); }
    }

    public class CheckedListBoxItem
    {
        public CheckedListBoxItem() { }
        public CheckedListBoxItem(object value) { Value = value; }
        public CheckedListBoxItem(object value, string description) { Value = value; Description = description; }
        public CheckedListBoxItem(object value, string description, CheckState checkState) : this(value, description) { CheckState = checkState; }
        public CheckedListBoxItem(object value, bool isChecked) { Value = value; CheckState = isChecked ? CheckState.Checked : CheckState.Unchecked; }

        public object Value { get; set; }
        public string Description { get; set; }
        public CheckState CheckState { get; set; }
        public bool Enabled { get; set; } = true;
        public override string ToString() { return Description ?? Convert.ToString(Value); }
    }

    public class CheckedListBoxItemCollection : NotifyingCollection<CheckedListBoxItem>
    {
        public void Add(object value, string description, CheckState checkState, bool enabled)
        {
            Add(new CheckedListBoxItem(value, description, checkState) { Enabled = enabled });
        }
    }
}
