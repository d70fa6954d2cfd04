// Stands in for DevExpress (DevExpress.XtraEditors.CheckEdit): a WinForms CheckBox (a RadioButton look is not drawn);
// the edit value is Properties.ValueChecked or ValueUnchecked, true/false by default.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class CheckEdit : BaseEdit
    {
        readonly CheckBox box = new CheckBox { AutoSize = false };

        public CheckEdit()
        {
            Host(box);
            Size = new System.Drawing.Size(75, 19);
            // a new check box is unchecked: unchecking it again is no change and raises no CheckedChanged
            base.EditValue = Properties.ValueUnchecked;
            box.CheckedChanged += (s, e) =>
            {
                if (box.Checked != Checked) TakeUserValue(box.Checked ? Properties.ValueChecked : Properties.ValueUnchecked);
            };
        }

        public new RepositoryItemCheckEdit Properties { get { return (RepositoryItemCheckEdit)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemCheckEdit(); }

        public bool Checked
        {
            get { return Equals(EditValue, Properties.ValueChecked); }
            set { EditValue = value ? Properties.ValueChecked : Properties.ValueUnchecked; }
        }

        /// <summary>The caption beside the box (Properties.Caption).</summary>
        public override string Text { get { return Properties.Caption; } set { Properties.Caption = value; } }

        public event EventHandler CheckedChanged;

        protected override void OnEditValueChanged()
        {
            base.OnEditValueChanged();
            CheckedChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseCheckedChanged(this);
        }

        protected override void OnPropertiesChanged()
        {
            box.Text = Properties.Caption;
            box.AutoCheck = !Properties.ReadOnly;
            base.OnPropertiesChanged();
        }

        protected override void ShowValue(object value) { box.Checked = Equals(value, Properties.ValueChecked); }
    }
}
