namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class ManualImportXmlForm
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ManualImportXmlForm));
            this.lFileType = new DevExpress.XtraEditors.LabelControl();
            this.cbXmlType = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lFileName = new DevExpress.XtraEditors.LabelControl();
            this.btXMLName = new DevExpress.XtraEditors.ButtonEdit();
            this.xtraOpenFileDialog1 = new DevExpress.XtraEditors.XtraOpenFileDialog();
            this.lInvoiceName = new DevExpress.XtraEditors.LabelControl();
            this.lInvoiceDate = new DevExpress.XtraEditors.LabelControl();
            this.edInvioceNum = new DevExpress.XtraEditors.TextEdit();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel();
            this.lReceivedDate = new DevExpress.XtraEditors.LabelControl();
            this.edReceivedDate = new DevExpress.XtraEditors.DateEdit();
            this.groupDatiFacoltativi = new DevExpress.XtraEditors.GroupControl();
            this.cbContabSN = new DevExpress.XtraEditors.CheckEdit();
            this.edRegIva = new DevExpress.XtraEditors.TextEdit();
            this.lRegIVA = new DevExpress.XtraEditors.LabelControl();
            this.edMovCoNum = new DevExpress.XtraEditors.TextEdit();
            this.lMovCoNum = new DevExpress.XtraEditors.LabelControl();
            this.edTesDocumNum = new DevExpress.XtraEditors.TextEdit();
            this.lSPPFields = new DevExpress.XtraEditors.LabelControl();
            this.separatorControl1 = new DevExpress.XtraEditors.SeparatorControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.edIdHUB = new DevExpress.XtraEditors.TextEdit();
            this.lIdHUB = new DevExpress.XtraEditors.LabelControl();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            this.lTipoDoc = new DevExpress.XtraEditors.LabelControl();
            this.edDocType = new DevExpress.XtraEditors.TextEdit();
            this.edInvoiceDate = new DevExpress.XtraEditors.DateEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.cbNumFatt = new DevExpress.XtraEditors.ComboBoxEdit();
            this.edFiscalId = new DevExpress.XtraEditors.TextEdit();
            this.lFiscalID = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.cbXmlType.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btXMLName.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edInvioceNum.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edReceivedDate.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edReceivedDate.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupDatiFacoltativi)).BeginInit();
            this.groupDatiFacoltativi.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbContabSN.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edRegIva.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMovCoNum.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edTesDocumNum.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.separatorControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edIdHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edDocType.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edInvoiceDate.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edInvoiceDate.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbNumFatt.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edFiscalId.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // lFileType
            // 
            this.lFileType.Location = new System.Drawing.Point(12, 29);
            this.lFileType.Name = "lFileType";
            this.lFileType.Size = new System.Drawing.Size(123, 13);
            this.lFileType.TabIndex = 0;
            this.lFileType.Text = "Tipo file XML da importare";
            // 
            // cbXmlType
            // 
            this.cbXmlType.Location = new System.Drawing.Point(250, 26);
            this.cbXmlType.Name = "cbXmlType";
            this.cbXmlType.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbXmlType.Properties.Items.AddRange(new object[] {
            "Fattura ricevuta",
            "Fattura emessa",
            "Notifica da SdI",
            "Ordine NSO",
            "Metadati ordine NSO"});
            this.cbXmlType.Size = new System.Drawing.Size(237, 20);
            this.cbXmlType.TabIndex = 0;
            this.cbXmlType.SelectedIndexChanged += new System.EventHandler(this.cbXmlType_SelectedIndexChanged);
            // 
            // lFileName
            // 
            this.lFileName.Location = new System.Drawing.Point(12, 62);
            this.lFileName.Name = "lFileName";
            this.lFileName.Size = new System.Drawing.Size(41, 13);
            this.lFileName.TabIndex = 2;
            this.lFileName.Text = "File XML ";
            // 
            // btXMLName
            // 
            this.btXMLName.Enabled = false;
            this.btXMLName.Location = new System.Drawing.Point(101, 55);
            this.btXMLName.Name = "btXMLName";
            this.btXMLName.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(),
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Right)});
            this.btXMLName.Size = new System.Drawing.Size(386, 20);
            this.btXMLName.TabIndex = 1;
            this.btXMLName.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btXMLName_ButtonClick);
            // 
            // xtraOpenFileDialog1
            // 
            this.xtraOpenFileDialog1.FileName = null;
            this.xtraOpenFileDialog1.Filter = "File XML|*.xml|Tutti i file|*.*";
            // 
            // lInvoiceName
            // 
            this.lInvoiceName.Location = new System.Drawing.Point(12, 120);
            this.lInvoiceName.Name = "lInvoiceName";
            this.lInvoiceName.Size = new System.Drawing.Size(74, 13);
            this.lInvoiceName.TabIndex = 4;
            this.lInvoiceName.Text = "Numero fattura";
            // 
            // lInvoiceDate
            // 
            this.lInvoiceDate.Location = new System.Drawing.Point(274, 120);
            this.lInvoiceDate.Name = "lInvoiceDate";
            this.lInvoiceDate.Size = new System.Drawing.Size(60, 13);
            this.lInvoiceDate.TabIndex = 5;
            this.lInvoiceDate.Text = "Data fattura";
            // 
            // edInvioceNum
            // 
            this.edInvioceNum.Enabled = false;
            this.edInvioceNum.Location = new System.Drawing.Point(101, 113);
            this.edInvioceNum.Name = "edInvioceNum";
            this.edInvioceNum.Properties.MaxLength = 20;
            this.edInvioceNum.Size = new System.Drawing.Size(128, 20);
            this.edInvioceNum.TabIndex = 2;
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // lReceivedDate
            // 
            this.lReceivedDate.Location = new System.Drawing.Point(274, 149);
            this.lReceivedDate.Name = "lReceivedDate";
            this.lReceivedDate.Size = new System.Drawing.Size(68, 13);
            this.lReceivedDate.TabIndex = 9;
            this.lReceivedDate.Text = "Data ricezione";
            // 
            // edReceivedDate
            // 
            this.edReceivedDate.EditValue = null;
            this.edReceivedDate.Enabled = false;
            this.edReceivedDate.Location = new System.Drawing.Point(358, 142);
            this.edReceivedDate.Name = "edReceivedDate";
            this.edReceivedDate.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edReceivedDate.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edReceivedDate.Properties.CalendarTimeProperties.DisplayFormat.FormatString = "dd/MM/yyyy";
            this.edReceivedDate.Properties.CalendarTimeProperties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.edReceivedDate.Properties.CalendarTimeProperties.Mask.EditMask = "";
            this.edReceivedDate.Size = new System.Drawing.Size(129, 20);
            this.edReceivedDate.TabIndex = 5;
            // 
            // groupDatiFacoltativi
            // 
            this.groupDatiFacoltativi.Controls.Add(this.cbContabSN);
            this.groupDatiFacoltativi.Controls.Add(this.edRegIva);
            this.groupDatiFacoltativi.Controls.Add(this.lRegIVA);
            this.groupDatiFacoltativi.Controls.Add(this.edMovCoNum);
            this.groupDatiFacoltativi.Controls.Add(this.lMovCoNum);
            this.groupDatiFacoltativi.Controls.Add(this.edTesDocumNum);
            this.groupDatiFacoltativi.Controls.Add(this.lSPPFields);
            this.groupDatiFacoltativi.Controls.Add(this.separatorControl1);
            this.groupDatiFacoltativi.Controls.Add(this.labelControl1);
            this.groupDatiFacoltativi.Controls.Add(this.edIdHUB);
            this.groupDatiFacoltativi.Controls.Add(this.lIdHUB);
            this.groupDatiFacoltativi.Location = new System.Drawing.Point(12, 172);
            this.groupDatiFacoltativi.Name = "groupDatiFacoltativi";
            this.groupDatiFacoltativi.Size = new System.Drawing.Size(475, 182);
            this.groupDatiFacoltativi.TabIndex = 11;
            this.groupDatiFacoltativi.Text = "Dati facoltativi";
            // 
            // cbContabSN
            // 
            this.cbContabSN.EditValue = true;
            this.cbContabSN.Enabled = false;
            this.cbContabSN.Location = new System.Drawing.Point(346, 27);
            this.cbContabSN.Name = "cbContabSN";
            this.cbContabSN.Properties.Caption = "Da contabilizzare";
            this.cbContabSN.Size = new System.Drawing.Size(124, 19);
            this.cbContabSN.TabIndex = 7;
            // 
            // edRegIva
            // 
            this.edRegIva.Enabled = false;
            this.edRegIva.Location = new System.Drawing.Point(173, 26);
            this.edRegIva.Name = "edRegIva";
            this.edRegIva.Properties.MaxLength = 2;
            this.edRegIva.Size = new System.Drawing.Size(128, 20);
            this.edRegIva.TabIndex = 6;
            // 
            // lRegIVA
            // 
            this.lRegIVA.Location = new System.Drawing.Point(16, 31);
            this.lRegIVA.Name = "lRegIVA";
            this.lRegIVA.Size = new System.Drawing.Size(60, 13);
            this.lRegIVA.TabIndex = 15;
            this.lRegIVA.Text = "Registro IVA";
            // 
            // edMovCoNum
            // 
            this.edMovCoNum.Enabled = false;
            this.edMovCoNum.Location = new System.Drawing.Point(173, 148);
            this.edMovCoNum.Name = "edMovCoNum";
            this.edMovCoNum.Properties.MaxLength = 7;
            this.edMovCoNum.Size = new System.Drawing.Size(128, 20);
            this.edMovCoNum.TabIndex = 10;
            // 
            // lMovCoNum
            // 
            this.lMovCoNum.Location = new System.Drawing.Point(16, 153);
            this.lMovCoNum.Name = "lMovCoNum";
            this.lMovCoNum.Size = new System.Drawing.Size(145, 13);
            this.lMovCoNum.TabIndex = 13;
            this.lMovCoNum.Text = "Numero da movimenti contabili";
            // 
            // edTesDocumNum
            // 
            this.edTesDocumNum.Enabled = false;
            this.edTesDocumNum.Location = new System.Drawing.Point(173, 116);
            this.edTesDocumNum.Name = "edTesDocumNum";
            this.edTesDocumNum.Properties.MaxLength = 7;
            this.edTesDocumNum.Size = new System.Drawing.Size(128, 20);
            this.edTesDocumNum.TabIndex = 9;
            // 
            // lSPPFields
            // 
            this.lSPPFields.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Italic);
            this.lSPPFields.Appearance.Options.UseFont = true;
            this.lSPPFields.Location = new System.Drawing.Point(16, 88);
            this.lSPPFields.Name = "lSPPFields";
            this.lSPPFields.Size = new System.Drawing.Size(110, 13);
            this.lSPPFields.TabIndex = 11;
            this.lSPPFields.Text = "Chiavi di ricerca OBVARIX ";
            // 
            // separatorControl1
            // 
            this.separatorControl1.Location = new System.Drawing.Point(5, 93);
            this.separatorControl1.Name = "separatorControl1";
            this.separatorControl1.Size = new System.Drawing.Size(465, 23);
            this.separatorControl1.TabIndex = 10;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(16, 121);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(127, 13);
            this.labelControl1.TabIndex = 9;
            this.labelControl1.Text = "Numero testata documenti";
            // 
            // edIdHUB
            // 
            this.edIdHUB.Enabled = false;
            this.edIdHUB.Location = new System.Drawing.Point(173, 58);
            this.edIdHUB.Name = "edIdHUB";
            this.edIdHUB.Properties.MaxLength = 64;
            this.edIdHUB.Size = new System.Drawing.Size(128, 20);
            this.edIdHUB.TabIndex = 8;
            // 
            // lIdHUB
            // 
            this.lIdHUB.Location = new System.Drawing.Point(16, 63);
            this.lIdHUB.Name = "lIdHUB";
            this.lIdHUB.Size = new System.Drawing.Size(136, 13);
            this.lIdHUB.TabIndex = 5;
            this.lIdHUB.Text = "Identificativo protocollo HUB";
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 360);
            this.panelControl1.Margin = new System.Windows.Forms.Padding(0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(501, 32);
            this.panelControl1.TabIndex = 17;
            // 
            // btOK
            // 
            this.btOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.save24x24;
            this.btOK.Location = new System.Drawing.Point(351, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(75, 32);
            this.btOK.TabIndex = 11;
            this.btOK.Text = "Salva ";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.undo24x24;
            this.btCancel.Location = new System.Drawing.Point(426, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 32);
            this.btCancel.TabIndex = 12;
            this.btCancel.Text = "Annulla";
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // lTipoDoc
            // 
            this.lTipoDoc.Location = new System.Drawing.Point(12, 149);
            this.lTipoDoc.Name = "lTipoDoc";
            this.lTipoDoc.Size = new System.Drawing.Size(76, 13);
            this.lTipoDoc.TabIndex = 18;
            this.lTipoDoc.Text = "Tipo documento";
            // 
            // edDocType
            // 
            this.edDocType.Enabled = false;
            this.edDocType.Location = new System.Drawing.Point(101, 142);
            this.edDocType.Name = "edDocType";
            this.edDocType.Properties.MaxLength = 4;
            this.edDocType.Size = new System.Drawing.Size(128, 20);
            this.edDocType.TabIndex = 4;
            // 
            // edInvoiceDate
            // 
            this.edInvoiceDate.EditValue = null;
            this.edInvoiceDate.Enabled = false;
            this.edInvoiceDate.Location = new System.Drawing.Point(358, 113);
            this.edInvoiceDate.Name = "edInvoiceDate";
            this.edInvoiceDate.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edInvoiceDate.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edInvoiceDate.Properties.CalendarTimeProperties.DisplayFormat.FormatString = "dd/MM/yyyy";
            this.edInvoiceDate.Properties.CalendarTimeProperties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.edInvoiceDate.Properties.CalendarTimeProperties.Mask.EditMask = "";
            this.edInvoiceDate.Size = new System.Drawing.Size(129, 20);
            this.edInvoiceDate.TabIndex = 3;
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(12, 90);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(87, 13);
            this.labelControl2.TabIndex = 19;
            this.labelControl2.Text = "Num. lotto fattura";
            // 
            // cbNumFatt
            // 
            this.cbNumFatt.Enabled = false;
            this.cbNumFatt.Location = new System.Drawing.Point(101, 85);
            this.cbNumFatt.Name = "cbNumFatt";
            this.cbNumFatt.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbNumFatt.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbNumFatt.Size = new System.Drawing.Size(128, 20);
            this.cbNumFatt.TabIndex = 20;
            this.cbNumFatt.SelectedIndexChanged += new System.EventHandler(this.cbNumFatt_SelectedIndexChanged);
            // 
            // edFiscalId
            // 
            this.edFiscalId.Enabled = false;
            this.edFiscalId.Location = new System.Drawing.Point(359, 85);
            this.edFiscalId.Name = "edFiscalId";
            this.edFiscalId.Properties.MaxLength = 28;
            this.edFiscalId.Size = new System.Drawing.Size(128, 20);
            this.edFiscalId.TabIndex = 21;
            // 
            // lFiscalID
            // 
            this.lFiscalID.Location = new System.Drawing.Point(274, 90);
            this.lFiscalID.Name = "lFiscalID";
            this.lFiscalID.Size = new System.Drawing.Size(52, 13);
            this.lFiscalID.TabIndex = 22;
            this.lFiscalID.Text = "Partita IVA";
            // 
            // ManualImportXmlForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(501, 392);
            this.Controls.Add(this.lFiscalID);
            this.Controls.Add(this.edFiscalId);
            this.Controls.Add(this.cbNumFatt);
            this.Controls.Add(this.labelControl2);
            this.Controls.Add(this.edInvoiceDate);
            this.Controls.Add(this.edDocType);
            this.Controls.Add(this.lTipoDoc);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.groupDatiFacoltativi);
            this.Controls.Add(this.edReceivedDate);
            this.Controls.Add(this.lReceivedDate);
            this.Controls.Add(this.edInvioceNum);
            this.Controls.Add(this.lInvoiceDate);
            this.Controls.Add(this.lInvoiceName);
            this.Controls.Add(this.btXMLName);
            this.Controls.Add(this.lFileName);
            this.Controls.Add(this.cbXmlType);
            this.Controls.Add(this.lFileType);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ManualImportXmlForm";
            this.Text = "Fattura Elettronica Pro - Importazione file XML";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ManualImportXmlForm_FormClosed);
            this.Shown += new System.EventHandler(this.ManualImportXmlForm_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.cbXmlType.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btXMLName.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edInvioceNum.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edReceivedDate.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edReceivedDate.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupDatiFacoltativi)).EndInit();
            this.groupDatiFacoltativi.ResumeLayout(false);
            this.groupDatiFacoltativi.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbContabSN.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edRegIva.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMovCoNum.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edTesDocumNum.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.separatorControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edIdHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.edDocType.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edInvoiceDate.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edInvoiceDate.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbNumFatt.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edFiscalId.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraEditors.LabelControl lFileType;
        private DevExpress.XtraEditors.ComboBoxEdit cbXmlType;
        private DevExpress.XtraEditors.LabelControl lFileName;
        private DevExpress.XtraEditors.ButtonEdit btXMLName;
        private DevExpress.XtraEditors.XtraOpenFileDialog xtraOpenFileDialog1;
        private DevExpress.XtraEditors.LabelControl lInvoiceName;
        private DevExpress.XtraEditors.LabelControl lInvoiceDate;
        private DevExpress.XtraEditors.TextEdit edInvioceNum;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private DevExpress.XtraEditors.LabelControl lReceivedDate;
        private DevExpress.XtraEditors.DateEdit edReceivedDate;
        private DevExpress.XtraEditors.GroupControl groupDatiFacoltativi;
        private DevExpress.XtraEditors.TextEdit edMovCoNum;
        private DevExpress.XtraEditors.LabelControl lMovCoNum;
        private DevExpress.XtraEditors.TextEdit edTesDocumNum;
        private DevExpress.XtraEditors.LabelControl lSPPFields;
        private DevExpress.XtraEditors.SeparatorControl separatorControl1;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.TextEdit edIdHUB;
        private DevExpress.XtraEditors.LabelControl lIdHUB;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.SimpleButton btOK;
        private DevExpress.XtraEditors.SimpleButton btCancel;
        private DevExpress.XtraEditors.LabelControl lTipoDoc;
        private DevExpress.XtraEditors.TextEdit edDocType;
        private DevExpress.XtraEditors.DateEdit edInvoiceDate;
        private DevExpress.XtraEditors.CheckEdit cbContabSN;
        private DevExpress.XtraEditors.TextEdit edRegIva;
        private DevExpress.XtraEditors.LabelControl lRegIVA;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.ComboBoxEdit cbNumFatt;
        private DevExpress.XtraEditors.TextEdit edFiscalId;
        private DevExpress.XtraEditors.LabelControl lFiscalID;
    }
}
