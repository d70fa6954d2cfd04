// Stands in for DevExpress (DevExpress.XtraEditors.ComboBoxEdit): a WinForms ComboBox shows Properties.Items; the edit
// value is the picked item, or the typed text when the text editor is on.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class ComboBoxEdit : BaseEdit
    {
        readonly ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDown };
        int lastIndex = -1;

        public ComboBoxEdit()
        {
            Host(combo);
            combo.SelectedIndexChanged += (s, e) => { if (combo.SelectedIndex >= 0) TakeUserValue(combo.Items[combo.SelectedIndex]); };
            combo.TextChanged += (s, e) =>
            {
                if (combo.DropDownStyle == ComboBoxStyle.DropDown && (combo.SelectedIndex < 0 || combo.Text != combo.GetItemText(combo.SelectedItem)))
                    TakeUserValue(combo.Text);
            };
        }

        public new RepositoryItemComboBox Properties { get { return (RepositoryItemComboBox)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemComboBox(); }

        public int SelectedIndex
        {
            get { return Properties.Items.IndexOf(EditValue); }
            set { EditValue = value >= 0 && value < Properties.Items.Count ? Properties.Items[value] : null; }
        }

        public event EventHandler SelectedIndexChanged;

        protected override void OnEditValueChanged()
        {
            base.OnEditValueChanged();
            int index = SelectedIndex;
            if (index == lastIndex) return;
            lastIndex = index;
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseSelectedIndexChanged(this);
        }

        protected override void OnPropertiesChanged()
        {
            var p = Properties;
            bool listOnly = p.TextEditStyle != TextEditStyles.Standard || p.ReadOnly;
            combo.DropDownStyle = listOnly ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
            combo.BeginUpdate();
            combo.Items.Clear();
            foreach (var item in p.Items) combo.Items.Add(item ?? "");
            combo.EndUpdate();
            // A read-only editor is disabled in this stub, so it greys out and cannot take focus;
            // DevExpress keeps a read-only editor enabled and only blocks changes to the value.
            if (p.ReadOnly) combo.Enabled = false; else combo.Enabled = true;
            base.OnPropertiesChanged();
            lastIndex = SelectedIndex;
        }

        protected override void ShowValue(object value)
        {
            int index = Properties.Items.IndexOf(value);
            if (index < combo.Items.Count) combo.SelectedIndex = index;
            if (index < 0 && combo.DropDownStyle == ComboBoxStyle.DropDown) combo.Text = Properties.GetDisplayText(value);
        }
    }
}
