/*
 * Fills a list with one "code - name" line per configured company in list order, so a list index
 * is also an index into CompanyItems, and preselects the first entry. The OK handler maps the
 * selection back to its CompanyItem, normalises the user code, stores everything in results and
 * then sets DialogResult itself. Cancel closes the dialog through its button's DialogResult.
 * Closing removes the window handle from MainDll.openForm.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config.Utilities
{
    /// <summary>
    /// The stand-alone login: a company of the list kept by RibbonPrincipale, a user and a password.
    /// On OK, results holds them for DPStdnAlnCfg.ApriDitta, which opens the company and checks the
    /// user.
    /// </summary>
    public class ApriDittaForm : XtraForm
    {
        public class ApriDittaResults
        {
            public CompanyItem company;
            public string user = "";
            public string spppwd = "";
        }

        public ApriDittaResults results = new ApriDittaResults();
        private DitteCfg ditte;

        private LabelControl lDitta;
        private ListBoxControl lbDitte;
        private LabelControl lUser;
        private TextEdit edUser;
        private LabelControl lPwd;
        private TextEdit edPwd;
        private SimpleButton btOK;
        private SimpleButton btCancel;

        public ApriDittaForm()
        {
            // Sets the DevExpress default font for the whole application, before
            // InitializeComponent creates the controls.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);
            InitializeComponent();

            // An unreadable list has already been reported; the dialog then offers no company.
            ditte = RibbonPrincipale.ReadDitteCfg() ?? new DitteCfg();
            foreach (CompanyItem item in ditte.CompanyItems)
                lbDitte.Items.Add(item.Codice + " - " + item.RagSoc);
            if (lbDitte.Items.Count > 0)
                lbDitte.SelectedIndex = 0;
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            // -1 means no company is selected, as happens when the list is empty; returning keeps
            // the dialog open because btOK has no DialogResult of its own.
            if (lbDitte.SelectedIndex < 0)
            {
                WinControl.DPErrorMessage("Selezionare una ditta.", "Fattura Elettronica Pro");
                return;
            }
            results.company = ditte.CompanyItems[lbDitte.SelectedIndex];
            // User codes are kept in upper case (MainDllUtl.SetUser).
            results.user = edUser.Text.Trim().ToUpper();
            // The password is kept exactly as typed, with no trimming or case change.
            results.spppwd = edPwd.Text;
            // Assigning DialogResult closes the modal dialog.
            DialogResult = DialogResult.OK;
        }

        private void ApriDittaForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // DPStdnAlnCfg registers the dialog and disposes it itself after reading results, so
            // here the handle only leaves the list of open windows.
            if (MainDll.openForm != null)
                MainDll.openForm.Remove(Handle);
        }

        private void InitializeComponent()
        {
            this.lDitta = new DevExpress.XtraEditors.LabelControl();
            this.lbDitte = new DevExpress.XtraEditors.ListBoxControl();
            this.lUser = new DevExpress.XtraEditors.LabelControl();
            this.edUser = new DevExpress.XtraEditors.TextEdit();
            this.lPwd = new DevExpress.XtraEditors.LabelControl();
            this.edPwd = new DevExpress.XtraEditors.TextEdit();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            this.SuspendLayout();
            // 
            // lDitta
            // 
            this.lDitta.Location = new System.Drawing.Point(12, 12);
            this.lDitta.Name = "lDitta";
            this.lDitta.Text = "Ditta";
            // 
            // lbDitte
            // 
            this.lbDitte.Location = new System.Drawing.Point(12, 30);
            this.lbDitte.Name = "lbDitte";
            this.lbDitte.Size = new System.Drawing.Size(336, 121);
            this.lbDitte.TabIndex = 0;
            // 
            // lUser
            // 
            this.lUser.Location = new System.Drawing.Point(12, 166);
            this.lUser.Name = "lUser";
            this.lUser.Text = "Utente";
            // 
            // edUser
            // 
            this.edUser.Location = new System.Drawing.Point(100, 163);
            this.edUser.Name = "edUser";
            this.edUser.Properties.MaxLength = 20;
            this.edUser.Size = new System.Drawing.Size(248, 20);
            this.edUser.TabIndex = 1;
            // 
            // lPwd
            // 
            this.lPwd.Location = new System.Drawing.Point(12, 192);
            this.lPwd.Name = "lPwd";
            this.lPwd.Text = "Password";
            // 
            // edPwd
            // 
            this.edPwd.Location = new System.Drawing.Point(100, 189);
            this.edPwd.Name = "edPwd";
            this.edPwd.Properties.UseSystemPasswordChar = true;
            this.edPwd.Size = new System.Drawing.Size(248, 20);
            this.edPwd.TabIndex = 2;
            // 
            // btOK
            // 
            this.btOK.Location = new System.Drawing.Point(192, 224);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(75, 23);
            this.btOK.TabIndex = 3;
            this.btOK.Text = "OK";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Location = new System.Drawing.Point(273, 224);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 4;
            this.btCancel.Text = "Annulla";
            // 
            // ApriDittaForm
            // 
            this.AcceptButton = this.btOK;
            this.CancelButton = this.btCancel;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(360, 259);
            this.Controls.Add(this.lDitta);
            this.Controls.Add(this.lbDitte);
            this.Controls.Add(this.lUser);
            this.Controls.Add(this.edUser);
            this.Controls.Add(this.lPwd);
            this.Controls.Add(this.edPwd);
            this.Controls.Add(this.btOK);
            this.Controls.Add(this.btCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ApriDittaForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fattura Elettronica Pro - Apertura ditta";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ApriDittaForm_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
