// Stands in for DevExpress (DevExpress.XtraBars.Alerter): an alert is a small borderless window with a caption and a
// text, shown without taking the focus near the bottom right of the screen (or where BeforeFormShow puts it) and
// closed after seven seconds or a click.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Alerter
{
    public class AlertForm : Form
    {
        internal AlertForm(string caption, string text)
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            Text = caption;
            Size = new Size(280, 100);
            var label = new Label { Text = text, Dock = DockStyle.Fill, Padding = new Padding(8) };
            label.Click += (s, e) => Close();
            Controls.Add(label);
        }

        protected override bool ShowWithoutActivation { get { return true; } }
    }

    public class AlertFormEventArgs : EventArgs
    {
        public AlertFormEventArgs(AlertForm alertForm, Point location) { AlertForm = alertForm; Location = location; }
        public AlertForm AlertForm { get; }
        /// <summary>Where the alert is shown (screen coordinates of its top left corner); a handler may move it.</summary>
        public Point Location { get; set; }
    }

    public delegate void AlertFormEventHandler(object sender, AlertFormEventArgs e);

    public class AlertControl : Component
    {
        const int AutoFormDelay = 7000;

        public event AlertFormEventHandler BeforeFormShow;

        /// <summary>Shows an alert with a caption and a text over the owner form.</summary>
        public void Show(Form owner, string caption, string text)
        {
            var form = new AlertForm(caption, text);
            var area = Screen.FromControl(owner ?? form).WorkingArea;
            var args = new AlertFormEventArgs(form, new Point(area.Right - form.Width, area.Bottom - form.Height));
            BeforeFormShow?.Invoke(this, args);
            form.Location = args.Location;
            var timer = new Timer { Interval = AutoFormDelay };
            timer.Tick += (s, e) => form.Close();
            form.FormClosed += (s, e) => timer.Dispose();
            form.Show(owner);
            timer.Start();
        }
    }
}
