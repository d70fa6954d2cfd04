/*
 * Shows a list of documents and lets the user choose one. The caller fills the public dictionary,
 * and the Load handler copies each entry into a ListView row, keeping the dictionary key in the
 * row's Tag. The OK button is enabled only while exactly one row is selected. Confirming copies
 * that row's key into ItemKeyRetVal, and cancelling resets it to -1. Double-click, Enter and the
 * Conferma button all go through the same OK handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>One document offered by InvoiceListForm.</summary>
    public class InvoiceListElement
    {
        public string numfat = "";
        /// <summary>Shown as given (dd/MM/yyyy).</summary>
        public string datafat = "";
        /// <summary>Document type (TD01, ...).</summary>
        public string tipo = "";
        /// <summary>Register: "A" purchases, "V" sales.</summary>
        public string acq_ven = "";
    }

    /// <summary>
    /// Lets the user pick one document of a list: the caller fills InvoiceListElements before ShowDialog and, on
    /// DialogResult.OK, reads the key of the chosen one in ItemKeyRetVal (-1 when none was chosen).
    /// </summary>
    public class InvoiceListForm : XtraForm
    {
        /// <summary>
        /// Must be filled before the form loads, because the rows are built only in the Load
        /// handler. Rows appear in the dictionary's enumeration order.
        /// </summary>
        public Dictionary<int, InvoiceListElement> InvoiceListElements = new Dictionary<int, InvoiceListElement>();
        /// <summary>
        /// Stays -1 unless a row is confirmed, including when the dialog is closed from the title
        /// bar.
        /// </summary>
        public int ItemKeyRetVal = -1;

        private IContainer components;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private LabelControl lPrompt;
        private ListView lvInvoices;
        private ColumnHeader colNumFat;
        private ColumnHeader colDataFat;
        private ColumnHeader colTipo;
        private ColumnHeader colRegistro;
        private PanelControl panelControl1;
        private SimpleButton btOK;
        private SimpleButton btCancel;

        public InvoiceListForm()
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
            InitializeComponent();
        }

        private void InvoiceListForm_Load(object sender, EventArgs e)
        {
            lvInvoices.Items.Clear();
            foreach (KeyValuePair<int, InvoiceListElement> element in InvoiceListElements)
            {
                ListViewItem item = new ListViewItem(new string[] {
                    element.Value.numfat, element.Value.datafat, element.Value.tipo,
                    element.Value.acq_ven == "A" ? "Acquisti" : element.Value.acq_ven == "V" ? "Vendite" : element.Value.acq_ven });
                item.Tag = element.Key;
                lvInvoices.Items.Add(item);
            }
            // The first row is preselected, so a single Enter confirms it. With an empty
            // dictionary, OK stays disabled.
            if (lvInvoices.Items.Count > 0)
                lvInvoices.Items[0].Selected = true;
            btOK.Enabled = lvInvoices.SelectedItems.Count == 1;
        }

        private void lvInvoices_SelectedIndexChanged(object sender, EventArgs e)
        {
            btOK.Enabled = lvInvoices.SelectedItems.Count == 1;
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            // The guard is needed because double-click and the Enter key (AcceptButton) reach this
            // handler even when no single row is selected.
            if (lvInvoices.SelectedItems.Count != 1)
                return;
            // The Tag holds the boxed dictionary key set in the Load handler.
            ItemKeyRetVal = (int)lvInvoices.SelectedItems[0].Tag;
            // Setting DialogResult closes the modal dialog and returns OK to the caller's
            // ShowDialog.
            DialogResult = DialogResult.OK;
        }

        private void btCancel_Click(object sender, EventArgs e)
        {
            ItemKeyRetVal = -1;
            DialogResult = DialogResult.Cancel;
        }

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
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.lPrompt = new DevExpress.XtraEditors.LabelControl();
            this.lvInvoices = new System.Windows.Forms.ListView();
            this.colNumFat = new System.Windows.Forms.ColumnHeader();
            this.colDataFat = new System.Windows.Forms.ColumnHeader();
            this.colTipo = new System.Windows.Forms.ColumnHeader();
            this.colRegistro = new System.Windows.Forms.ColumnHeader();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lPrompt
            // 
            this.lPrompt.Dock = System.Windows.Forms.DockStyle.Top;
            this.lPrompt.Location = new System.Drawing.Point(0, 0);
            this.lPrompt.Name = "lPrompt";
            this.lPrompt.Padding = new System.Windows.Forms.Padding(6);
            this.lPrompt.Size = new System.Drawing.Size(440, 28);
            this.lPrompt.TabIndex = 0;
            this.lPrompt.Text = "Più documenti corrispondono alla registrazione: scegliere quello da visualizzare.";
            // 
            // lvInvoices
            // 
            this.lvInvoices.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colNumFat, this.colDataFat, this.colTipo, this.colRegistro });
            this.lvInvoices.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvInvoices.FullRowSelect = true;
            this.lvInvoices.HideSelection = false;
            this.lvInvoices.Location = new System.Drawing.Point(0, 28);
            this.lvInvoices.MultiSelect = false;
            this.lvInvoices.Name = "lvInvoices";
            this.lvInvoices.Size = new System.Drawing.Size(440, 200);
            this.lvInvoices.TabIndex = 1;
            this.lvInvoices.View = System.Windows.Forms.View.Details;
            this.lvInvoices.SelectedIndexChanged += new System.EventHandler(this.lvInvoices_SelectedIndexChanged);
            this.lvInvoices.DoubleClick += new System.EventHandler(this.btOK_Click);
            // 
            // colNumFat
            // 
            this.colNumFat.Text = "Numero";
            this.colNumFat.Width = 150;
            // 
            // colDataFat
            // 
            this.colDataFat.Text = "Data";
            this.colDataFat.Width = 100;
            // 
            // colTipo
            // 
            this.colTipo.Text = "Tipo";
            this.colTipo.Width = 70;
            // 
            // colRegistro
            // 
            this.colRegistro.Text = "Registro";
            this.colRegistro.Width = 100;
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 228);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(440, 32);
            this.panelControl1.TabIndex = 2;
            // 
            // btOK
            // 
            this.btOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.Location = new System.Drawing.Point(260, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(90, 32);
            this.btOK.TabIndex = 0;
            this.btOK.Text = "Conferma";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.Location = new System.Drawing.Point(350, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(90, 32);
            this.btCancel.TabIndex = 1;
            this.btCancel.Text = "Annulla";
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // InvoiceListForm
            // 
            this.AcceptButton = this.btOK;
            this.CancelButton = this.btCancel;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(440, 260);
            this.Controls.Add(this.lvInvoices);
            this.Controls.Add(this.lPrompt);
            this.Controls.Add(this.panelControl1);
            this.MinimizeBox = false;
            this.Name = "InvoiceListForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fattura Elettronica Pro - Selezione documento";
            this.Load += new System.EventHandler(this.InvoiceListForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
