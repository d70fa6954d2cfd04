/*
 * Defines a DevExpress settings window for the invoice dashboard, whose controls are held as
 * fields and grouped into tab pages for mail accounts, SdI mail addresses, hub folder paths and
 * general options. The constructor sets the DevExpress default font, builds the controls through
 * InitializeComponent, keeps the supplied DataModule and bounds and seeds the record-count spinner
 * from MainForm's static limits. The Cancel handler asks for confirmation before closing, so edits
 * that have not been saved are discarded only after an explicit Yes.
 */
using System;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using AlmeDex.OBVARIX.Logger;
using System.Drawing;
using DevExpress.XtraEditors;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using DevExpress.XtraEditors.DXErrorProvider;


namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Form di configurazione programma
    /// </summary>
    public partial class ConfigForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Reference to the DataModule passed to the constructor; the form stores it but does not
        /// create it, so it stays null only if the caller passes null.
        /// </summary>
        private DataModule dmodule;

        private String language;

        /// <summary>
        /// Constant default for the SdI first-send mailbox; being a const, its value is compiled
        /// into every place that uses it rather than read at run time.
        /// </summary>
        private const string SdI1SendDefault = "sdi01@pec.fatturapa.it";
        /// <summary>
        /// Plain bool flag with no initializer, so it starts as false for each new form instance.
        /// </summary>
        private bool IsInternalCheck;

        /// <summary>
        /// Designer container for components that are not controls; it is created by
        /// InitializeComponent, so it is null until the constructor has called it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.SimpleButton btCancel;
        private DevExpress.XtraEditors.SimpleButton btOK;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage2;
        private DevExpress.XtraEditors.GroupControl groupControlMailSDI;
        private DevExpress.XtraEditors.LabelControl lSDIPrimoInvio;
        private DevExpress.XtraEditors.TextEdit edSDIPec1Invio;
        private DevExpress.XtraEditors.LabelControl lSDIStandard;
        private DevExpress.XtraEditors.TextEdit edSDIPecStd;
        private DevExpress.XtraTab.XtraTabControl tabControlEmail;
        private DevExpress.XtraTab.XtraTabPage tabMailDitta;
        private DevExpress.XtraEditors.LabelControl lPwdMail1;
        private DevExpress.XtraEditors.TextEdit edMailPwd1;
        private DevExpress.XtraEditors.LabelControl lUserMail1;
        private DevExpress.XtraEditors.TextEdit edMailUser1;
        private DevExpress.XtraEditors.GroupControl groupControlMailServer1;
        private DevExpress.XtraEditors.CheckEdit cbDelMsgSrv1;
        private DevExpress.XtraEditors.SpinEdit edSmtpPort1;
        private DevExpress.XtraEditors.LabelControl lPortSmtp1;
        private DevExpress.XtraEditors.LabelControl lSmtp1;
        private DevExpress.XtraEditors.TextEdit edSmtp1;
        private DevExpress.XtraEditors.SpinEdit edImapPort1;
        private DevExpress.XtraEditors.LabelControl lPortImap1;
        private DevExpress.XtraEditors.LabelControl lImap1;
        private DevExpress.XtraEditors.TextEdit edImap1;
        private DevExpress.XtraTab.XtraTabPage tabMailDedicata;
        private DevExpress.XtraEditors.LabelControl lPwdMail2;
        private DevExpress.XtraEditors.TextEdit edMailPwd2;
        private DevExpress.XtraEditors.LabelControl lUserMail2;
        private DevExpress.XtraEditors.TextEdit edMailUser2;
        private DevExpress.XtraEditors.GroupControl groupControlMailServer2;
        private DevExpress.XtraEditors.CheckEdit cbDelMsgSrv2;
        private DevExpress.XtraEditors.SpinEdit edSmtpPort2;
        private DevExpress.XtraEditors.LabelControl lPortSmtp2;
        private DevExpress.XtraEditors.LabelControl lSmtp2;
        private DevExpress.XtraEditors.TextEdit edSmtp2;
        private DevExpress.XtraEditors.SpinEdit edImapPort2;
        private DevExpress.XtraEditors.LabelControl lPortImap2;
        private DevExpress.XtraEditors.LabelControl lImap2;
        private DevExpress.XtraEditors.TextEdit edImap2;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage1;
        private DevExpress.Utils.FlyoutPanelControl flyoutPanelControl2;
        private DevExpress.XtraEditors.XtraFolderBrowserDialog xtraFolderBrowserDialog1;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.TextEdit edMailAddrPrincipale;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.TextEdit edMailAddrSecordaria;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageVARHUB;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.ButtonEdit btPathFEVarHub;
        private DevExpress.XtraEditors.CheckEdit cbVarHubSign;
        private DevExpress.XtraEditors.LabelControl labelControl6;
        private DevExpress.XtraEditors.ButtonEdit btPathFRnotifVARHUB;
        private DevExpress.XtraEditors.LabelControl labelControl5;
        private DevExpress.XtraEditors.ButtonEdit btPathNotifVARHUB;
        private DevExpress.XtraTab.XtraTabPage xtraTabGenericHUB;
        private DevExpress.XtraEditors.LabelControl labelControl7;
        private DevExpress.XtraEditors.ButtonEdit btFRNotifHUB;
        private DevExpress.XtraEditors.CheckEdit cbGenericHUBSign;
        private DevExpress.XtraEditors.LabelControl labelControl8;
        private DevExpress.XtraEditors.ButtonEdit btFEpathHUB;
        private DevExpress.XtraEditors.SpinEdit edGenHUBMaxXMLSize;
        private DevExpress.XtraEditors.LabelControl labelControl9;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraEditors.TextEdit edIPServiceVARHUB;
        private DevExpress.XtraEditors.LabelControl labelControl10;
        private DevExpress.XtraEditors.SpinEdit edPortaServizioVARHUB;
        private DevExpress.XtraEditors.LabelControl labelControl11;
        private DevExpress.XtraEditors.LabelControl labelControl12;
        private DevExpress.XtraEditors.ButtonEdit edVARHUBDownlPath;
        private DevExpress.XtraEditors.SimpleButton btEMailDownlPath;
        private DevExpress.XtraEditors.ComboBoxEdit cbEMailPathDownl;
        private DevExpress.XtraEditors.LabelControl lEmailDownlPath;
        /// <summary>
        /// Component from the SolraLix library, placed on the form like the other designer fields
        /// and created together with them in InitializeComponent.
        /// </summary>
        private SolraLix.IMAPServer imapServer1;
        private DevExpress.XtraEditors.CheckEdit cbSendToVHub;
        private DevExpress.XtraEditors.CheckEdit cbSendToHub;
        /// <summary>
        /// DevExpress validation provider that can attach validation rules to editors on this form
        /// and report errors next to the failing field.
        /// </summary>
        private DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider dxValidationProvider1;
        private DevExpress.XtraEditors.ComboBoxEdit cbProtocol;
        private DevExpress.XtraEditors.LabelControl labelControl14;
        private DevExpress.XtraTab.XtraTabControl xtcDatiGenerali;
        private DevExpress.XtraTab.XtraTabPage xtpDatiComuni;
        private DevExpress.XtraEditors.LabelControl labelControl13;
        private DevExpress.XtraEditors.SpinEdit edNumMaxReordView;
        private DevExpress.XtraEditors.RadioGroup rgChannelType;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.CheckEdit cbSaveMail;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.ButtonEdit btPathEml;
        private DevExpress.XtraEditors.RadioGroup rgSaveAs;
        private DevExpress.XtraEditors.GroupControl groupCtrlStyleSheet;
        private DevExpress.XtraEditors.ComboBoxEdit cbStyleSheetKind;
        private DevExpress.XtraEditors.RadioGroup rgStyleSheet;
        private DevExpress.XtraTab.XtraTabPage xtpOpzioni;
        private DevExpress.XtraEditors.CheckEdit cbSplitFESummary;
        private DevExpress.XtraEditors.CheckEdit cbAbilitaElabNotif;
        private DevExpress.XtraEditors.CheckEdit cbReportAlreadyExported;
        private DevExpress.XtraEditors.CheckEdit cbZipInvioce;
        private DevExpress.XtraEditors.CheckEdit cbSendNoSignInvoice;
        private DevExpress.XtraEditors.LabelControl labelControl15;
        private DevExpress.XtraEditors.RadioGroup rgTipoDocExport;
        private DevExpress.XtraTab.XtraTabPage xtraTabConservazVH;
        private DevExpress.XtraEditors.LabelControl labelControl16;
        private DevExpress.XtraEditors.ButtonEdit edConsSostESITOdir;
        private DevExpress.XtraEditors.CheckEdit cbConsSostBackup;
        private DevExpress.XtraEditors.LabelControl labelControl17;
        private DevExpress.XtraEditors.ButtonEdit edConsSostOUTdir;
        private DevExpress.XtraEditors.LabelControl labelControl18;
        private DevExpress.XtraEditors.ButtonEdit edConsSostRiceVHdir;
        private DevExpress.XtraEditors.GroupControl groupControlDocPassivi;
        private DevExpress.XtraEditors.CheckEdit cbAbilitaCambiaStatoPerUtente;
        private DevExpress.XtraEditors.CheckEdit cbConfermaCont;
        private DevExpress.XtraEditors.CheckEdit cbContabPerUtente;
        private DevExpress.XtraEditors.CheckEdit cbSelectCSForced;

        /// <summary>
        /// Starts empty for each new form and is not set anywhere in the constructor or the Cancel
        /// handler.
        /// </summary>
        private string OldSdiStandardSend = "";
        private string OldSenderEmail = "";
        /// <summary>
        /// Starts true for each new form instance; neither the constructor nor the Cancel handler
        /// changes it.
        /// </summary>
        private bool ShowMessageReadIMAPFolders = true;

        /// <summary>
        /// Costruttore
        /// </summary>
        public ConfigForm(DataModule dataModule)
        {
            // WindowsFormsSettings.DefaultFont is a static, process-wide DevExpress setting, so it
            // must be assigned before InitializeComponent for the controls built there to use
            // Tahoma 8.25; it also applies to DevExpress controls created later in other forms.
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
            // Creates and lays out every control field; any line that touches a control must come
            // after this call, or it would work on a null field.
            InitializeComponent();
            dmodule = dataModule;
            // The spinner's upper bound is set first, from MainForm.MaxRecordShowedInGrid, and the
            // initial value is assigned only afterwards, so the default is applied against the
            // grid's actual limit rather than the designer's one.
            edNumMaxReordView.Properties.MaxValue = MainForm.MaxRecordShowedInGrid;
            // Seeds the spinner with MainForm's default row count, so the settings window and the
            // grid start from the same number.
            edNumMaxReordView.EditValue = MainForm.DefaultValueRecordShowedInGrid;
            // Called as the last step of construction, after the controls and the DataModule
            // reference are in place.
            DPSLogger.AttachToLogger();
        }
        /// <summary>
        /// Gestion evento click pulsante Annulla
        /// </summary>
        private void btCancel_Click(object sender, EventArgs e)
        {
            // Modal Yes/No prompt. Only DialogResult.Yes closes the form; any other answer leaves
            // it open with the user's edits untouched.
            if (WinControls.WinControl.DPAskMessage("Attenzione : eventuali dati non salvati andranno persi. Proseguire?", "Fattura Elettronica Pro") == DialogResult.Yes)
            {
                // Close does not set DialogResult here. If the form was opened with ShowDialog,
                // WinForms reports DialogResult.Cancel to the caller.
                this.Close();
            }
        }

    }
}
