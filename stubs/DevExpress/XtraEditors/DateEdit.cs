// Stands in for DevExpress (DevExpress.XtraEditors.DateEdit): a text box shows the edit value (a DateTime in the
// display format, a text as it is, nothing while it is null) and takes a date the user types when Enter is pressed or
// the box is left; its button drops a WinForms MonthCalendar, and the day picked there becomes the value.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class DateEdit : BaseEdit
    {
        readonly TextBox box = new TextBox();
        readonly Button button = new Button { Dock = DockStyle.Right, Width = 20, Text = "▼", FlatStyle = FlatStyle.Flat, TabStop = false, Margin = Padding.Empty, Padding = Padding.Empty };
        // Mono's MonthCalendar leaves its days blank when its cells are too narrow for the text: at its default
        // 8.25 pt font they are, from about 10.5 pt they are not
        readonly MonthCalendar calendar = new MonthCalendar { MaxSelectionCount = 1, Font = new Font(FontFamily.GenericSansSerif, 11f) };
        readonly ToolStripDropDown dropDown = new ToolStripDropDown { Padding = Padding.Empty };
        bool typed;

        public DateEdit()
        {
            Host(box);
            Controls.Add(button);
            box.BringToFront();
            dropDown.Items.Add(new ToolStripControlHost(calendar) { Margin = Padding.Empty, Padding = Padding.Empty });
            button.Click += (s, e) => ShowCalendar();
            calendar.DateSelected += (s, e) => { dropDown.Close(); Take(e.Start); };
            box.TextChanged += (s, e) => typed = true;
            box.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) TakeTyped();
                else if (e.KeyCode == Keys.Down && e.Alt) ShowCalendar();
            };
            box.Leave += (s, e) => TakeTyped();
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
            get { return box.Text; }
            set { EditValue = DateTime.TryParse(value, out var d) ? (object)d : null; }
        }

        /// <summary>Drops the calendar under the box, on the edit value's day (today when it holds none).</summary>
        void ShowCalendar()
        {
            if (Properties.ReadOnly) return;
            DateTime day = EditValue is DateTime d ? d : DateTime.TryParse(box.Text, out d) ? d : DateTime.Today;
            calendar.SetDate(day < calendar.MinDate ? calendar.MinDate : day > calendar.MaxDate ? calendar.MaxDate : day);
            dropDown.Show(this, new Point(0, Height));
            calendar.Focus();
        }

        /// <summary>Takes what the user typed: a date in the display format or the culture's, or nothing for an empty
        /// box; anything else puts the edit value back.</summary>
        void TakeTyped()
        {
            if (!typed || Properties.ReadOnly) return;
            string text = box.Text.Trim();
            if (text.Length == 0) Take(null);
            else if (DateTime.TryParseExact(text, Properties.DateFormat, CultureInfo.CurrentCulture, DateTimeStyles.None, out var d) || DateTime.TryParse(text, out d))
                Take(d);
            else ShowEditValue();
        }

        void Take(object value)
        {
            TakeUserValue(value);
            ShowEditValue();
        }

        protected override void OnPropertiesChanged()
        {
            var p = Properties;
            calendar.MinDate = p.MinValue != DateTime.MinValue ? p.MinValue : DateTimePicker.MinimumDateTime;
            calendar.MaxDate = p.MaxValue != DateTime.MinValue ? p.MaxValue : DateTimePicker.MaximumDateTime;
            button.Enabled = !p.ReadOnly;
            base.OnPropertiesChanged();
        }

        protected override void ShowValue(object value)
        {
            box.Text = value is string s ? s : value == null ? "" : Properties.GetDisplayText(value);
            typed = false;
        }
    }
}
