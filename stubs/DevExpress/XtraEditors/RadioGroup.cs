// Stands in for DevExpress (DevExpress.XtraEditors.RadioGroup): one WinForms RadioButton per item of Properties.Items;
// SelectedIndex is the checked one, and the edit value its item's Value.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class RadioGroup : BaseEdit
    {
        readonly Panel panel = new Panel();
        int selectedIndex = -1;

        public RadioGroup()
        {
            Host(panel);
            Size = new System.Drawing.Size(100, 96);
        }

        public new RepositoryItemRadioGroup Properties { get { return (RepositoryItemRadioGroup)base.Properties; } }
        protected override RepositoryItem CreateRepositoryItem() { return new RepositoryItemRadioGroup(); }

        public int SelectedIndex
        {
            get { return selectedIndex; }
            set
            {
                if (value < -1 || value >= Properties.Items.Count) value = -1;
                if (value == selectedIndex) return;
                selectedIndex = value;
                ShowEditValue();
                OnSelectedIndexChanged();
                EditValue = value >= 0 ? Properties.Items[value].Value : null;
            }
        }

        public event EventHandler SelectedIndexChanged;

        void OnSelectedIndexChanged()
        {
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseSelectedIndexChanged(this);
        }

        public override object EditValue
        {
            get { return base.EditValue; }
            set
            {
                base.EditValue = value;
                if (selectedIndex >= 0 && selectedIndex < Properties.Items.Count && Equals(Properties.Items[selectedIndex].Value, value)) return;
                int index = -1;
                for (int i = 0; i < Properties.Items.Count && value != null; i++)
                    if (Equals(Properties.Items[i].Value, value)) { index = i; break; }
                if (index != selectedIndex) { selectedIndex = index; ShowEditValue(); OnSelectedIndexChanged(); }
            }
        }

        public override string Text { get { return selectedIndex >= 0 ? Properties.Items[selectedIndex].Description : ""; } set { } }

        protected override void OnPropertiesChanged()
        {
            panel.Controls.Clear();
            var items = Properties.Items;
            for (int i = 0; i < items.Count; i++)
            {
                // ReadOnly disables the WinForms buttons here, so they are drawn greyed. A
                // read-only DevExpress RadioGroup keeps its normal look and only refuses changes.
                var radio = new RadioButton { Text = items[i].Description, Enabled = items[i].Enabled && !Properties.ReadOnly, AutoCheck = false, Tag = i };
                radio.Click += (s, e) => SelectedIndex = (int)((Control)s).Tag;
                ForwardEvents(radio);
                panel.Controls.Add(radio);
            }
            if (selectedIndex >= items.Count) selectedIndex = -1;
            // an EditValue set before the items (as designers do) selects its item once it is there
            for (int i = 0; i < items.Count && selectedIndex < 0 && EditValue != null; i++)
                if (Equals(items[i].Value, EditValue)) selectedIndex = i;
            base.OnPropertiesChanged();
            LayoutItems();
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); LayoutItems(); }

        /// <summary>Lays the radio buttons out in Columns columns (0: one column when the height holds them, else one row).</summary>
        void LayoutItems()
        {
            int n = panel.Controls.Count;
            if (n == 0) return;
            int rowHeight = Font.Height + 6;
            int columns = Properties.Columns > 0 ? Properties.Columns : (panel.ClientSize.Height >= n * rowHeight ? 1 : n);
            int rows = (n + columns - 1) / columns;
            int w = Math.Max(1, panel.ClientSize.Width / columns), h = Math.Max(rowHeight, panel.ClientSize.Height / rows);
            for (int i = 0; i < n; i++)
                panel.Controls[i].SetBounds((i % columns) * w, (i / columns) * h, w, Math.Min(h, rowHeight + 4));
        }

        protected override void ShowValue(object value)
        {
            for (int i = 0; i < panel.Controls.Count; i++) ((RadioButton)panel.Controls[i]).Checked = i == selectedIndex;
        }
    }
}
