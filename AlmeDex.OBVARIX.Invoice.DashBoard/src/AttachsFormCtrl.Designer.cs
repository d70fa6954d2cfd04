namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class AttachsFormCtrl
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
            this.components = new System.ComponentModel.Container();
            this.xtraSaveFileDialog1 = new DevExpress.XtraEditors.XtraSaveFileDialog(this.components);
            this.panelBase = new AlmeDex.OBVARIX.Invoice.DashBoard.MainPanel();
            this.panelAttachDetails = new DevExpress.XtraEditors.PanelControl();
            this.lDataFattAttach = new DevExpress.XtraEditors.LabelControl();
            this.lDel = new DevExpress.XtraEditors.LabelControl();
            this.lNumFattAttach = new DevExpress.XtraEditors.LabelControl();
            this.lInvoiceAttach = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.panelBase)).BeginInit();
            this.panelBase.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelAttachDetails)).BeginInit();
            this.panelAttachDetails.SuspendLayout();
            this.SuspendLayout();
            // 
            // xtraSaveFileDialog1
            // 
            this.xtraSaveFileDialog1.FileName = "xtraSaveFileDialog1";
            this.xtraSaveFileDialog1.Filter = "Tutti i file |*.*";
            this.xtraSaveFileDialog1.Title = "Salvataggio allegato fattura";
            // 
            // panelBase
            // 
            this.panelBase.Controls.Add(this.panelAttachDetails);
            this.panelBase.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelBase.Location = new System.Drawing.Point(0, 0);
            this.panelBase.Name = "panelBase";
            this.panelBase.Size = new System.Drawing.Size(506, 150);
            this.panelBase.TabIndex = 0;
            // 
            // panelAttachDetails
            // 
            this.panelAttachDetails.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelAttachDetails.Controls.Add(this.lDataFattAttach);
            this.panelAttachDetails.Controls.Add(this.lDel);
            this.panelAttachDetails.Controls.Add(this.lNumFattAttach);
            this.panelAttachDetails.Controls.Add(this.lInvoiceAttach);
            this.panelAttachDetails.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelAttachDetails.Location = new System.Drawing.Point(2, 2);
            this.panelAttachDetails.Name = "panelAttachDetails";
            this.panelAttachDetails.Size = new System.Drawing.Size(502, 27);
            this.panelAttachDetails.TabIndex = 1;
            // 
            // lDataFattAttach
            // 
            this.lDataFattAttach.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.lDataFattAttach.Appearance.Options.UseFont = true;
            this.lDataFattAttach.Location = new System.Drawing.Point(212, 6);
            this.lDataFattAttach.Name = "lDataFattAttach";
            this.lDataFattAttach.Size = new System.Drawing.Size(74, 13);
            this.lDataFattAttach.TabIndex = 3;
            this.lDataFattAttach.Text = "Data_fattura";
            // 
            // lDel
            // 
            this.lDel.Location = new System.Drawing.Point(192, 6);
            this.lDel.Name = "lDel";
            this.lDel.Size = new System.Drawing.Size(14, 13);
            this.lDel.TabIndex = 2;
            this.lDel.Text = "del";
            // 
            // lNumFattAttach
            // 
            this.lNumFattAttach.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.lNumFattAttach.Appearance.Options.UseFont = true;
            this.lNumFattAttach.Location = new System.Drawing.Point(112, 6);
            this.lNumFattAttach.Name = "lNumFattAttach";
            this.lNumFattAttach.Size = new System.Drawing.Size(74, 13);
            this.lNumFattAttach.TabIndex = 1;
            this.lNumFattAttach.Text = "Fattura_num";
            // 
            // lInvoiceAttach
            // 
            this.lInvoiceAttach.Location = new System.Drawing.Point(6, 6);
            this.lInvoiceAttach.Name = "lInvoiceAttach";
            this.lInvoiceAttach.Size = new System.Drawing.Size(100, 13);
            this.lInvoiceAttach.TabIndex = 0;
            this.lInvoiceAttach.Text = "Allegati della fattura ";
            // 
            // AttachsFormCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelBase);
            this.Name = "AttachsFormCtrl";
            this.Size = new System.Drawing.Size(506, 280);
            ((System.ComponentModel.ISupportInitialize)(this.panelBase)).EndInit();
            this.panelBase.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelAttachDetails)).EndInit();
            this.panelAttachDetails.ResumeLayout(false);
            this.panelAttachDetails.PerformLayout();
            this.ResumeLayout(false);
        }

        private MainPanel panelBase;
        private DevExpress.XtraEditors.PanelControl panelAttachDetails;
        private DevExpress.XtraEditors.LabelControl lDataFattAttach;
        private DevExpress.XtraEditors.LabelControl lDel;
        private DevExpress.XtraEditors.LabelControl lNumFattAttach;
        private DevExpress.XtraEditors.LabelControl lInvoiceAttach;
        private DevExpress.XtraEditors.XtraSaveFileDialog xtraSaveFileDialog1;
    }
}
