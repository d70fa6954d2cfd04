// Stands in for DevExpress (DevExpress.XtraEditors.DateEdit): a WinForms DateTimePicker; EditValue is a DateTime, or
// null (the picker then shows a blank) until the user picks a date.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class DateEdit : BaseEdit
    {
        readonly DateTimePicker picker = new DateTimePicker { Format = DateTimePickerFormat.Custom };

        public DateEdit()
        {
            Host(picker);
            picker.ValueChanged += (s, e) => TakeUserValue(picker.Value);
            ShowEditValue();
        }

        public new RepositoryItemDateEdit Properties { get { return (RepositoryItemDateEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemDateEdit(); }

        public DateTime DateTime
        {
            get { return EditValue is DateTime d ? d : DateTime.MinValue; }
            set { EditValue = value; }
        }

        public override string Text
        {
            get { return EditValue is DateTime d ? Properties.GetDisplayText(d) : ""; }
            set { EditValue = DateTime.TryParse(value, out var d) ? (object)d : null; }
        }

        protected override void OnPropertiesChanged()
        {
            var p = Properties;
            if (p.MinValue != DateTime.MinValue) picker.MinDate = p.MinValue;
            if (p.MaxValue != DateTime.MinValue) picker.MaxDate = p.MaxValue;
            picker.Enabled = !p.ReadOnly;
            base.OnPropertiesChanged();
        }

        protected override void ShowValue(object value)
        {
            if (value is DateTime d)
            {
                picker.CustomFormat = Properties.DateFormat;
                picker.Value = d < picker.MinDate ? picker.MinDate : d > picker.MaxDate ? picker.MaxDate : d;
            }
            else picker.CustomFormat = " ";
        }
    }
}
