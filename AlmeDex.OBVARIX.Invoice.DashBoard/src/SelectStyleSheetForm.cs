/*
 * The constructor sets the font, builds the controls, then sets the captions and fills the radio
 * group with XSL_TYPE values. The OK and Cancel handlers write Retval and set DialogResult, which
 * closes the modal dialog, and Enter and Escape reach the same handlers through AcceptButton and
 * CancelButton.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Asks which style sheet renders the document. Retval after ShowDialog: -1 cancelled, otherwise the
    /// AssoResources.XSL_TYPE value (0 AssoSoftware, 1 Agenzia delle Entrate, 2 Var Hub, 3 custom). The captions are
    /// Italian, or English when the culture given is not Italian.
    /// </summary>
    public class SelectStyleSheetForm : XtraForm
    {
        /// <summary>
        /// It stays -1 when the window is closed from the title bar, because only btOK_Click
        /// assigns another value.
        /// </summary>
        public int Retval = -1;

        private IContainer components;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private LabelControl lPrompt;
        private RadioGroup rgStyleSheet;
        private PanelControl panelControl1;
        private SimpleButton btOK;
        private SimpleButton btCancel;

        public SelectStyleSheetForm(CultureInfo cul)
        {
            // This is set before InitializeComponent so the controls built there use it. It is an
            // application-wide DevExpress setting, not one for this form.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
            InitializeComponent();

            // A null culture counts as Italian, and any other language, such as "de", gets the
            // English captions.
            bool italian = cul == null || cul.TwoLetterISOLanguageName == "it";
            this.Text = italian ? "Fattura Elettronica Pro - Foglio di stile" : "Fattura Elettronica Pro - Style sheet";
            this.lPrompt.Text = italian ? "Foglio di stile per la visualizzazione:" : "Style sheet for viewing:";
            this.rgStyleSheet.Properties.Items.AddRange(new RadioGroupItem[] {
                new RadioGroupItem((int)AssoResources.XSL_TYPE.XSL_ASSOSOFT, "AssoSoftware"),
                new RadioGroupItem((int)AssoResources.XSL_TYPE.XSL_ADE, italian ? "Agenzia delle Entrate" : "Italian Revenue Agency"),
                new RadioGroupItem((int)AssoResources.XSL_TYPE.XSL_VARHUB, "Var Hub"),
                new RadioGroupItem((int)AssoResources.XSL_TYPE.XSL_CUSTOM, italian ? "Personalizzato" : "Custom") });
            // Selecting the first item gives EditValue a value before the user chooses, so the
            // cast in btOK_Click has something to unbox.
            this.rgStyleSheet.SelectedIndex = 0;
            this.btOK.Text = italian ? "Conferma" : "OK";
            this.btCancel.Text = italian ? "Annulla" : "Cancel";
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            // EditValue is a boxed object, and the direct int cast works because each item's value
            // was stored as an int.
            Retval = (int)rgStyleSheet.EditValue;
            DialogResult = DialogResult.OK;
        }

        private void btCancel_Click(object sender, EventArgs e)
        {
            Retval = -1;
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
            this.rgStyleSheet = new DevExpress.XtraEditors.RadioGroup();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lPrompt
            // 
            this.lPrompt.Location = new System.Drawing.Point(12, 12);
            this.lPrompt.Name = "lPrompt";
            this.lPrompt.Size = new System.Drawing.Size(256, 16);
            this.lPrompt.TabIndex = 0;
            // 
            // rgStyleSheet
            // 
            this.rgStyleSheet.Location = new System.Drawing.Point(12, 34);
            this.rgStyleSheet.Name = "rgStyleSheet";
            this.rgStyleSheet.Size = new System.Drawing.Size(256, 104);
            this.rgStyleSheet.TabIndex = 1;
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 150);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(280, 32);
            this.panelControl1.TabIndex = 2;
            // 
            // btOK
            // 
            this.btOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.Location = new System.Drawing.Point(100, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(90, 32);
            this.btOK.TabIndex = 0;
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.Location = new System.Drawing.Point(190, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(90, 32);
            this.btCancel.TabIndex = 1;
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // SelectStyleSheetForm
            // 
            this.AcceptButton = this.btOK;
            this.CancelButton = this.btCancel;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(280, 182);
            this.Controls.Add(this.rgStyleSheet);
            this.Controls.Add(this.lPrompt);
            this.Controls.Add(this.panelControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SelectStyleSheetForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
