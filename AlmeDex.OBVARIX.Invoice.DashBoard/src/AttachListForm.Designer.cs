namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class AttachListForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AttachListForm));
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel();
            this.attachsFormCtrl1 = new AlmeDex.OBVARIX.Invoice.DashBoard.AttachsFormCtrl();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // attachsFormCtrl1
            // 
            this.attachsFormCtrl1.AllAttachFileText = null;
            this.attachsFormCtrl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.attachsFormCtrl1.Language = null;
            this.attachsFormCtrl1.Location = new System.Drawing.Point(0, 0);
            this.attachsFormCtrl1.Name = "attachsFormCtrl1";
            this.attachsFormCtrl1.ShowHeaderPanel = true;
            this.attachsFormCtrl1.Size = new System.Drawing.Size(322, 157);
            this.attachsFormCtrl1.SkinName = null;
            this.attachsFormCtrl1.TabIndex = 0;
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 159);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(322, 32);
            this.panelControl1.TabIndex = 17;
            // 
            // btCancel
            // 
            this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.undo24x24;
            this.btCancel.Location = new System.Drawing.Point(247, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 32);
            this.btCancel.TabIndex = 0;
            this.btCancel.Text = "Annulla";
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click_1);
            // 
            // AttachListForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(322, 191);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.attachsFormCtrl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AttachListForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fattiuira Elettronica Pro - Visual. allegati";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AttachListForm_FormClosing);
            this.Shown += new System.EventHandler(this.AttachListForm_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private AttachsFormCtrl attachsFormCtrl1;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.SimpleButton btCancel;
    }
}
