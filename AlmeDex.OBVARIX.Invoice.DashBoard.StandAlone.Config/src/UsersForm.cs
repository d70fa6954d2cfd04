/*
 * Reads every user of the open company through MainDllUtl when the form is built and after each
 * save. The rows are kept in users in the same order as the list-box lines. Selecting a line loads
 * that user into the panel and locks the code, while Nuovo clears the panel for a new user. Salva
 * checks the code, writes through SetUser, reloads the list and reselects the saved user by code.
 * Closing the form unregisters its handle with MainDll.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config.Utilities
{
    /// <summary>
    /// Lists the users of the open stand-alone company (table FEPUSERS) and adds or changes one:
    /// code, description, password, no password needed, active. The company must have been opened
    /// first (OpenCompany or OpenCompanyCfg) on this thread.
    /// </summary>
    public class UsersForm : XtraForm
    {
        /// <summary>
        /// Index i here and line i of lbUsers are the same user; FillList rebuilds both together.
        /// </summary>
        private List<DBTableObj> users = new List<DBTableObj>();
        /// <summary>
        /// True while the panel holds a new user; only then is the code checked against the
        /// existing ones.
        /// </summary>
        private bool isNew = true;

        private ListBoxControl lbUsers;
        private PanelControl panelUser;
        private LabelControl lCodice;
        private TextEdit edCodice;
        private LabelControl lDescrizione;
        private TextEdit edDescrizione;
        private LabelControl lPwd;
        private TextEdit edPwd;
        private CheckEdit chkPwdNull;
        private CheckEdit chkAttivo;
        private SimpleButton btNuovo;
        private SimpleButton btSalva;
        private SimpleButton btChiudi;

        public UsersForm()
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);
            InitializeComponent();

            if (MainDllUtl.dataModule == null)
            {
                // The constructor returns before FillList, so the list stays empty. btChiudi sits
                // in this panel too, so the form can only be closed from its window frame.
                panelUser.Enabled = false;
                WinControl.DPErrorMessage("Nessuna ditta aperta: aprire prima una ditta.", "Fattura Elettronica Pro");
                return;
            }
            FillList();
            NewUser();
        }

        private void FillList()
        {
            users.Clear();
            lbUsers.Items.Clear();
            CDataCursor cursor = MainDllUtl.GetAllUsers();
            // Reading stops at the end of the cursor or at the first null row.
            while (!cursor.Eof)
            {
                DBTableObj row = cursor.GetCurrentItem();
                if (row == null)
                    break;
                users.Add(row);
                lbUsers.Items.Add(row.GetFieldValue("CODICE", false).ToString().Trim() + " - " + row.GetFieldValue("DESCRIZIONE", false).ToString().Trim());
                cursor.MoveNext();
            }
        }

        private void NewUser()
        {
            isNew = true;
            lbUsers.ClearSelected();
            edCodice.ReadOnly = false;
            edCodice.Text = "";
            edDescrizione.Text = "";
            edPwd.Text = "";
            chkPwdNull.Checked = false;
            chkAttivo.Checked = true;
            edCodice.Focus();
        }

        private void lbUsers_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lbUsers.SelectedIndex < 0)
                return;
            DBTableObj row = users[lbUsers.SelectedIndex];
            isNew = false;
            // The code is the key: SetUser changes the other fields of the user with that code.
            edCodice.ReadOnly = true;
            edCodice.Text = row.GetFieldValue("CODICE", false).ToString().Trim();
            edDescrizione.Text = row.GetFieldValue("DESCRIZIONE", false).ToString().Trim();
            edPwd.Text = row.GetFieldValue("SPPPWD", false).ToString().Trim();
            // Flags are stored as S or N; only an exact S, after trimming, checks the box.
            chkPwdNull.Checked = row.GetFieldValue("PWDNULL", false).ToString().Trim().Equals("S");
            chkAttivo.Checked = row.GetFieldValue("STATO", false).ToString().Trim().Equals("S");
        }

        private void btNuovo_Click(object sender, EventArgs e)
        {
            NewUser();
        }

        private void btSalva_Click(object sender, EventArgs e)
        {
            // The code is upper-cased before every check and the save, so mario is stored as
            // MARIO.
            string codice = edCodice.Text.Trim().ToUpper();
            if (codice.Length == 0)
            {
                WinControl.DPErrorMessage("Il codice utente è obbligatorio.", "Fattura Elettronica Pro");
                return;
            }
            // The comparison is exact against each stored trimmed code, so a typed mario matches a
            // stored MARIO but not a stored Mario.
            if (isNew && users.Exists(u => u.GetFieldValue("CODICE", false).ToString().Trim().Equals(codice)))
            {
                WinControl.DPErrorMessage("Esiste già un utente con codice " + codice + ".", "Fattura Elettronica Pro");
                return;
            }
            // The password goes through untrimmed, unlike the other text fields, and the check
            // boxes become S or N. For an existing user the code box is read-only, so the same
            // code is written back.
            if (!MainDllUtl.SetUser(codice, edDescrizione.Text.Trim(), edPwd.Text, chkAttivo.Checked ? "S" : "N", chkPwdNull.Checked ? "S" : "N"))
            {
                WinControl.DPErrorMessage("Impossibile salvare l'utente " + codice + ".", "Fattura Elettronica Pro");
                return;
            }
            FillList();
            // Selecting the saved user runs the selection handler, which puts the panel in edit
            // mode with the stored values.
            lbUsers.SelectedIndex = users.FindIndex(u => u.GetFieldValue("CODICE", false).ToString().Trim().Equals(codice));
        }

        private void btChiudi_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void UsersForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            MainDll.CloseWindowsForm(this.Handle);
        }

        private void InitializeComponent()
        {
            this.lbUsers = new DevExpress.XtraEditors.ListBoxControl();
            this.panelUser = new DevExpress.XtraEditors.PanelControl();
            this.lCodice = new DevExpress.XtraEditors.LabelControl();
            this.edCodice = new DevExpress.XtraEditors.TextEdit();
            this.lDescrizione = new DevExpress.XtraEditors.LabelControl();
            this.edDescrizione = new DevExpress.XtraEditors.TextEdit();
            this.lPwd = new DevExpress.XtraEditors.LabelControl();
            this.edPwd = new DevExpress.XtraEditors.TextEdit();
            this.chkPwdNull = new DevExpress.XtraEditors.CheckEdit();
            this.chkAttivo = new DevExpress.XtraEditors.CheckEdit();
            this.btNuovo = new DevExpress.XtraEditors.SimpleButton();
            this.btSalva = new DevExpress.XtraEditors.SimpleButton();
            this.btChiudi = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.panelUser)).BeginInit();
            this.panelUser.SuspendLayout();
            this.SuspendLayout();
            // 
            // lbUsers
            // 
            this.lbUsers.Dock = System.Windows.Forms.DockStyle.Left;
            this.lbUsers.Name = "lbUsers";
            this.lbUsers.Size = new System.Drawing.Size(220, 220);
            this.lbUsers.TabIndex = 0;
            this.lbUsers.SelectedIndexChanged += new System.EventHandler(this.lbUsers_SelectedIndexChanged);
            // 
            // panelUser
            // 
            this.panelUser.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelUser.Controls.Add(this.lCodice);
            this.panelUser.Controls.Add(this.edCodice);
            this.panelUser.Controls.Add(this.lDescrizione);
            this.panelUser.Controls.Add(this.edDescrizione);
            this.panelUser.Controls.Add(this.lPwd);
            this.panelUser.Controls.Add(this.edPwd);
            this.panelUser.Controls.Add(this.chkPwdNull);
            this.panelUser.Controls.Add(this.chkAttivo);
            this.panelUser.Controls.Add(this.btNuovo);
            this.panelUser.Controls.Add(this.btSalva);
            this.panelUser.Controls.Add(this.btChiudi);
            this.panelUser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelUser.Name = "panelUser";
            this.panelUser.TabIndex = 1;
            // 
            // lCodice
            // 
            this.lCodice.Location = new System.Drawing.Point(12, 15);
            this.lCodice.Name = "lCodice";
            this.lCodice.Text = "Codice";
            // 
            // edCodice
            // 
            this.edCodice.Location = new System.Drawing.Point(100, 12);
            this.edCodice.Name = "edCodice";
            this.edCodice.Properties.MaxLength = 20;
            this.edCodice.Size = new System.Drawing.Size(150, 20);
            this.edCodice.TabIndex = 0;
            // 
            // lDescrizione
            // 
            this.lDescrizione.Location = new System.Drawing.Point(12, 41);
            this.lDescrizione.Name = "lDescrizione";
            this.lDescrizione.Text = "Descrizione";
            // 
            // edDescrizione
            // 
            this.edDescrizione.Location = new System.Drawing.Point(100, 38);
            this.edDescrizione.Name = "edDescrizione";
            this.edDescrizione.Properties.MaxLength = 80;
            this.edDescrizione.Size = new System.Drawing.Size(250, 20);
            this.edDescrizione.TabIndex = 1;
            // 
            // lPwd
            // 
            this.lPwd.Location = new System.Drawing.Point(12, 67);
            this.lPwd.Name = "lPwd";
            this.lPwd.Text = "Password";
            // 
            // edPwd
            // 
            this.edPwd.Location = new System.Drawing.Point(100, 64);
            this.edPwd.Name = "edPwd";
            this.edPwd.Properties.UseSystemPasswordChar = true;
            this.edPwd.Size = new System.Drawing.Size(150, 20);
            this.edPwd.TabIndex = 2;
            // 
            // chkPwdNull
            // 
            this.chkPwdNull.Location = new System.Drawing.Point(100, 90);
            this.chkPwdNull.Name = "chkPwdNull";
            this.chkPwdNull.Properties.Caption = "Nessuna password richiesta";
            this.chkPwdNull.Size = new System.Drawing.Size(250, 19);
            this.chkPwdNull.TabIndex = 3;
            // 
            // chkAttivo
            // 
            this.chkAttivo.Location = new System.Drawing.Point(100, 115);
            this.chkAttivo.Name = "chkAttivo";
            this.chkAttivo.Properties.Caption = "Attivo";
            this.chkAttivo.Size = new System.Drawing.Size(250, 19);
            this.chkAttivo.TabIndex = 4;
            // 
            // btNuovo
            // 
            this.btNuovo.Location = new System.Drawing.Point(100, 160);
            this.btNuovo.Name = "btNuovo";
            this.btNuovo.Size = new System.Drawing.Size(75, 23);
            this.btNuovo.TabIndex = 5;
            this.btNuovo.Text = "Nuovo";
            this.btNuovo.Click += new System.EventHandler(this.btNuovo_Click);
            // 
            // btSalva
            // 
            this.btSalva.Location = new System.Drawing.Point(181, 160);
            this.btSalva.Name = "btSalva";
            this.btSalva.Size = new System.Drawing.Size(75, 23);
            this.btSalva.TabIndex = 6;
            this.btSalva.Text = "Salva";
            this.btSalva.Click += new System.EventHandler(this.btSalva_Click);
            // 
            // btChiudi
            // 
            this.btChiudi.Location = new System.Drawing.Point(262, 160);
            this.btChiudi.Name = "btChiudi";
            this.btChiudi.Size = new System.Drawing.Size(75, 23);
            this.btChiudi.TabIndex = 7;
            this.btChiudi.Text = "Chiudi";
            this.btChiudi.Click += new System.EventHandler(this.btChiudi_Click);
            // 
            // UsersForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(590, 220);
            this.Controls.Add(this.panelUser);
            this.Controls.Add(this.lbUsers);
            this.Name = "UsersForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fattura Elettronica Pro - Utenti";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.UsersForm_FormClosed);
            ((System.ComponentModel.ISupportInitialize)(this.panelUser)).EndInit();
            this.panelUser.ResumeLayout(false);
            this.panelUser.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
