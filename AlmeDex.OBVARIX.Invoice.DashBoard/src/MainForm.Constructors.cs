/*
 * Sets up the ribbon dashboard form. Both constructors set the default editor font and build the
 * designer controls, then create the mail report, signing tools, attachment list, temp-file list
 * and renamed-files map, and finally call switch_language and GetDeviceGraphicsCfg.
 * switch_language picks a culture from two check boxes and sets the thread UI culture. It then
 * fills captions, labels, cached message strings and PEC configuration column display names from
 * the resource manager; some captions depend on the selected tab page. GetDeviceGraphicsCfg reads
 * the form DPI and queries screen device capabilities. InitializeComponent must run before any
 * control is touched, and dmodule must be set before switch_language, which writes into
 * dmodule.dbTablePECCfg.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Text;
using System.Windows.Forms;
using System.Data.Odbc;
using System.Drawing;
using System.Security;
using System.Globalization;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes.Operations;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.StyleFormatConditions;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraBars;
using DevExpress.Utils;
using AlmeDex.OBVARIX.Invoice.DashBoard.Properties;
using DevExpress.XtraBars.Ribbon;

using MimeKit;
using MailKit.Net.Imap;
using MailKit.Search;
using MailKit.Security;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using SolraLix;
using DevExpress.XtraPdfViewer.Native;
using Ionic.Zip;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        #region gestione doppio schermo

        /// <summary>
        /// Stores the DPI of the form's own graphics in dpiX and dpiY, then opens a device context
        /// for the whole screen to read two vertical resolution values through GetDeviceCaps.
        /// </summary>
        private void GetDeviceGraphicsCfg()
        {
            // DPI calculation
            // give us values for information only
            Graphics g = this.CreateGraphics();
            // These are the DPI values of the surface created for this form: typically 96 at 100%
            // Windows scaling and 144 at 150%.
            this.dpiX = g.DpiX;
            this.dpiY = g.DpiY;
            // Passing IntPtr.Zero as the window handle gives a Graphics for the entire desktop
            // rather than for this form.
            Graphics screen = Graphics.FromHwnd(IntPtr.Zero);
            // While the HDC is held, the Graphics object is locked, and GDI+ calls on it would
            // throw until ReleaseHdc runs.
            IntPtr hdc = screen.GetHdc();
            // VERTRES is the vertical resolution as the process sees it, and DESKTOPVERTRES is the
            // physical one. They differ under DPI virtualization, for example 864 against 1080 at
            // 125% scaling.
            int VERTRES = GetDeviceCaps(hdc, (int)DeviceCap.VERTRES);
            int DESKTOPVERTRES = GetDeviceCaps(hdc, (int)DeviceCap.DESKTOPVERTRES);
            // A device context still held when the Graphics is finalized makes its release fail.
            screen.ReleaseHdc(hdc);
            // Disposed only after the HDC has been released just above, so the device context is
            // given back first.
            screen.Dispose();
        }

        #endregion gestione doppio schermo


        #region variable

        /// <summary>
        /// Both mail addresses start as empty strings and are not assigned by either constructor.
        /// </summary>
        private string SendMailTo = "";
        private string MailFrom = "";

        /// <summary>
        /// Defaults to true; the constructors leave it unchanged.
        /// </summary>
        private bool ShowImapDownlReport = true;
        /// <summary>
        /// Starts empty; neither constructor sets it.
        /// </summary>
        private string SPPUserForFR = "";

        #endregion variable

        /// <summary>
        /// Parameterless constructor: it creates its own DataModule instead of taking the shared
        /// MainDllUtl.dataModule, and it fixes MenuId at -1.
        /// </summary>
        public MainForm()
        {
            // fix font problem in obvarix fwk
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);

            // The default font is set on the line above, before this call, so the editors created
            // here are built with it.
            InitializeComponent();

            // Must come before switch_language, which writes display names into
            // dmodule.dbTablePECCfg and would fail on a null dmodule.
            dmodule = new AlmeDex.OBVARIX.DashBoard.Common.DataModule();
            MailReport = new SendMailReport();
            AttachedFiles = new List<string>();
            // Registers a new check-box editor in the tree list's repository; the cast relies on
            // Add returning a RepositoryItemCheckEdit for the "CheckEdit" type name.
            checkEditSelectAll = (RepositoryItemCheckEdit)this.treeListFirmaFatt.RepositoryItems.Add("CheckEdit");
            // Needs InitializeComponent to have run, because it reads cbItalian, cbEng and
            // tabControlMain and writes captions of many controls.
            switch_language();
            // -1 matches the default menuid of the other constructor.
            MenuId = -1;
            // The signing helper receives this form as its argument.
            signTools = new AlmeDex.OBVARIX.DashBoard.Common.CSignTools(this);

            tmpFileName = new List<string>();
            // Runs after the lists and the data module exist; it only sets dpiX and dpiY.
            GetDeviceGraphicsCfg();
            // Caps the record-count editor at MaxRecordShowedInGrid, and the ribbon bar editor
            // starts at DefaultValueRecordShowedInGrid.
            this.edMaxNumRecord.MaxValue = MaxRecordShowedInGrid;
            this.barEditMaxNumRecord.EditValue = DefaultValueRecordShowedInGrid;
            RenamedFiles = new Dictionary<string, string>();

            // Both flags start false whichever constructor is used.
            IsStatusSetBySummary = false;
            OpenOnSecondaryScreen = false;
        }

        /// <summary>
        /// Constructor for hosting: it stores the parent handle and menu id (defaults 0 and -1) and
        /// takes its data module from MainDllUtl.dataModule.
        /// </summary>
        public MainForm(AlmeDex.OBVARIX.DashBoard.Common.DataModule.CConfigData ConfigDataMain, AlmeDex.OBVARIX.DashBoard.Common.DataModule dataModule, int menuid = -1, uint parentHandle = 0)
        {
            // fix font problem in obvarix fwk
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);

            InitializeComponent();
            // Stored right after InitializeComponent, before any other setup.
            this.ParentHandle = parentHandle;
            this.edMaxNumRecord.MaxValue = MaxRecordShowedInGrid;
            this.barEditMaxNumRecord.EditValue = DefaultValueRecordShowedInGrid;
            // Assigned before switch_language on the later line, which depends on
            // dmodule.dbTablePECCfg being present.
            this.dmodule = MainDllUtl.dataModule;

            MailReport = new SendMailReport();
            signTools = new AlmeDex.OBVARIX.DashBoard.Common.CSignTools(this);
            AttachedFiles = new List<string>();
            checkEditSelectAll = (RepositoryItemCheckEdit)this.treeListFirmaFatt.RepositoryItems.Add("CheckEdit");
            switch_language();
            // Unlike the parameterless constructor, MenuId comes from the caller here.
            MenuId = menuid;
            tmpFileName = new List<string>();
            RenamedFiles = new Dictionary<string, string>();

            IsStatusSetBySummary = false;
            OpenOnSecondaryScreen = false;
            // In this constructor the DPI query runs last, after all fields are set.
            GetDeviceGraphicsCfg();
        }
        /// <summary>
        /// Chooses the culture with Italian taking priority: if both boxes are checked the result
        /// is "it", and if neither is checked it also falls back to "it". It then reloads every
        /// caption and message from resources, so running it again refreshes the text for the tab
        /// selected at that moment.
        /// </summary>
        void switch_language()
        {
            if (cbItalian.Checked)
            {
                // CreateSpecificCulture("it") yields the specific culture it-IT.
                this.cul = System.Globalization.CultureInfo.CreateSpecificCulture("it");
            }
            else if (cbEng.Checked)
            {
                // CreateSpecificCulture("en") yields en-US.
                this.cul = System.Globalization.CultureInfo.CreateSpecificCulture("en");
            }
            else
            {
                // default è in italiano
                this.cul = System.Globalization.CultureInfo.CreateSpecificCulture("it");
            }

            // Affects later resource lookups on this thread that omit a culture; the lookups below
            // pass cul explicitly anyway.
            System.Threading.Thread.CurrentThread.CurrentUICulture = cul;
            // Resources store line breaks as the literal two-character sequences backslash-r and
            // backslash-n. Replace turns them into real CR LF, so "A\r\nB" stored as six
            // characters becomes four characters on two lines.
            WinCaption = Resources.ResourceManager.GetString("WinCaption", cul).Replace(@"\r\n", "\r\n");
            this.barBTconfigPEC.Caption = Resources.ResourceManager.GetString("ConfigPEC", cul).Replace(@"\r\n", "\r\n");
            this.ribbonPageGroupSetup.Text = Resources.ResourceManager.GetString("SetUpPageGroup", cul).Replace(@"\r\n", "\r\n");
            this.btInfo.Caption = Resources.ResourceManager.GetString("Info", cul).Replace(@"\r\n", "\r\n");

            ((PeekFormButton)this.panelCfgPEC.OptionsButtonPanel.Buttons[0]).Caption = Resources.ResourceManager.GetString("Save1", cul).Replace(@"\r\n", "\r\n");
            ((PeekFormButton)this.panelCfgPEC.OptionsButtonPanel.Buttons[1]).Caption = Resources.ResourceManager.GetString("Cancel1", cul).Replace(@"\r\n", "\r\n");

            // The two mail server groups receive the same resource keys, so their labels read
            // identically.
            this.groupControlMailServer1.Text = Resources.ResourceManager.GetString("MailServer", cul).Replace(@"\r\n", "\r\n");
            this.lPortImap1.Text = Resources.ResourceManager.GetString("MailServerPort", cul).Replace(@"\r\n", "\r\n");
            this.lPortSmtp1.Text = Resources.ResourceManager.GetString("MailServerPort", cul).Replace(@"\r\n", "\r\n");
            this.lUserMail1.Text = Resources.ResourceManager.GetString("MailServerUser", cul).Replace(@"\r\n", "\r\n");
            this.lPwdMail1.Text = Resources.ResourceManager.GetString("MailServerPassword", cul).Replace(@"\r\n", "\r\n");
            this.lImap1.Text = Resources.ResourceManager.GetString("MailImap", cul).Replace(@"\r\n", "\r\n");
            this.lSmtp1.Text = Resources.ResourceManager.GetString("MailSmtp", cul).Replace(@"\r\n", "\r\n");
            this.groupControlMailServer2.Text = Resources.ResourceManager.GetString("MailServer", cul).Replace(@"\r\n", "\r\n");
            this.lPortImap2.Text = Resources.ResourceManager.GetString("MailServerPort", cul).Replace(@"\r\n", "\r\n");
            this.lPortSmtp2.Text = Resources.ResourceManager.GetString("MailServerPort", cul).Replace(@"\r\n", "\r\n");
            this.lUserMail2.Text = Resources.ResourceManager.GetString("MailServerUser", cul).Replace(@"\r\n", "\r\n");
            this.lPwdMail2.Text = Resources.ResourceManager.GetString("MailServerPassword", cul).Replace(@"\r\n", "\r\n");
            this.lImap2.Text = Resources.ResourceManager.GetString("MailImap", cul).Replace(@"\r\n", "\r\n");
            this.lSmtp2.Text = Resources.ResourceManager.GetString("MailSmtp", cul).Replace(@"\r\n", "\r\n");
            this.tabMailDitta.Text = Resources.ResourceManager.GetString("TabCorporateEmail", cul).Replace(@"\r\n", "\r\n");
            this.tabMailDedicata.Text = Resources.ResourceManager.GetString("DedicatedEmail", cul).Replace(@"\r\n", "\r\n");
            this.groupControlMailSDI.Text = Resources.ResourceManager.GetString("EmailSdIGroup", cul).Replace(@"\r\n", "\r\n"); ;
            this.lSDIStandard.Text = Resources.ResourceManager.GetString("SdIStandardAddr", cul).Replace(@"\r\n", "\r\n");
            this.lSDIPrimoInvio.Text = Resources.ResourceManager.GetString("SdI1SendAddr", cul).Replace(@"\r\n", "\r\n");
            this.cbDelMsgSrv1.Text = Resources.ResourceManager.GetString("DelMsgFromSrv", cul).Replace(@"\r\n", "\r\n");
            this.cbDelMsgSrv2.Text = Resources.ResourceManager.GetString("DelMsgFromSrv", cul).Replace(@"\r\n", "\r\n");

            
            this.ribbonPageFncSelect.Text = Resources.ResourceManager.GetString("RibbonFncSelect", cul).Replace(@"\r\n", "\r\n");
            this.ribbonPageSelectionFilter.Text = Resources.ResourceManager.GetString("RibbonFilters", cul).Replace(@"\r\n", "\r\n");
            this.lDaData.Caption = Resources.ResourceManager.GetString("LabelFromDate", cul).Replace(@"\r\n", "\r\n");
            this.lAData.Caption = Resources.ResourceManager.GetString("LabelToDate", cul).Replace(@"\r\n", "\r\n");
            this.lDaNumero.Caption = Resources.ResourceManager.GetString("LabelFromNumber", cul).Replace(@"\r\n", "\r\n");
            this.lANumero.Caption = Resources.ResourceManager.GetString("LabelToNumber", cul).Replace(@"\r\n", "\r\n");
            this.btApplyFilter.Caption = Resources.ResourceManager.GetString("btApplayFilter", cul).Replace(@"\r\n", "\r\n");
            this.btClearFilter.Caption = Resources.ResourceManager.GetString("btClearFilter", cul).Replace(@"\r\n", "\r\n");
            // The order tab and the notification tab get fixed Italian captions whatever culture
            // is chosen; every other tab uses the lStatus resource.
            if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                this.lStatus.Caption = "Stato ordine";
            }
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                this.lStatus.Caption = "Stato notifica";
            }
           else
           {
                this.lStatus.Caption = Resources.ResourceManager.GetString("lStatus", cul).Replace(@"\r\n", "\r\n"); 
           }
           
            // The received-invoice and self-invoice tabs share lRagSoc2; all remaining tabs use
            // lRagSoc1.
            if(tabControlMain.SelectedTabPage == xtraTabFattRicevute || tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                this.lRagSoc.Caption = Resources.ResourceManager.GetString("lRagSoc2", cul).Replace(@"\r\n", "\r\n");
            }
            else
            {
                this.lRagSoc.Caption = Resources.ResourceManager.GetString("lRagSoc1", cul).Replace(@"\r\n", "\r\n");
            }
            // Needs at least nine columns. Column 0 gets an empty header. From index 5 the
            // resource suffix no longer follows the index: Columns[5] takes Col7, and Columns[6]
            // to [8] take Col4 to Col6.
            this.treeListFirmaFatt.Columns[0].Caption = "";
            this.treeListFirmaFatt.Columns[1].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol0", cul).Replace(@"\r\n", "\r\n"); ;
            this.treeListFirmaFatt.Columns[2].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol1", cul).Replace(@"\r\n", "\r\n");
            this.treeListFirmaFatt.Columns[3].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol2", cul).Replace(@"\r\n", "\r\n");
            this.treeListFirmaFatt.Columns[4].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol3", cul).Replace(@"\r\n", "\r\n");
            this.treeListFirmaFatt.Columns[5].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol7", cul).Replace(@"\r\n", "\r\n");
            this.treeListFirmaFatt.Columns[6].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol4", cul).Replace(@"\r\n", "\r\n");
            this.treeListFirmaFatt.Columns[7].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol5", cul).Replace(@"\r\n", "\r\n");
            this.treeListFirmaFatt.Columns[8].Caption = Resources.ResourceManager.GetString("treeListFirmaFattCol6", cul).Replace(@"\r\n", "\r\n");
            // The order tab gets fixed Italian text; other tabs read the lMaxNumRec resource.
            this.lMaxNumRec.Caption = tabControlMain.SelectedTabPage == xtraTabOrdNSO ? "Max ordini visual." : Resources.ResourceManager.GetString("lMaxNumRec", cul).Replace(@"\r\n", "\r\n");
            this.btSettings.Caption = Resources.ResourceManager.GetString("btSettings", cul).Replace(@"\r\n", "\r\n");
            ((PeekFormButton)this.flyoutSettings.OptionsButtonPanel.Buttons[0]).Caption = Resources.ResourceManager.GetString("Save1", cul).Replace(@"\r\n", "\r\n");
            ((PeekFormButton)this.flyoutSettings.OptionsButtonPanel.Buttons[1]).Caption = Resources.ResourceManager.GetString("Cancel1", cul).Replace(@"\r\n", "\r\n");
            this.btInvoiceDatails.Caption = Resources.ResourceManager.GetString("btInvoiceDatails", cul).Replace(@"\r\n", "\r\n");
            this.ribbonPageGestione.Text = Resources.ResourceManager.GetString("ribbonPageGestione", cul).Replace(@"\r\n", "\r\n");
            // The radio descriptions and the status-change caption switch between order wording
            // and document wording, always in Italian.
            this.repositoryItemRadioGroup1.Items[0].Description = (tabControlMain.SelectedTabPage != xtraTabOrdNSO) ? "Sel. per data e num. doc." : "Sel. per data ordine";
            this.repositoryItemRadioGroup1.Items[1].Description = (tabControlMain.SelectedTabPage != xtraTabOrdNSO) ? "Sel. data ric. e num. protoc." : "Sel. per data ricez. ordine";
            this.btContabChangeStatus.Caption = (tabControlMain.SelectedTabPage != xtraTabOrdNSO) ? "Cambia stato contabiliz." : "Cambia stato ordine";
            // Message texts are cached in fields here so later dialogs can show them in the
            // culture picked above.
            this.DBConnectionErrorMsg = Resources.ResourceManager.GetString("ConnectionErrorStr", cul).Replace(@"\r\n", "\r\n"); ;
            this.FieldsNotSet = Resources.ResourceManager.GetString("FieldsNotSet", cul).Replace(@"\r\n", "\r\n"); ;
            this.TableInsertError = Resources.ResourceManager.GetString("TableInsertError", cul).Replace(@"\r\n", "\r\n"); ;
            this.TableInsertOK = Resources.ResourceManager.GetString("TableInsertOK", cul).Replace(@"\r\n", "\r\n"); ;
            this.ADataNotValid = Resources.ResourceManager.GetString("ADataNotValid", cul).Replace(@"\r\n", "\r\n"); ;
            this.MoreItemCheckedContinueQuestion = Resources.ResourceManager.GetString("MoreItemCheckedContinueQuestion", cul).Replace(@"\r\n", "\r\n"); ;
            this.NoAttachFound = Resources.ResourceManager.GetString("NoAttachFound", cul).Replace(@"\r\n", "\r\n"); ;
            this.ErrorReadingXML = Resources.ResourceManager.GetString("ErrorReadingXML", cul).Replace(@"\r\n", "\r\n"); ;
            this.ErrorOpeningXML = Resources.ResourceManager.GetString("ErrorOpeningXML", cul).Replace(@"\r\n", "\r\n"); ;
            this.ErrorGettingAttach = Resources.ResourceManager.GetString("ErrorOpeningXML", cul).Replace(@"\r\n", "\r\n"); ;
            this.NoNodeSelected = Resources.ResourceManager.GetString("NoNodeSelected", cul).Replace(@"\r\n", "\r\n"); ;
            this.InvoiceNotFound = Resources.ResourceManager.GetString("InvoiceNotFound", cul).Replace(@"\r\n", "\r\n"); ;
            this.MultipleInvoiceFound = Resources.ResourceManager.GetString("MultipleInvoiceFound", cul).Replace(@"\r\n", "\r\n"); ;

            // setting desplay name of columns
            dmodule.dbTablePECCfg.SetDisplayName("IMAPSRV1", Resources.ResourceManager.GetString("DisplayImapSrv1", this.cul));
            // Each PEC configuration column gets a display name from its own resource key. These
            // strings are taken as stored, without the line-break conversion used for the
            // captions.
            dmodule.dbTablePECCfg.SetDisplayName("IMAPPORT1", Resources.ResourceManager.GetString("DisplayImapPort1", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SMTPSRV1", Resources.ResourceManager.GetString("DisplaySmtpSrv1", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SMTPPORT1", Resources.ResourceManager.GetString("DisplaySmtpPort1", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SRVUSER1", Resources.ResourceManager.GetString("DisplaySrvUser1", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SRVPWD1", Resources.ResourceManager.GetString("DisplaySrvPwd1", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("DELMSG1", Resources.ResourceManager.GetString("DisplayDelMsg1", this.cul));
            // The columns ending in 2 mirror the set ending in 1, one key per column.
            dmodule.dbTablePECCfg.SetDisplayName("IMAPSRV2", Resources.ResourceManager.GetString("DisplayImapSrv2", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("IMAPPORT2", Resources.ResourceManager.GetString("DisplayImapPort2", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SMTPSRV2", Resources.ResourceManager.GetString("DisplaySmtpSrv2", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SMTPPORT2", Resources.ResourceManager.GetString("DisplaySmtpPort2", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SRVUSER2", Resources.ResourceManager.GetString("DisplaySrvUser2", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SRVPWD2", Resources.ResourceManager.GetString("DisplaySrvPwd2", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("DELMSG2", Resources.ResourceManager.GetString("DisplayDelMsg2", this.cul));
            // The two SdI address columns close the list, each with its own display key.
            dmodule.dbTablePECCfg.SetDisplayName("SDI1SEND", Resources.ResourceManager.GetString("DisplayEMail1Send", this.cul));
            dmodule.dbTablePECCfg.SetDisplayName("SDISTDN", Resources.ResourceManager.GetString("DisplayEMailStandard", this.cul));
        }
    }
}
