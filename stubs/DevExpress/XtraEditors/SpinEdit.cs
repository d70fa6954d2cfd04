// Stands in for DevExpress (DevExpress.XtraEditors.SpinEdit): a WinForms NumericUpDown; Value and EditValue are decimal,
// bounded by Properties.MinValue/MaxValue unless both are 0.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class SpinEdit : BaseEdit
    {
        readonly NumericUpDown spin = new NumericUpDown { Minimum = decimal.MinValue, Maximum = decimal.MaxValue };

        public SpinEdit()
        {
            Host(spin);
            spin.ValueChanged += (s, e) => TakeUserValue(spin.Value);
            base.EditValue = 0m;
        }

        public new RepositoryItemSpinEdit Properties { get { return (RepositoryItemSpinEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemSpinEdit(); }

        public decimal Value
        {
            get { return EditValue == null || EditValue is DBNull ? 0m : Convert.ToDecimal(EditValue); }
            set { EditValue = value; }
        }

        public override object EditValue
        {
            get { return base.EditValue; }
            set { base.EditValue = value == null || value is DBNull ? value : (object)Bound(Convert.ToDecimal(value)); }
        }

        decimal Bound(decimal v)
        {
            var p = Properties;
            if (p.MinValue == 0 && p.MaxValue == 0) return v;
            return Math.Min(Math.Max(v, p.MinValue), p.MaxValue);
        }

        protected override void OnPropertiesChanged()
        {
            var p = Properties;
            bool bounded = !(p.MinValue == 0 && p.MaxValue == 0);
            spin.Minimum = bounded ? p.MinValue : decimal.MinValue;
            spin.Maximum = bounded ? p.MaxValue : decimal.MaxValue;
            // This stub shows two decimals for any float value except under the masks N00 and d,
            // where DevExpress formats the number by the edit mask itself.
            spin.DecimalPlaces = p.IsFloatValue && p.Mask.EditMask != "N00" && p.Mask.EditMask != "d" ? 2 : 0;
            spin.ReadOnly = p.ReadOnly;
            base.OnPropertiesChanged();
            if (bounded && base.EditValue != null && !(base.EditValue is DBNull)) EditValue = base.EditValue;
        }

        protected override void ShowValue(object value)
        {
            decimal v = value == null || value is DBNull ? 0m : Convert.ToDecimal(value);
            spin.Value = Math.Min(Math.Max(v, spin.Minimum), spin.Maximum);
        }
    }
}
