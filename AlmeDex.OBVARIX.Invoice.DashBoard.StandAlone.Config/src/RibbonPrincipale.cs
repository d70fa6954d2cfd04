/*
 * Loads the company list once when the form is built and shows one list-box line per company. One
 * entry at a time is edited in the side panel, and editIndex links the panel to a list position.
 * Saving checks the panel, changes the in-memory list, writes the whole file, refills the list box
 * and reselects the entry. Deleting removes the entry, writes the file and clears the panel.
 * ShowCfgForm sets the encryption key before it builds this form, so the read in the constructor
 * uses that key.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config.Utilities
{
    /// <summary>
    /// Edits the stand-alone company list (DitteCfg): add, change or delete a company with its code,
    /// name, VAT number, fiscal code and connection string. A stand-alone company connects through
    /// ODBC (ApriDitta builds CONTYPE odbc): for a SQLite database file the connection string is the
    /// SQLite ODBC driver's, built here from the chosen file.
    /// </summary>
    public class RibbonPrincipale : RibbonForm
    {
        /// <summary>The company list, in the dashboard's data folder (%ProgramData%\AlmeDexOBVARIX\DPDashBoard).</summary>
        public static readonly string DitteCfgFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlmeDexOBVARIX", "DPDashBoard", "DitteCfg.xml");

        /// <summary>
        /// Reads the company list: an empty list when there is no file yet, null (after an error
        /// message) when the file cannot be read, for example with another KEY2.
        /// </summary>
        public static DitteCfg ReadDitteCfg()
        {
            if (!File.Exists(DitteCfgFile))
                return new DitteCfg();
            // The new DitteCfg is only used to call Deserialize; the list kept is the one
            // Deserialize returns, which is checked for null below.
            DitteCfg ditte = new DitteCfg().Deserialize(DitteCfgFile);
            if (ditte == null)
                WinControl.DPErrorMessage("Impossibile leggere l'elenco delle ditte (" + DitteCfgFile + ").", "Fattura Elettronica Pro");
            return ditte;
        }

        private DitteCfg ditte;
        // The position in the list of the company being edited; -1 for a new one.
        private int editIndex = -1;

        private IContainer components;
        private RibbonControl ribbonControl1;
        private RibbonPage rpDitte;
        private RibbonPageGroup rpgDitte;
        private BarButtonItem btNuova;
        private BarButtonItem btSalva;
        private BarButtonItem btElimina;
        private ListBoxControl lbDitte;
        private PanelControl panelDitta;
        private LabelControl lCodice;
        private TextEdit edCodice;
        private LabelControl lRagSoc;
        private TextEdit edRagSoc;
        private LabelControl lPIVA;
        private TextEdit edPIVA;
        private LabelControl lCodFisc;
        private TextEdit edCodFisc;
        private LabelControl lConnStr;
        private ButtonEdit edConnStr;
        private XtraOpenFileDialog dlgDatabase;

        public RibbonPrincipale()
        {
            // The default font is set before InitializeComponent so every control built there
            // takes it; the setting is process-wide and also applies to forms created later.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25F);
            InitializeComponent();

            ditte = ReadDitteCfg();
            if (ditte == null)
            {
                // Saving now would overwrite the unreadable list, so only viewing is left.
                ditte = new DitteCfg();
                btNuova.Enabled = false;
                btSalva.Enabled = false;
                btElimina.Enabled = false;
            }
            // The list is filled before NewCompany so the panel starts empty, with nothing
            // selected and editIndex at -1.
            FillList();
            NewCompany();
        }

        private void FillList()
        {
            lbDitte.Items.Clear();
            // List-box positions match CompanyItems indexes one to one, and the selection handler,
            // Save and Delete all rely on this, so entries must not be sorted or filtered here.
            foreach (CompanyItem item in ditte.CompanyItems)
                lbDitte.Items.Add(item.Codice + " - " + item.RagSoc);
        }

        private void NewCompany()
        {
            editIndex = -1;
            // Clearing the selection leaves the panel as it is, because the selection handler
            // returns early for index -1.
            lbDitte.ClearSelected();
            edCodice.Text = "";
            edRagSoc.Text = "";
            edPIVA.Text = "";
            edCodFisc.Text = "";
            edConnStr.Text = "";
            edCodice.Focus();
        }

        private bool SaveDitteCfg()
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(DitteCfgFile));
                ditte.Serialize(DitteCfgFile);
                return true;
            }
            catch (Exception ex)
            {
                WinControl.DPErrorMessage("Impossibile salvare l'elenco delle ditte: " + ex.Message, "Fattura Elettronica Pro");
                return false;
            }
            finally
            {
                // Serialize leaves the items passing their stored (encrypted) text through when it throws.
                foreach (CompanyItem item in ditte.CompanyItems)
                    item.SetCrypt(false);
            }
        }

        private void lbDitte_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index -1 comes from a cleared selection and must not overwrite a new entry being
            // typed.
            if (lbDitte.SelectedIndex < 0)
                return;
            editIndex = lbDitte.SelectedIndex;
            CompanyItem item = ditte.CompanyItems[editIndex];
            edCodice.Text = item.Codice;
            edRagSoc.Text = item.RagSoc;
            edPIVA.Text = item.PIVA;
            edCodFisc.Text = item.CodFisc;
            edConnStr.Text = item.ConnStr;
        }

        private void btNuova_ItemClick(object sender, ItemClickEventArgs e)
        {
            NewCompany();
        }

        private void btSalva_ItemClick(object sender, ItemClickEventArgs e)
        {
            string codice = edCodice.Text.Trim();
            // The code, name and connection string are required after trimming; the VAT number and
            // fiscal code may be empty.
            if (codice.Length == 0 || edRagSoc.Text.Trim().Length == 0 || edConnStr.Text.Trim().Length == 0)
            {
                WinControl.DPErrorMessage("Codice, ragione sociale e stringa di connessione sono obbligatori.", "Fattura Elettronica Pro");
                return;
            }
            for (int i = 0; i < ditte.CompanyItems.Count; i++)
            {
                // The code must be unique, ignoring case and surrounding spaces, and the entry
                // being edited is skipped so re-saving it keeps its own code: with A01 stored, a
                // new a01 is refused, while editing A01 itself passes.
                if (i != editIndex && ditte.CompanyItems[i].Codice.Trim().Equals(codice, StringComparison.OrdinalIgnoreCase))
                {
                    WinControl.DPErrorMessage("Esiste già una ditta con codice " + codice + ".", "Fattura Elettronica Pro");
                    return;
                }
            }

            if (editIndex < 0)
            {
                // The constructor takes the connection string third, before the VAT number and
                // fiscal code, which differs from the panel order.
                ditte.CompanyItems.Add(new CompanyItem(codice, edRagSoc.Text.Trim(), edConnStr.Text.Trim(), edPIVA.Text.Trim(), edCodFisc.Text.Trim()));
                // editIndex now points at the new entry, so a second Save changes it instead of
                // adding a copy.
                editIndex = ditte.CompanyItems.Count - 1;
            }
            else
            {
                CompanyItem item = ditte.CompanyItems[editIndex];
                item.Codice = codice;
                item.RagSoc = edRagSoc.Text.Trim();
                item.PIVA = edPIVA.Text.Trim();
                item.CodFisc = edCodFisc.Text.Trim();
                item.ConnStr = edConnStr.Text.Trim();
            }

            // FillList clears the list box, so the position is kept first. Selecting it again runs
            // the selection handler, which reloads the panel from the item. The in-memory change
            // stays even when the write fails.
            int saved = editIndex;
            SaveDitteCfg();
            FillList();
            lbDitte.SelectedIndex = saved;
        }

        private void btElimina_ItemClick(object sender, ItemClickEventArgs e)
        {
            // A new, unsaved entry has nothing to delete.
            if (editIndex < 0)
                return;
            if (WinControl.DPAskMessage("Eliminare la ditta " + ditte.CompanyItems[editIndex].Codice + " dall'elenco?", "Fattura Elettronica Pro") != DialogResult.Yes)
                return;
            // Entries after the removed one shift down by one, so NewCompany resets editIndex to
            // -1 instead of keeping a stale position.
            ditte.CompanyItems.RemoveAt(editIndex);
            SaveDitteCfg();
            FillList();
            NewCompany();
        }

        private void edConnStr_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            // A new file name may be given too: the SQLite driver creates the database, and the
            // configuration (OpenCompanyCfg) creates its tables.
            if (dlgDatabase.ShowDialog(this) == DialogResult.OK)
                edConnStr.Text = "Driver=SQLite3;Database=" + dlgDatabase.FileName + ";";
        }

        private void RibbonPrincipale_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Pairs with SetOpenedWindowsForm in ShowCfgForm.
            MainDll.CloseWindowsForm(this.Handle);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Controls dock in reverse order of addition, so the ribbon takes the top, the list the
        /// left side, and the panel fills the rest.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ribbonControl1 = new DevExpress.XtraBars.Ribbon.RibbonControl();
            this.btNuova = new DevExpress.XtraBars.BarButtonItem();
            this.btSalva = new DevExpress.XtraBars.BarButtonItem();
            this.btElimina = new DevExpress.XtraBars.BarButtonItem();
            this.rpDitte = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.rpgDitte = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.lbDitte = new DevExpress.XtraEditors.ListBoxControl();
            this.panelDitta = new DevExpress.XtraEditors.PanelControl();
            this.lCodice = new DevExpress.XtraEditors.LabelControl();
            this.edCodice = new DevExpress.XtraEditors.TextEdit();
            this.lRagSoc = new DevExpress.XtraEditors.LabelControl();
            this.edRagSoc = new DevExpress.XtraEditors.TextEdit();
            this.lPIVA = new DevExpress.XtraEditors.LabelControl();
            this.edPIVA = new DevExpress.XtraEditors.TextEdit();
            this.lCodFisc = new DevExpress.XtraEditors.LabelControl();
            this.edCodFisc = new DevExpress.XtraEditors.TextEdit();
            this.lConnStr = new DevExpress.XtraEditors.LabelControl();
            this.edConnStr = new DevExpress.XtraEditors.ButtonEdit();
            this.dlgDatabase = new DevExpress.XtraEditors.XtraOpenFileDialog(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelDitta)).BeginInit();
            this.panelDitta.SuspendLayout();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.btNuova,
            this.btSalva,
            this.btElimina});
            this.ribbonControl1.Name = "ribbonControl1";
            this.ribbonControl1.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.rpDitte});
            // 
            // btNuova
            // 
            this.btNuova.Caption = "Nuova ditta";
            this.btNuova.Name = "btNuova";
            this.btNuova.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btNuova.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btNuova_ItemClick);
            // 
            // btSalva
            // 
            this.btSalva.Caption = "Salva";
            this.btSalva.Name = "btSalva";
            this.btSalva.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btSalva.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btSalva_ItemClick);
            // 
            // btElimina
            // 
            this.btElimina.Caption = "Elimina";
            this.btElimina.Name = "btElimina";
            this.btElimina.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btElimina.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btElimina_ItemClick);
            // 
            // rpDitte
            // 
            this.rpDitte.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.rpgDitte});
            this.rpDitte.Name = "rpDitte";
            this.rpDitte.Text = "Ditte";
            // 
            // rpgDitte
            // 
            this.rpgDitte.ItemLinks.Add(this.btNuova);
            this.rpgDitte.ItemLinks.Add(this.btSalva);
            this.rpgDitte.ItemLinks.Add(this.btElimina);
            this.rpgDitte.Name = "rpgDitte";
            this.rpgDitte.Text = "Elenco ditte";
            // 
            // lbDitte
            // 
            this.lbDitte.Dock = System.Windows.Forms.DockStyle.Left;
            this.lbDitte.Name = "lbDitte";
            this.lbDitte.Size = new System.Drawing.Size(220, 240);
            this.lbDitte.TabIndex = 1;
            this.lbDitte.SelectedIndexChanged += new System.EventHandler(this.lbDitte_SelectedIndexChanged);
            // 
            // panelDitta
            // 
            this.panelDitta.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelDitta.Controls.Add(this.lCodice);
            this.panelDitta.Controls.Add(this.edCodice);
            this.panelDitta.Controls.Add(this.lRagSoc);
            this.panelDitta.Controls.Add(this.edRagSoc);
            this.panelDitta.Controls.Add(this.lPIVA);
            this.panelDitta.Controls.Add(this.edPIVA);
            this.panelDitta.Controls.Add(this.lCodFisc);
            this.panelDitta.Controls.Add(this.edCodFisc);
            this.panelDitta.Controls.Add(this.lConnStr);
            this.panelDitta.Controls.Add(this.edConnStr);
            this.panelDitta.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelDitta.Name = "panelDitta";
            this.panelDitta.TabIndex = 2;
            // 
            // lCodice
            // 
            this.lCodice.Location = new System.Drawing.Point(12, 15);
            this.lCodice.Name = "lCodice";
            this.lCodice.Text = "Codice";
            // 
            // edCodice
            // 
            this.edCodice.Location = new System.Drawing.Point(140, 12);
            this.edCodice.Name = "edCodice";
            this.edCodice.Size = new System.Drawing.Size(100, 20);
            this.edCodice.TabIndex = 0;
            // 
            // lRagSoc
            // 
            this.lRagSoc.Location = new System.Drawing.Point(12, 41);
            this.lRagSoc.Name = "lRagSoc";
            this.lRagSoc.Text = "Ragione sociale";
            // 
            // edRagSoc
            // 
            this.edRagSoc.Location = new System.Drawing.Point(140, 38);
            this.edRagSoc.Name = "edRagSoc";
            this.edRagSoc.Size = new System.Drawing.Size(300, 20);
            this.edRagSoc.TabIndex = 1;
            // 
            // lPIVA
            // 
            this.lPIVA.Location = new System.Drawing.Point(12, 67);
            this.lPIVA.Name = "lPIVA";
            this.lPIVA.Text = "Partita IVA";
            // 
            // edPIVA
            // 
            this.edPIVA.Location = new System.Drawing.Point(140, 64);
            this.edPIVA.Name = "edPIVA";
            this.edPIVA.Size = new System.Drawing.Size(150, 20);
            this.edPIVA.TabIndex = 2;
            // 
            // lCodFisc
            // 
            this.lCodFisc.Location = new System.Drawing.Point(12, 93);
            this.lCodFisc.Name = "lCodFisc";
            this.lCodFisc.Text = "Codice fiscale";
            // 
            // edCodFisc
            // 
            this.edCodFisc.Location = new System.Drawing.Point(140, 90);
            this.edCodFisc.Name = "edCodFisc";
            this.edCodFisc.Size = new System.Drawing.Size(150, 20);
            this.edCodFisc.TabIndex = 3;
            // 
            // lConnStr
            // 
            this.lConnStr.Location = new System.Drawing.Point(12, 119);
            this.lConnStr.Name = "lConnStr";
            this.lConnStr.Text = "Stringa di connessione";
            // 
            // edConnStr
            // 
            this.edConnStr.Location = new System.Drawing.Point(140, 116);
            this.edConnStr.Name = "edConnStr";
            this.edConnStr.Properties.Buttons.Add(new DevExpress.XtraEditors.Controls.EditorButton());
            this.edConnStr.Size = new System.Drawing.Size(300, 20);
            this.edConnStr.TabIndex = 4;
            this.edConnStr.ToolTip = "Il pulsante sceglie il file di una base dati SQLite";
            this.edConnStr.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.edConnStr_ButtonClick);
            // 
            // dlgDatabase
            // 
            this.dlgDatabase.CheckFileExists = false;
            this.dlgDatabase.Filter = "Base dati SQLite (*.db3;*.db;*.sqlite)|*.db3;*.db;*.sqlite|Tutti i file (*.*)|*.*";
            this.dlgDatabase.Title = "Base dati SQLite della ditta";
            // 
            // RibbonPrincipale
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(680, 360);
            this.Controls.Add(this.panelDitta);
            this.Controls.Add(this.lbDitte);
            this.Controls.Add(this.ribbonControl1);
            this.Name = "RibbonPrincipale";
            this.Ribbon = this.ribbonControl1;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fattura Elettronica Pro - Configurazione ditte";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.RibbonPrincipale_FormClosed);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelDitta)).EndInit();
            this.panelDitta.ResumeLayout(false);
            this.panelDitta.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
