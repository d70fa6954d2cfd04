namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class ConfigForm
    {
        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.btOK = new DevExpress.XtraEditors.SimpleButton();
            this.btCancel = new DevExpress.XtraEditors.SimpleButton();
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.xtraTabPage1 = new DevExpress.XtraTab.XtraTabPage();
            this.xtcDatiGenerali = new DevExpress.XtraTab.XtraTabControl();
            this.flyoutPanelControl2 = new DevExpress.Utils.FlyoutPanelControl();
            this.xtpDatiComuni = new DevExpress.XtraTab.XtraTabPage();
            this.rgChannelType = new DevExpress.XtraEditors.RadioGroup();
            this.labelControl13 = new DevExpress.XtraEditors.LabelControl();
            this.edNumMaxReordView = new DevExpress.XtraEditors.SpinEdit();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.cbSaveMail = new DevExpress.XtraEditors.CheckEdit();
            this.rgSaveAs = new DevExpress.XtraEditors.RadioGroup();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.btPathEml = new DevExpress.XtraEditors.ButtonEdit();
            this.groupCtrlStyleSheet = new DevExpress.XtraEditors.GroupControl();
            this.rgStyleSheet = new DevExpress.XtraEditors.RadioGroup();
            this.cbStyleSheetKind = new DevExpress.XtraEditors.ComboBoxEdit();
            this.xtpOpzioni = new DevExpress.XtraTab.XtraTabPage();
            this.cbSendNoSignInvoice = new DevExpress.XtraEditors.CheckEdit();
            this.cbZipInvioce = new DevExpress.XtraEditors.CheckEdit();
            this.cbReportAlreadyExported = new DevExpress.XtraEditors.CheckEdit();
            this.cbAbilitaElabNotif = new DevExpress.XtraEditors.CheckEdit();
            this.cbSplitFESummary = new DevExpress.XtraEditors.CheckEdit();
            this.cbSelectCSForced = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl15 = new DevExpress.XtraEditors.LabelControl();
            this.rgTipoDocExport = new DevExpress.XtraEditors.RadioGroup();
            this.groupControlDocPassivi = new DevExpress.XtraEditors.GroupControl();
            this.cbConfermaCont = new DevExpress.XtraEditors.CheckEdit();
            this.cbAbilitaCambiaStatoPerUtente = new DevExpress.XtraEditors.CheckEdit();
            this.cbContabPerUtente = new DevExpress.XtraEditors.CheckEdit();
            this.xtraTabPage2 = new DevExpress.XtraTab.XtraTabPage();
            this.groupControlMailSDI = new DevExpress.XtraEditors.GroupControl();
            this.lSDIPrimoInvio = new DevExpress.XtraEditors.LabelControl();
            this.edSDIPec1Invio = new DevExpress.XtraEditors.TextEdit();
            this.lSDIStandard = new DevExpress.XtraEditors.LabelControl();
            this.edSDIPecStd = new DevExpress.XtraEditors.TextEdit();
            this.tabControlEmail = new DevExpress.XtraTab.XtraTabControl();
            this.tabMailDitta = new DevExpress.XtraTab.XtraTabPage();
            this.groupControlMailServer1 = new DevExpress.XtraEditors.GroupControl();
            this.lImap1 = new DevExpress.XtraEditors.LabelControl();
            this.edImap1 = new DevExpress.XtraEditors.TextEdit();
            this.lPortImap1 = new DevExpress.XtraEditors.LabelControl();
            this.edImapPort1 = new DevExpress.XtraEditors.SpinEdit();
            this.lSmtp1 = new DevExpress.XtraEditors.LabelControl();
            this.edSmtp1 = new DevExpress.XtraEditors.TextEdit();
            this.lPortSmtp1 = new DevExpress.XtraEditors.LabelControl();
            this.edSmtpPort1 = new DevExpress.XtraEditors.SpinEdit();
            this.cbDelMsgSrv1 = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl14 = new DevExpress.XtraEditors.LabelControl();
            this.cbProtocol = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lUserMail1 = new DevExpress.XtraEditors.LabelControl();
            this.edMailUser1 = new DevExpress.XtraEditors.TextEdit();
            this.lPwdMail1 = new DevExpress.XtraEditors.LabelControl();
            this.edMailPwd1 = new DevExpress.XtraEditors.TextEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.edMailAddrPrincipale = new DevExpress.XtraEditors.TextEdit();
            this.lEmailDownlPath = new DevExpress.XtraEditors.LabelControl();
            this.cbEMailPathDownl = new DevExpress.XtraEditors.ComboBoxEdit();
            this.btEMailDownlPath = new DevExpress.XtraEditors.SimpleButton();
            this.tabMailDedicata = new DevExpress.XtraTab.XtraTabPage();
            this.groupControlMailServer2 = new DevExpress.XtraEditors.GroupControl();
            this.lImap2 = new DevExpress.XtraEditors.LabelControl();
            this.edImap2 = new DevExpress.XtraEditors.TextEdit();
            this.lPortImap2 = new DevExpress.XtraEditors.LabelControl();
            this.edImapPort2 = new DevExpress.XtraEditors.SpinEdit();
            this.lSmtp2 = new DevExpress.XtraEditors.LabelControl();
            this.edSmtp2 = new DevExpress.XtraEditors.TextEdit();
            this.lPortSmtp2 = new DevExpress.XtraEditors.LabelControl();
            this.edSmtpPort2 = new DevExpress.XtraEditors.SpinEdit();
            this.cbDelMsgSrv2 = new DevExpress.XtraEditors.CheckEdit();
            this.lUserMail2 = new DevExpress.XtraEditors.LabelControl();
            this.edMailUser2 = new DevExpress.XtraEditors.TextEdit();
            this.lPwdMail2 = new DevExpress.XtraEditors.LabelControl();
            this.edMailPwd2 = new DevExpress.XtraEditors.TextEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.edMailAddrSecordaria = new DevExpress.XtraEditors.TextEdit();
            this.xtraTabPageVARHUB = new DevExpress.XtraTab.XtraTabPage();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.btPathFEVarHub = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl5 = new DevExpress.XtraEditors.LabelControl();
            this.btPathNotifVARHUB = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl6 = new DevExpress.XtraEditors.LabelControl();
            this.btPathFRnotifVARHUB = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl12 = new DevExpress.XtraEditors.LabelControl();
            this.edVARHUBDownlPath = new DevExpress.XtraEditors.ButtonEdit();
            this.cbVarHubSign = new DevExpress.XtraEditors.CheckEdit();
            this.cbSendToVHub = new DevExpress.XtraEditors.CheckEdit();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.labelControl10 = new DevExpress.XtraEditors.LabelControl();
            this.edIPServiceVARHUB = new DevExpress.XtraEditors.TextEdit();
            this.labelControl11 = new DevExpress.XtraEditors.LabelControl();
            this.edPortaServizioVARHUB = new DevExpress.XtraEditors.SpinEdit();
            this.xtraTabGenericHUB = new DevExpress.XtraTab.XtraTabPage();
            this.labelControl8 = new DevExpress.XtraEditors.LabelControl();
            this.btFEpathHUB = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl7 = new DevExpress.XtraEditors.LabelControl();
            this.btFRNotifHUB = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl9 = new DevExpress.XtraEditors.LabelControl();
            this.edGenHUBMaxXMLSize = new DevExpress.XtraEditors.SpinEdit();
            this.cbGenericHUBSign = new DevExpress.XtraEditors.CheckEdit();
            this.cbSendToHub = new DevExpress.XtraEditors.CheckEdit();
            this.xtraTabConservazVH = new DevExpress.XtraTab.XtraTabPage();
            this.labelControl17 = new DevExpress.XtraEditors.LabelControl();
            this.edConsSostOUTdir = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl18 = new DevExpress.XtraEditors.LabelControl();
            this.edConsSostRiceVHdir = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl16 = new DevExpress.XtraEditors.LabelControl();
            this.edConsSostESITOdir = new DevExpress.XtraEditors.ButtonEdit();
            this.cbConsSostBackup = new DevExpress.XtraEditors.CheckEdit();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.xtraFolderBrowserDialog1 = new DevExpress.XtraEditors.XtraFolderBrowserDialog(this.components);
            this.dxValidationProvider1 = new DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider(this.components);
            this.imapServer1 = new SolraLix.IMAPServer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.xtraTabControl1.SuspendLayout();
            this.xtraTabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.xtcDatiGenerali)).BeginInit();
            this.xtcDatiGenerali.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelControl2)).BeginInit();
            this.flyoutPanelControl2.SuspendLayout();
            this.xtpDatiComuni.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rgChannelType.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edNumMaxReordView.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbSaveMail.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.rgSaveAs.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathEml.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupCtrlStyleSheet)).BeginInit();
            this.groupCtrlStyleSheet.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rgStyleSheet.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbStyleSheetKind.Properties)).BeginInit();
            this.xtpOpzioni.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbSendNoSignInvoice.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbZipInvioce.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbReportAlreadyExported.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbAbilitaElabNotif.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSplitFESummary.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSelectCSForced.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.rgTipoDocExport.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlDocPassivi)).BeginInit();
            this.groupControlDocPassivi.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbConfermaCont.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbAbilitaCambiaStatoPerUtente.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbContabPerUtente.Properties)).BeginInit();
            this.xtraTabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailSDI)).BeginInit();
            this.groupControlMailSDI.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPec1Invio.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPecStd.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControlEmail)).BeginInit();
            this.tabControlEmail.SuspendLayout();
            this.tabMailDitta.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer1)).BeginInit();
            this.groupControlMailServer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edImap1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProtocol.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailAddrPrincipale.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbEMailPathDownl.Properties)).BeginInit();
            this.tabMailDedicata.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer2)).BeginInit();
            this.groupControlMailServer2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edImap2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailAddrSecordaria.Properties)).BeginInit();
            this.xtraTabPageVARHUB.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btPathFEVarHub.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathNotifVARHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathFRnotifVARHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edVARHUBDownlPath.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbVarHubSign.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSendToVHub.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edIPServiceVARHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edPortaServizioVARHUB.Properties)).BeginInit();
            this.xtraTabGenericHUB.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btFEpathHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btFRNotifHUB.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edGenHUBMaxXMLSize.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbGenericHUBSign.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSendToHub.Properties)).BeginInit();
            this.xtraTabConservazVH.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edConsSostOUTdir.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edConsSostRiceVHdir.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edConsSostESITOdir.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbConsSostBackup.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.btOK);
            this.panelControl1.Controls.Add(this.btCancel);
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl1.Location = new System.Drawing.Point(0, 488);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(600, 32);
            this.panelControl1.TabIndex = 1;
            // 
            // btOK
            // 
            this.btOK.Dock = System.Windows.Forms.DockStyle.Right;
            this.btOK.Location = new System.Drawing.Point(450, 0);
            this.btOK.Name = "btOK";
            this.btOK.Size = new System.Drawing.Size(75, 32);
            this.btOK.TabIndex = 0;
            this.btOK.Text = "Salva";
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            this.btCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btCancel.Location = new System.Drawing.Point(525, 0);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 32);
            this.btCancel.TabIndex = 1;
            this.btCancel.Text = "Annulla";
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtraTabControl1.Location = new System.Drawing.Point(0, 0);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.SelectedTabPage = this.xtraTabPage1;
            this.xtraTabControl1.Size = new System.Drawing.Size(600, 488);
            this.xtraTabControl1.TabIndex = 0;
            this.xtraTabControl1.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xtraTabPage1,
            this.xtraTabPage2,
            this.xtraTabPageVARHUB,
            this.xtraTabGenericHUB,
            this.xtraTabConservazVH});
            // 
            // xtraTabPage1
            // 
            this.xtraTabPage1.Controls.Add(this.xtcDatiGenerali);
            this.xtraTabPage1.Controls.Add(this.flyoutPanelControl2);
            this.xtraTabPage1.Name = "xtraTabPage1";
            this.xtraTabPage1.Size = new System.Drawing.Size(594, 460);
            this.xtraTabPage1.Text = "Generale";
            // 
            // xtcDatiGenerali
            // 
            this.xtcDatiGenerali.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtcDatiGenerali.Location = new System.Drawing.Point(0, 0);
            this.xtcDatiGenerali.Name = "xtcDatiGenerali";
            this.xtcDatiGenerali.SelectedTabPage = this.xtpDatiComuni;
            this.xtcDatiGenerali.Size = new System.Drawing.Size(594, 460);
            this.xtcDatiGenerali.TabIndex = 0;
            this.xtcDatiGenerali.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xtpDatiComuni,
            this.xtpOpzioni});
            // 
            // xtpDatiComuni
            // 
            this.xtpDatiComuni.Controls.Add(this.rgChannelType);
            this.xtpDatiComuni.Controls.Add(this.labelControl13);
            this.xtpDatiComuni.Controls.Add(this.edNumMaxReordView);
            this.xtpDatiComuni.Controls.Add(this.groupControl1);
            this.xtpDatiComuni.Controls.Add(this.groupCtrlStyleSheet);
            this.xtpDatiComuni.Name = "xtpDatiComuni";
            this.xtpDatiComuni.Size = new System.Drawing.Size(588, 432);
            this.xtpDatiComuni.Text = "Dati comuni";
            // 
            // rgChannelType
            // 
            this.rgChannelType.EditValue = 0;
            this.rgChannelType.Location = new System.Drawing.Point(8, 8);
            this.rgChannelType.Name = "rgChannelType";
            this.rgChannelType.Properties.Columns = 3;
            this.rgChannelType.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Trasmissione tramite PEC"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Trasmissione tramite Var Hub"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(2, "Trasmissione tramite HUB generico")});
            this.rgChannelType.Size = new System.Drawing.Size(570, 30);
            this.rgChannelType.TabIndex = 0;
            this.rgChannelType.SelectedIndexChanged += new System.EventHandler(this.radioGroup1_SelectedIndexChanged);
            // 
            // labelControl13
            // 
            this.labelControl13.Location = new System.Drawing.Point(10, 51);
            this.labelControl13.Name = "labelControl13";
            this.labelControl13.TabIndex = 1;
            this.labelControl13.Text = "Numero max record nei cruscotti";
            // 
            // edNumMaxReordView
            // 
            this.edNumMaxReordView.EditValue = new decimal(new int[] {
            300,
            0,
            0,
            0});
            this.edNumMaxReordView.Location = new System.Drawing.Point(200, 48);
            this.edNumMaxReordView.Name = "edNumMaxReordView";
            this.edNumMaxReordView.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edNumMaxReordView.Properties.IsFloatValue = false;
            this.edNumMaxReordView.Properties.Mask.EditMask = "N00";
            this.edNumMaxReordView.Size = new System.Drawing.Size(90, 20);
            this.edNumMaxReordView.TabIndex = 2;
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.cbSaveMail);
            this.groupControl1.Controls.Add(this.rgSaveAs);
            this.groupControl1.Controls.Add(this.labelControl1);
            this.groupControl1.Controls.Add(this.btPathEml);
            this.groupControl1.Location = new System.Drawing.Point(8, 80);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(570, 112);
            this.groupControl1.TabIndex = 3;
            this.groupControl1.Text = "Copia delle email inviate";
            // 
            // cbSaveMail
            // 
            this.cbSaveMail.Location = new System.Drawing.Point(8, 26);
            this.cbSaveMail.Name = "cbSaveMail";
            this.cbSaveMail.Properties.Caption = "Salva una copia delle email inviate";
            this.cbSaveMail.Size = new System.Drawing.Size(400, 19);
            this.cbSaveMail.TabIndex = 0;
            // 
            // rgSaveAs
            // 
            this.rgSaveAs.EditValue = 0;
            this.rgSaveAs.Location = new System.Drawing.Point(8, 50);
            this.rgSaveAs.Name = "rgSaveAs";
            this.rgSaveAs.Properties.Columns = 2;
            this.rgSaveAs.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Su file (.eml)"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Nel database")});
            this.rgSaveAs.Size = new System.Drawing.Size(400, 26);
            this.rgSaveAs.TabIndex = 1;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(10, 86);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.TabIndex = 2;
            this.labelControl1.Text = "Cartella file .eml";
            // 
            // btPathEml
            // 
            this.btPathEml.Location = new System.Drawing.Point(120, 83);
            this.btPathEml.Name = "btPathEml";
            this.btPathEml.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.btPathEml.Size = new System.Drawing.Size(440, 20);
            this.btPathEml.TabIndex = 3;
            this.btPathEml.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.btPathEml.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // groupCtrlStyleSheet
            // 
            this.groupCtrlStyleSheet.Controls.Add(this.rgStyleSheet);
            this.groupCtrlStyleSheet.Controls.Add(this.cbStyleSheetKind);
            this.groupCtrlStyleSheet.Location = new System.Drawing.Point(8, 200);
            this.groupCtrlStyleSheet.Name = "groupCtrlStyleSheet";
            this.groupCtrlStyleSheet.Size = new System.Drawing.Size(570, 84);
            this.groupCtrlStyleSheet.TabIndex = 4;
            this.groupCtrlStyleSheet.Text = "Foglio di stile per la visualizzazione delle fatture";
            // 
            // rgStyleSheet
            // 
            this.rgStyleSheet.EditValue = 0;
            this.rgStyleSheet.Location = new System.Drawing.Point(8, 26);
            this.rgStyleSheet.Name = "rgStyleSheet";
            this.rgStyleSheet.Properties.Columns = 1;
            this.rgStyleSheet.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Chiedi quale foglio di stile usare"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Usa il foglio di stile predefinito")});
            this.rgStyleSheet.Size = new System.Drawing.Size(260, 50);
            this.rgStyleSheet.TabIndex = 0;
            // 
            // cbStyleSheetKind
            // 
            this.cbStyleSheetKind.Location = new System.Drawing.Point(280, 53);
            this.cbStyleSheetKind.Name = "cbStyleSheetKind";
            this.cbStyleSheetKind.Properties.AutoComplete = false;
            this.cbStyleSheetKind.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbStyleSheetKind.Properties.Items.AddRange(new object[] {
            "Generale",
            "Agenzia delle Entrate",
            "Var Hub",
            "Personalizzato"});
            this.cbStyleSheetKind.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbStyleSheetKind.Size = new System.Drawing.Size(280, 20);
            this.cbStyleSheetKind.TabIndex = 1;
            // 
            // xtpOpzioni
            // 
            this.xtpOpzioni.Controls.Add(this.cbSendNoSignInvoice);
            this.xtpOpzioni.Controls.Add(this.cbZipInvioce);
            this.xtpOpzioni.Controls.Add(this.cbReportAlreadyExported);
            this.xtpOpzioni.Controls.Add(this.cbAbilitaElabNotif);
            this.xtpOpzioni.Controls.Add(this.cbSplitFESummary);
            this.xtpOpzioni.Controls.Add(this.cbSelectCSForced);
            this.xtpOpzioni.Controls.Add(this.labelControl15);
            this.xtpOpzioni.Controls.Add(this.rgTipoDocExport);
            this.xtpOpzioni.Controls.Add(this.groupControlDocPassivi);
            this.xtpOpzioni.Name = "xtpOpzioni";
            this.xtpOpzioni.Size = new System.Drawing.Size(588, 432);
            this.xtpOpzioni.Text = "Opzioni";
            // 
            // cbSendNoSignInvoice
            // 
            this.cbSendNoSignInvoice.Location = new System.Drawing.Point(8, 10);
            this.cbSendNoSignInvoice.Name = "cbSendNoSignInvoice";
            this.cbSendNoSignInvoice.Properties.Caption = "Invia le fatture B2B sempre non firmate";
            this.cbSendNoSignInvoice.Size = new System.Drawing.Size(560, 19);
            this.cbSendNoSignInvoice.TabIndex = 0;
            // 
            // cbZipInvioce
            // 
            this.cbZipInvioce.Location = new System.Drawing.Point(8, 34);
            this.cbZipInvioce.Name = "cbZipInvioce";
            this.cbZipInvioce.Properties.Caption = "Comprimi in un file zip l'invio di fatture multiple";
            this.cbZipInvioce.Size = new System.Drawing.Size(560, 19);
            this.cbZipInvioce.TabIndex = 1;
            // 
            // cbReportAlreadyExported
            // 
            this.cbReportAlreadyExported.Location = new System.Drawing.Point(8, 58);
            this.cbReportAlreadyExported.Name = "cbReportAlreadyExported";
            this.cbReportAlreadyExported.Properties.Caption = "Segnala i documenti già esportati";
            this.cbReportAlreadyExported.Size = new System.Drawing.Size(560, 19);
            this.cbReportAlreadyExported.TabIndex = 2;
            // 
            // cbAbilitaElabNotif
            // 
            this.cbAbilitaElabNotif.Location = new System.Drawing.Point(8, 82);
            this.cbAbilitaElabNotif.Name = "cbAbilitaElabNotif";
            this.cbAbilitaElabNotif.Properties.Caption = "Attiva elaborazione automatica delle notifiche";
            this.cbAbilitaElabNotif.Size = new System.Drawing.Size(560, 19);
            this.cbAbilitaElabNotif.TabIndex = 3;
            // 
            // cbSplitFESummary
            // 
            this.cbSplitFESummary.Location = new System.Drawing.Point(8, 106);
            this.cbSplitFESummary.Name = "cbSplitFESummary";
            this.cbSplitFESummary.Properties.Caption = "Suddividi il sommario e il grafico FE in B2B/B2C e B2G";
            this.cbSplitFESummary.Size = new System.Drawing.Size(560, 19);
            this.cbSplitFESummary.TabIndex = 4;
            // 
            // cbSelectCSForced
            // 
            this.cbSelectCSForced.Location = new System.Drawing.Point(8, 130);
            this.cbSelectCSForced.Name = "cbSelectCSForced";
            this.cbSelectCSForced.Properties.Caption = "Forza la ricerca sensibile a maiuscole/minuscole nelle selezioni";
            this.cbSelectCSForced.Size = new System.Drawing.Size(560, 19);
            this.cbSelectCSForced.TabIndex = 5;
            // 
            // labelControl15
            // 
            this.labelControl15.Location = new System.Drawing.Point(10, 163);
            this.labelControl15.Name = "labelControl15";
            this.labelControl15.TabIndex = 6;
            this.labelControl15.Text = "Documenti da esportare";
            // 
            // rgTipoDocExport
            // 
            this.rgTipoDocExport.EditValue = 0;
            this.rgTipoDocExport.Location = new System.Drawing.Point(160, 157);
            this.rgTipoDocExport.Name = "rgTipoDocExport";
            this.rgTipoDocExport.Properties.Columns = 3;
            this.rgTipoDocExport.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Solo XML"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "P7M (o XML)"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(2, "XML e P7M")});
            this.rgTipoDocExport.Size = new System.Drawing.Size(418, 26);
            this.rgTipoDocExport.TabIndex = 7;
            // 
            // groupControlDocPassivi
            // 
            this.groupControlDocPassivi.Controls.Add(this.cbConfermaCont);
            this.groupControlDocPassivi.Controls.Add(this.cbAbilitaCambiaStatoPerUtente);
            this.groupControlDocPassivi.Controls.Add(this.cbContabPerUtente);
            this.groupControlDocPassivi.Location = new System.Drawing.Point(8, 192);
            this.groupControlDocPassivi.Name = "groupControlDocPassivi";
            this.groupControlDocPassivi.Size = new System.Drawing.Size(570, 102);
            this.groupControlDocPassivi.TabIndex = 8;
            this.groupControlDocPassivi.Text = "Documenti passivi";
            // 
            // cbConfermaCont
            // 
            this.cbConfermaCont.Location = new System.Drawing.Point(8, 26);
            this.cbConfermaCont.Name = "cbConfermaCont";
            this.cbConfermaCont.Properties.Caption = "Abilita conferma da contab. doc. pass.";
            this.cbConfermaCont.Size = new System.Drawing.Size(550, 19);
            this.cbConfermaCont.TabIndex = 0;
            this.cbConfermaCont.CheckedChanged += new System.EventHandler(this.cbConfermaCont_CheckedChanged);
            // 
            // cbAbilitaCambiaStatoPerUtente
            // 
            this.cbAbilitaCambiaStatoPerUtente.Location = new System.Drawing.Point(8, 50);
            this.cbAbilitaCambiaStatoPerUtente.Name = "cbAbilitaCambiaStatoPerUtente";
            this.cbAbilitaCambiaStatoPerUtente.Properties.Caption = "Abilita gestione Cambia stato fatt. per utente";
            this.cbAbilitaCambiaStatoPerUtente.Size = new System.Drawing.Size(550, 19);
            this.cbAbilitaCambiaStatoPerUtente.TabIndex = 1;
            this.cbAbilitaCambiaStatoPerUtente.CheckedChanged += new System.EventHandler(this.cbAbilitaCambiaStatoPerUtente_CheckedChanged);
            // 
            // cbContabPerUtente
            // 
            this.cbContabPerUtente.Location = new System.Drawing.Point(8, 74);
            this.cbContabPerUtente.Name = "cbContabPerUtente";
            this.cbContabPerUtente.Properties.Caption = "Abilita contabiliz. per utente";
            this.cbContabPerUtente.Size = new System.Drawing.Size(550, 19);
            this.cbContabPerUtente.TabIndex = 2;
            this.cbContabPerUtente.CheckedChanged += new System.EventHandler(this.cbAbilitaCambiaStatoPerUtente_CheckedChanged);
            // 
            // flyoutPanelControl2
            // 
            this.flyoutPanelControl2.Location = new System.Drawing.Point(0, 0);
            this.flyoutPanelControl2.Name = "flyoutPanelControl2";
            this.flyoutPanelControl2.Size = new System.Drawing.Size(10, 10);
            this.flyoutPanelControl2.TabIndex = 1;
            this.flyoutPanelControl2.Visible = false;
            // 
            // xtraTabPage2
            // 
            this.xtraTabPage2.Controls.Add(this.groupControlMailSDI);
            this.xtraTabPage2.Controls.Add(this.tabControlEmail);
            this.xtraTabPage2.Name = "xtraTabPage2";
            this.xtraTabPage2.Size = new System.Drawing.Size(594, 460);
            this.xtraTabPage2.Text = "PEC";
            // 
            // groupControlMailSDI
            // 
            this.groupControlMailSDI.Controls.Add(this.lSDIPrimoInvio);
            this.groupControlMailSDI.Controls.Add(this.edSDIPec1Invio);
            this.groupControlMailSDI.Controls.Add(this.lSDIStandard);
            this.groupControlMailSDI.Controls.Add(this.edSDIPecStd);
            this.groupControlMailSDI.Location = new System.Drawing.Point(8, 8);
            this.groupControlMailSDI.Name = "groupControlMailSDI";
            this.groupControlMailSDI.Size = new System.Drawing.Size(578, 82);
            this.groupControlMailSDI.TabIndex = 0;
            this.groupControlMailSDI.Text = "Indirizzi PEC del Sistema di Interscambio (SdI)";
            // 
            // lSDIPrimoInvio
            // 
            this.lSDIPrimoInvio.Location = new System.Drawing.Point(10, 31);
            this.lSDIPrimoInvio.Name = "lSDIPrimoInvio";
            this.lSDIPrimoInvio.TabIndex = 0;
            this.lSDIPrimoInvio.Text = "Primo invio";
            // 
            // edSDIPec1Invio
            // 
            this.edSDIPec1Invio.Location = new System.Drawing.Point(120, 28);
            this.edSDIPec1Invio.Name = "edSDIPec1Invio";
            this.edSDIPec1Invio.Size = new System.Drawing.Size(448, 20);
            this.edSDIPec1Invio.TabIndex = 1;
            // 
            // lSDIStandard
            // 
            this.lSDIStandard.Location = new System.Drawing.Point(10, 57);
            this.lSDIStandard.Name = "lSDIStandard";
            this.lSDIStandard.TabIndex = 2;
            this.lSDIStandard.Text = "Invio standard";
            // 
            // edSDIPecStd
            // 
            this.edSDIPecStd.Location = new System.Drawing.Point(120, 54);
            this.edSDIPecStd.Name = "edSDIPecStd";
            this.edSDIPecStd.Size = new System.Drawing.Size(448, 20);
            this.edSDIPecStd.TabIndex = 3;
            // 
            // tabControlEmail
            // 
            this.tabControlEmail.Location = new System.Drawing.Point(8, 98);
            this.tabControlEmail.Name = "tabControlEmail";
            this.tabControlEmail.SelectedTabPage = this.tabMailDitta;
            this.tabControlEmail.Size = new System.Drawing.Size(578, 354);
            this.tabControlEmail.TabIndex = 1;
            this.tabControlEmail.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.tabMailDitta,
            this.tabMailDedicata});
            // 
            // tabMailDitta
            // 
            this.tabMailDitta.Controls.Add(this.groupControlMailServer1);
            this.tabMailDitta.Controls.Add(this.lUserMail1);
            this.tabMailDitta.Controls.Add(this.edMailUser1);
            this.tabMailDitta.Controls.Add(this.lPwdMail1);
            this.tabMailDitta.Controls.Add(this.edMailPwd1);
            this.tabMailDitta.Controls.Add(this.labelControl2);
            this.tabMailDitta.Controls.Add(this.edMailAddrPrincipale);
            this.tabMailDitta.Controls.Add(this.lEmailDownlPath);
            this.tabMailDitta.Controls.Add(this.cbEMailPathDownl);
            this.tabMailDitta.Controls.Add(this.btEMailDownlPath);
            this.tabMailDitta.Name = "tabMailDitta";
            this.tabMailDitta.Size = new System.Drawing.Size(572, 326);
            this.tabMailDitta.Text = "Casella PEC principale";
            // 
            // groupControlMailServer1
            // 
            this.groupControlMailServer1.Controls.Add(this.lImap1);
            this.groupControlMailServer1.Controls.Add(this.edImap1);
            this.groupControlMailServer1.Controls.Add(this.lPortImap1);
            this.groupControlMailServer1.Controls.Add(this.edImapPort1);
            this.groupControlMailServer1.Controls.Add(this.lSmtp1);
            this.groupControlMailServer1.Controls.Add(this.edSmtp1);
            this.groupControlMailServer1.Controls.Add(this.lPortSmtp1);
            this.groupControlMailServer1.Controls.Add(this.edSmtpPort1);
            this.groupControlMailServer1.Controls.Add(this.cbDelMsgSrv1);
            this.groupControlMailServer1.Controls.Add(this.labelControl14);
            this.groupControlMailServer1.Controls.Add(this.cbProtocol);
            this.groupControlMailServer1.Location = new System.Drawing.Point(8, 8);
            this.groupControlMailServer1.Name = "groupControlMailServer1";
            this.groupControlMailServer1.Size = new System.Drawing.Size(556, 112);
            this.groupControlMailServer1.TabIndex = 0;
            this.groupControlMailServer1.Text = "Mail server";
            // 
            // lImap1
            // 
            this.lImap1.Location = new System.Drawing.Point(10, 32);
            this.lImap1.Name = "lImap1";
            this.lImap1.TabIndex = 0;
            this.lImap1.Text = "Imap";
            // 
            // edImap1
            // 
            this.edImap1.Location = new System.Drawing.Point(70, 29);
            this.edImap1.Name = "edImap1";
            this.edImap1.Size = new System.Drawing.Size(300, 20);
            this.edImap1.TabIndex = 1;
            // 
            // lPortImap1
            // 
            this.lPortImap1.Location = new System.Drawing.Point(390, 32);
            this.lPortImap1.Name = "lPortImap1";
            this.lPortImap1.TabIndex = 2;
            this.lPortImap1.Text = "Porta";
            // 
            // edImapPort1
            // 
            this.edImapPort1.EditValue = new decimal(new int[] {
            993,
            0,
            0,
            0});
            this.edImapPort1.Location = new System.Drawing.Point(450, 29);
            this.edImapPort1.Name = "edImapPort1";
            this.edImapPort1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edImapPort1.Properties.IsFloatValue = false;
            this.edImapPort1.Properties.Mask.EditMask = "N00";
            this.edImapPort1.Properties.MaxValue = new decimal(new int[] {
            65535,
            0,
            0,
            0});
            this.edImapPort1.Size = new System.Drawing.Size(96, 20);
            this.edImapPort1.TabIndex = 3;
            // 
            // lSmtp1
            // 
            this.lSmtp1.Location = new System.Drawing.Point(10, 58);
            this.lSmtp1.Name = "lSmtp1";
            this.lSmtp1.TabIndex = 4;
            this.lSmtp1.Text = "Smtp";
            // 
            // edSmtp1
            // 
            this.edSmtp1.Location = new System.Drawing.Point(70, 55);
            this.edSmtp1.Name = "edSmtp1";
            this.edSmtp1.Size = new System.Drawing.Size(300, 20);
            this.edSmtp1.TabIndex = 5;
            // 
            // lPortSmtp1
            // 
            this.lPortSmtp1.Location = new System.Drawing.Point(390, 58);
            this.lPortSmtp1.Name = "lPortSmtp1";
            this.lPortSmtp1.TabIndex = 6;
            this.lPortSmtp1.Text = "Porta";
            // 
            // edSmtpPort1
            // 
            this.edSmtpPort1.EditValue = new decimal(new int[] {
            465,
            0,
            0,
            0});
            this.edSmtpPort1.Location = new System.Drawing.Point(450, 55);
            this.edSmtpPort1.Name = "edSmtpPort1";
            this.edSmtpPort1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edSmtpPort1.Properties.IsFloatValue = false;
            this.edSmtpPort1.Properties.Mask.EditMask = "N00";
            this.edSmtpPort1.Properties.MaxValue = new decimal(new int[] {
            65535,
            0,
            0,
            0});
            this.edSmtpPort1.Size = new System.Drawing.Size(96, 20);
            this.edSmtpPort1.TabIndex = 7;
            // 
            // cbDelMsgSrv1
            // 
            this.cbDelMsgSrv1.Location = new System.Drawing.Point(8, 84);
            this.cbDelMsgSrv1.Name = "cbDelMsgSrv1";
            this.cbDelMsgSrv1.Properties.Caption = "Cancella dal server i messaggi ricevuti";
            this.cbDelMsgSrv1.Size = new System.Drawing.Size(300, 19);
            this.cbDelMsgSrv1.TabIndex = 8;
            // 
            // labelControl14
            // 
            this.labelControl14.Location = new System.Drawing.Point(390, 86);
            this.labelControl14.Name = "labelControl14";
            this.labelControl14.TabIndex = 9;
            this.labelControl14.Text = "Protocollo";
            // 
            // cbProtocol
            // 
            this.cbProtocol.Location = new System.Drawing.Point(450, 83);
            this.cbProtocol.Name = "cbProtocol";
            this.cbProtocol.Properties.AutoComplete = false;
            this.cbProtocol.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbProtocol.Properties.Items.AddRange(new object[] {
            "Default",
            "None",
            "SSL2",
            "SSL3",
            "TLS",
            "TLS11",
            "TLS12"});
            this.cbProtocol.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbProtocol.Size = new System.Drawing.Size(96, 20);
            this.cbProtocol.TabIndex = 10;
            // 
            // lUserMail1
            // 
            this.lUserMail1.Location = new System.Drawing.Point(16, 135);
            this.lUserMail1.Name = "lUserMail1";
            this.lUserMail1.TabIndex = 1;
            this.lUserMail1.Text = "Utente";
            // 
            // edMailUser1
            // 
            this.edMailUser1.Location = new System.Drawing.Point(120, 132);
            this.edMailUser1.Name = "edMailUser1";
            this.edMailUser1.Size = new System.Drawing.Size(444, 20);
            this.edMailUser1.TabIndex = 2;
            // 
            // lPwdMail1
            // 
            this.lPwdMail1.Location = new System.Drawing.Point(16, 161);
            this.lPwdMail1.Name = "lPwdMail1";
            this.lPwdMail1.TabIndex = 3;
            this.lPwdMail1.Text = "Password";
            // 
            // edMailPwd1
            // 
            this.edMailPwd1.Location = new System.Drawing.Point(120, 158);
            this.edMailPwd1.Name = "edMailPwd1";
            this.edMailPwd1.Properties.PasswordChar = '•';
            this.edMailPwd1.Size = new System.Drawing.Size(444, 20);
            this.edMailPwd1.TabIndex = 4;
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(16, 187);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.TabIndex = 5;
            this.labelControl2.Text = "Email";
            // 
            // edMailAddrPrincipale
            // 
            this.edMailAddrPrincipale.Location = new System.Drawing.Point(120, 184);
            this.edMailAddrPrincipale.Name = "edMailAddrPrincipale";
            this.edMailAddrPrincipale.Size = new System.Drawing.Size(444, 20);
            this.edMailAddrPrincipale.TabIndex = 6;
            // 
            // lEmailDownlPath
            // 
            this.lEmailDownlPath.Location = new System.Drawing.Point(16, 213);
            this.lEmailDownlPath.Name = "lEmailDownlPath";
            this.lEmailDownlPath.TabIndex = 7;
            this.lEmailDownlPath.Text = "Cartella download";
            // 
            // cbEMailPathDownl
            // 
            this.cbEMailPathDownl.Location = new System.Drawing.Point(120, 210);
            this.cbEMailPathDownl.Name = "cbEMailPathDownl";
            this.cbEMailPathDownl.Enabled = false;
            this.cbEMailPathDownl.Properties.AutoComplete = false;
            this.cbEMailPathDownl.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbEMailPathDownl.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbEMailPathDownl.Size = new System.Drawing.Size(354, 20);
            this.cbEMailPathDownl.TabIndex = 8;
            // 
            // btEMailDownlPath
            // 
            this.btEMailDownlPath.Location = new System.Drawing.Point(480, 209);
            this.btEMailDownlPath.Name = "btEMailDownlPath";
            this.btEMailDownlPath.Size = new System.Drawing.Size(84, 22);
            this.btEMailDownlPath.TabIndex = 9;
            this.btEMailDownlPath.Text = "Leggi cartelle";
            this.btEMailDownlPath.Click += new System.EventHandler(this.cbEMailDownlPath_Click);
            // 
            // tabMailDedicata
            // 
            this.tabMailDedicata.Controls.Add(this.groupControlMailServer2);
            this.tabMailDedicata.Controls.Add(this.lUserMail2);
            this.tabMailDedicata.Controls.Add(this.edMailUser2);
            this.tabMailDedicata.Controls.Add(this.lPwdMail2);
            this.tabMailDedicata.Controls.Add(this.edMailPwd2);
            this.tabMailDedicata.Controls.Add(this.labelControl3);
            this.tabMailDedicata.Controls.Add(this.edMailAddrSecordaria);
            this.tabMailDedicata.Name = "tabMailDedicata";
            this.tabMailDedicata.Size = new System.Drawing.Size(572, 326);
            this.tabMailDedicata.Text = "Casella PEC secondaria";
            // 
            // groupControlMailServer2
            // 
            this.groupControlMailServer2.Controls.Add(this.lImap2);
            this.groupControlMailServer2.Controls.Add(this.edImap2);
            this.groupControlMailServer2.Controls.Add(this.lPortImap2);
            this.groupControlMailServer2.Controls.Add(this.edImapPort2);
            this.groupControlMailServer2.Controls.Add(this.lSmtp2);
            this.groupControlMailServer2.Controls.Add(this.edSmtp2);
            this.groupControlMailServer2.Controls.Add(this.lPortSmtp2);
            this.groupControlMailServer2.Controls.Add(this.edSmtpPort2);
            this.groupControlMailServer2.Controls.Add(this.cbDelMsgSrv2);
            this.groupControlMailServer2.Location = new System.Drawing.Point(8, 8);
            this.groupControlMailServer2.Name = "groupControlMailServer2";
            this.groupControlMailServer2.Size = new System.Drawing.Size(556, 112);
            this.groupControlMailServer2.TabIndex = 0;
            this.groupControlMailServer2.Text = "Mail server";
            // 
            // lImap2
            // 
            this.lImap2.Location = new System.Drawing.Point(10, 32);
            this.lImap2.Name = "lImap2";
            this.lImap2.TabIndex = 0;
            this.lImap2.Text = "Imap";
            // 
            // edImap2
            // 
            this.edImap2.Location = new System.Drawing.Point(70, 29);
            this.edImap2.Name = "edImap2";
            this.edImap2.Size = new System.Drawing.Size(300, 20);
            this.edImap2.TabIndex = 1;
            // 
            // lPortImap2
            // 
            this.lPortImap2.Location = new System.Drawing.Point(390, 32);
            this.lPortImap2.Name = "lPortImap2";
            this.lPortImap2.TabIndex = 2;
            this.lPortImap2.Text = "Porta";
            // 
            // edImapPort2
            // 
            this.edImapPort2.EditValue = new decimal(new int[] {
            993,
            0,
            0,
            0});
            this.edImapPort2.Location = new System.Drawing.Point(450, 29);
            this.edImapPort2.Name = "edImapPort2";
            this.edImapPort2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edImapPort2.Properties.IsFloatValue = false;
            this.edImapPort2.Properties.Mask.EditMask = "N00";
            this.edImapPort2.Properties.MaxValue = new decimal(new int[] {
            65535,
            0,
            0,
            0});
            this.edImapPort2.Size = new System.Drawing.Size(96, 20);
            this.edImapPort2.TabIndex = 3;
            // 
            // lSmtp2
            // 
            this.lSmtp2.Location = new System.Drawing.Point(10, 58);
            this.lSmtp2.Name = "lSmtp2";
            this.lSmtp2.TabIndex = 4;
            this.lSmtp2.Text = "Smtp";
            // 
            // edSmtp2
            // 
            this.edSmtp2.Location = new System.Drawing.Point(70, 55);
            this.edSmtp2.Name = "edSmtp2";
            this.edSmtp2.Size = new System.Drawing.Size(300, 20);
            this.edSmtp2.TabIndex = 5;
            // 
            // lPortSmtp2
            // 
            this.lPortSmtp2.Location = new System.Drawing.Point(390, 58);
            this.lPortSmtp2.Name = "lPortSmtp2";
            this.lPortSmtp2.TabIndex = 6;
            this.lPortSmtp2.Text = "Porta";
            // 
            // edSmtpPort2
            // 
            this.edSmtpPort2.EditValue = new decimal(new int[] {
            465,
            0,
            0,
            0});
            this.edSmtpPort2.Location = new System.Drawing.Point(450, 55);
            this.edSmtpPort2.Name = "edSmtpPort2";
            this.edSmtpPort2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edSmtpPort2.Properties.IsFloatValue = false;
            this.edSmtpPort2.Properties.Mask.EditMask = "N00";
            this.edSmtpPort2.Properties.MaxValue = new decimal(new int[] {
            65535,
            0,
            0,
            0});
            this.edSmtpPort2.Size = new System.Drawing.Size(96, 20);
            this.edSmtpPort2.TabIndex = 7;
            // 
            // cbDelMsgSrv2
            // 
            this.cbDelMsgSrv2.Location = new System.Drawing.Point(8, 84);
            this.cbDelMsgSrv2.Name = "cbDelMsgSrv2";
            this.cbDelMsgSrv2.Properties.Caption = "Cancella dal server i messaggi ricevuti";
            this.cbDelMsgSrv2.Size = new System.Drawing.Size(300, 19);
            this.cbDelMsgSrv2.TabIndex = 8;
            // 
            // lUserMail2
            // 
            this.lUserMail2.Location = new System.Drawing.Point(16, 135);
            this.lUserMail2.Name = "lUserMail2";
            this.lUserMail2.TabIndex = 1;
            this.lUserMail2.Text = "Utente";
            // 
            // edMailUser2
            // 
            this.edMailUser2.Location = new System.Drawing.Point(120, 132);
            this.edMailUser2.Name = "edMailUser2";
            this.edMailUser2.Size = new System.Drawing.Size(444, 20);
            this.edMailUser2.TabIndex = 2;
            // 
            // lPwdMail2
            // 
            this.lPwdMail2.Location = new System.Drawing.Point(16, 161);
            this.lPwdMail2.Name = "lPwdMail2";
            this.lPwdMail2.TabIndex = 3;
            this.lPwdMail2.Text = "Password";
            // 
            // edMailPwd2
            // 
            this.edMailPwd2.Location = new System.Drawing.Point(120, 158);
            this.edMailPwd2.Name = "edMailPwd2";
            this.edMailPwd2.Properties.PasswordChar = '•';
            this.edMailPwd2.Size = new System.Drawing.Size(444, 20);
            this.edMailPwd2.TabIndex = 4;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(16, 187);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.TabIndex = 5;
            this.labelControl3.Text = "Email";
            // 
            // edMailAddrSecordaria
            // 
            this.edMailAddrSecordaria.Location = new System.Drawing.Point(120, 184);
            this.edMailAddrSecordaria.Name = "edMailAddrSecordaria";
            this.edMailAddrSecordaria.Size = new System.Drawing.Size(444, 20);
            this.edMailAddrSecordaria.TabIndex = 6;
            // 
            // xtraTabPageVARHUB
            // 
            this.xtraTabPageVARHUB.Controls.Add(this.labelControl4);
            this.xtraTabPageVARHUB.Controls.Add(this.btPathFEVarHub);
            this.xtraTabPageVARHUB.Controls.Add(this.labelControl5);
            this.xtraTabPageVARHUB.Controls.Add(this.btPathNotifVARHUB);
            this.xtraTabPageVARHUB.Controls.Add(this.labelControl6);
            this.xtraTabPageVARHUB.Controls.Add(this.btPathFRnotifVARHUB);
            this.xtraTabPageVARHUB.Controls.Add(this.labelControl12);
            this.xtraTabPageVARHUB.Controls.Add(this.edVARHUBDownlPath);
            this.xtraTabPageVARHUB.Controls.Add(this.cbVarHubSign);
            this.xtraTabPageVARHUB.Controls.Add(this.cbSendToVHub);
            this.xtraTabPageVARHUB.Controls.Add(this.groupControl2);
            this.xtraTabPageVARHUB.Name = "xtraTabPageVARHUB";
            this.xtraTabPageVARHUB.PageEnabled = false;
            this.xtraTabPageVARHUB.Size = new System.Drawing.Size(594, 460);
            this.xtraTabPageVARHUB.Text = "Var Hub";
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(10, 15);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.TabIndex = 0;
            this.labelControl4.Text = "Deposito fatture emesse";
            // 
            // btPathFEVarHub
            // 
            this.btPathFEVarHub.Location = new System.Drawing.Point(230, 12);
            this.btPathFEVarHub.Name = "btPathFEVarHub";
            this.btPathFEVarHub.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.btPathFEVarHub.Size = new System.Drawing.Size(354, 20);
            this.btPathFEVarHub.TabIndex = 1;
            this.btPathFEVarHub.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.btPathFEVarHub.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl5
            // 
            this.labelControl5.Location = new System.Drawing.Point(10, 41);
            this.labelControl5.Name = "labelControl5";
            this.labelControl5.TabIndex = 2;
            this.labelControl5.Text = "Deposito notifiche ricevute da Var Hub";
            // 
            // btPathNotifVARHUB
            // 
            this.btPathNotifVARHUB.Location = new System.Drawing.Point(230, 38);
            this.btPathNotifVARHUB.Name = "btPathNotifVARHUB";
            this.btPathNotifVARHUB.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.btPathNotifVARHUB.Size = new System.Drawing.Size(354, 20);
            this.btPathNotifVARHUB.TabIndex = 3;
            this.btPathNotifVARHUB.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.btPathNotifVARHUB.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl6
            // 
            this.labelControl6.Location = new System.Drawing.Point(10, 67);
            this.labelControl6.Name = "labelControl6";
            this.labelControl6.TabIndex = 4;
            this.labelControl6.Text = "Deposito fatture ricevute/notifiche SdI";
            // 
            // btPathFRnotifVARHUB
            // 
            this.btPathFRnotifVARHUB.Location = new System.Drawing.Point(230, 64);
            this.btPathFRnotifVARHUB.Name = "btPathFRnotifVARHUB";
            this.btPathFRnotifVARHUB.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.btPathFRnotifVARHUB.Size = new System.Drawing.Size(354, 20);
            this.btPathFRnotifVARHUB.TabIndex = 5;
            this.btPathFRnotifVARHUB.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.btPathFRnotifVARHUB.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl12
            // 
            this.labelControl12.Location = new System.Drawing.Point(10, 93);
            this.labelControl12.Name = "labelControl12";
            this.labelControl12.TabIndex = 6;
            this.labelControl12.Text = "Cartella download Var Hub";
            // 
            // edVARHUBDownlPath
            // 
            this.edVARHUBDownlPath.Location = new System.Drawing.Point(230, 90);
            this.edVARHUBDownlPath.Name = "edVARHUBDownlPath";
            this.edVARHUBDownlPath.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.edVARHUBDownlPath.Size = new System.Drawing.Size(354, 20);
            this.edVARHUBDownlPath.TabIndex = 7;
            this.edVARHUBDownlPath.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.edVARHUBDownlPath.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // cbVarHubSign
            // 
            this.cbVarHubSign.Location = new System.Drawing.Point(8, 120);
            this.cbVarHubSign.Name = "cbVarHubSign";
            this.cbVarHubSign.Properties.Caption = "Abilita firma Var Hub";
            this.cbVarHubSign.Size = new System.Drawing.Size(560, 19);
            this.cbVarHubSign.TabIndex = 8;
            // 
            // cbSendToVHub
            // 
            this.cbSendToVHub.Location = new System.Drawing.Point(8, 144);
            this.cbSendToVHub.Name = "cbSendToVHub";
            this.cbSendToVHub.Properties.Caption = "Attiva invio automatico fatture emesse a Var Hub";
            this.cbSendToVHub.Size = new System.Drawing.Size(560, 19);
            this.cbSendToVHub.TabIndex = 9;
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.labelControl10);
            this.groupControl2.Controls.Add(this.edIPServiceVARHUB);
            this.groupControl2.Controls.Add(this.labelControl11);
            this.groupControl2.Controls.Add(this.edPortaServizioVARHUB);
            this.groupControl2.Location = new System.Drawing.Point(8, 174);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(576, 64);
            this.groupControl2.TabIndex = 10;
            this.groupControl2.Text = "Dati connessione servizio gestione pacchetti Var Hub";
            // 
            // labelControl10
            // 
            this.labelControl10.Location = new System.Drawing.Point(10, 34);
            this.labelControl10.Name = "labelControl10";
            this.labelControl10.TabIndex = 0;
            this.labelControl10.Text = "Indirizzo IP / Nome host";
            // 
            // edIPServiceVARHUB
            // 
            this.edIPServiceVARHUB.Location = new System.Drawing.Point(150, 31);
            this.edIPServiceVARHUB.Name = "edIPServiceVARHUB";
            this.edIPServiceVARHUB.Size = new System.Drawing.Size(260, 20);
            this.edIPServiceVARHUB.TabIndex = 1;
            // 
            // labelControl11
            // 
            this.labelControl11.Location = new System.Drawing.Point(430, 34);
            this.labelControl11.Name = "labelControl11";
            this.labelControl11.TabIndex = 2;
            this.labelControl11.Text = "Porta";
            // 
            // edPortaServizioVARHUB
            // 
            this.edPortaServizioVARHUB.EditValue = new decimal(new int[] {
            9229,
            0,
            0,
            0});
            this.edPortaServizioVARHUB.Location = new System.Drawing.Point(476, 31);
            this.edPortaServizioVARHUB.Name = "edPortaServizioVARHUB";
            this.edPortaServizioVARHUB.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edPortaServizioVARHUB.Properties.IsFloatValue = false;
            this.edPortaServizioVARHUB.Properties.Mask.EditMask = "N00";
            this.edPortaServizioVARHUB.Properties.MaxValue = new decimal(new int[] {
            65535,
            0,
            0,
            0});
            this.edPortaServizioVARHUB.Size = new System.Drawing.Size(90, 20);
            this.edPortaServizioVARHUB.TabIndex = 3;
            // 
            // xtraTabGenericHUB
            // 
            this.xtraTabGenericHUB.Controls.Add(this.labelControl8);
            this.xtraTabGenericHUB.Controls.Add(this.btFEpathHUB);
            this.xtraTabGenericHUB.Controls.Add(this.labelControl7);
            this.xtraTabGenericHUB.Controls.Add(this.btFRNotifHUB);
            this.xtraTabGenericHUB.Controls.Add(this.labelControl9);
            this.xtraTabGenericHUB.Controls.Add(this.edGenHUBMaxXMLSize);
            this.xtraTabGenericHUB.Controls.Add(this.cbGenericHUBSign);
            this.xtraTabGenericHUB.Controls.Add(this.cbSendToHub);
            this.xtraTabGenericHUB.Name = "xtraTabGenericHUB";
            this.xtraTabGenericHUB.PageEnabled = false;
            this.xtraTabGenericHUB.Size = new System.Drawing.Size(594, 460);
            this.xtraTabGenericHUB.Text = "HUB generico";
            // 
            // labelControl8
            // 
            this.labelControl8.Location = new System.Drawing.Point(10, 15);
            this.labelControl8.Name = "labelControl8";
            this.labelControl8.TabIndex = 0;
            this.labelControl8.Text = "Deposito fatture emesse";
            // 
            // btFEpathHUB
            // 
            this.btFEpathHUB.Location = new System.Drawing.Point(230, 12);
            this.btFEpathHUB.Name = "btFEpathHUB";
            this.btFEpathHUB.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.btFEpathHUB.Size = new System.Drawing.Size(354, 20);
            this.btFEpathHUB.TabIndex = 1;
            this.btFEpathHUB.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.btFEpathHUB.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl7
            // 
            this.labelControl7.Location = new System.Drawing.Point(10, 41);
            this.labelControl7.Name = "labelControl7";
            this.labelControl7.TabIndex = 2;
            this.labelControl7.Text = "Deposito fatture ricevute/notifiche SdI";
            // 
            // btFRNotifHUB
            // 
            this.btFRNotifHUB.Location = new System.Drawing.Point(230, 38);
            this.btFRNotifHUB.Name = "btFRNotifHUB";
            this.btFRNotifHUB.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.btFRNotifHUB.Size = new System.Drawing.Size(354, 20);
            this.btFRNotifHUB.TabIndex = 3;
            this.btFRNotifHUB.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.btFRNotifHUB.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl9
            // 
            this.labelControl9.Location = new System.Drawing.Point(10, 67);
            this.labelControl9.Name = "labelControl9";
            this.labelControl9.TabIndex = 4;
            this.labelControl9.Text = "Dimensione max. XML fattura (KB)";
            // 
            // edGenHUBMaxXMLSize
            // 
            this.edGenHUBMaxXMLSize.EditValue = new decimal(new int[] {
            5120,
            0,
            0,
            0});
            this.edGenHUBMaxXMLSize.Location = new System.Drawing.Point(230, 64);
            this.edGenHUBMaxXMLSize.Name = "edGenHUBMaxXMLSize";
            this.edGenHUBMaxXMLSize.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edGenHUBMaxXMLSize.Properties.IsFloatValue = false;
            this.edGenHUBMaxXMLSize.Properties.Mask.EditMask = "N00";
            this.edGenHUBMaxXMLSize.Size = new System.Drawing.Size(90, 20);
            this.edGenHUBMaxXMLSize.TabIndex = 5;
            // 
            // cbGenericHUBSign
            // 
            this.cbGenericHUBSign.Location = new System.Drawing.Point(8, 94);
            this.cbGenericHUBSign.Name = "cbGenericHUBSign";
            this.cbGenericHUBSign.Properties.Caption = "Abilita firma HUB generico";
            this.cbGenericHUBSign.Size = new System.Drawing.Size(560, 19);
            this.cbGenericHUBSign.TabIndex = 6;
            // 
            // cbSendToHub
            // 
            this.cbSendToHub.Location = new System.Drawing.Point(8, 118);
            this.cbSendToHub.Name = "cbSendToHub";
            this.cbSendToHub.Properties.Caption = "Attiva invio automatico fatture emesse a HUB generico";
            this.cbSendToHub.Size = new System.Drawing.Size(560, 19);
            this.cbSendToHub.TabIndex = 7;
            // 
            // xtraTabConservazVH
            // 
            this.xtraTabConservazVH.Controls.Add(this.labelControl17);
            this.xtraTabConservazVH.Controls.Add(this.edConsSostOUTdir);
            this.xtraTabConservazVH.Controls.Add(this.labelControl18);
            this.xtraTabConservazVH.Controls.Add(this.edConsSostRiceVHdir);
            this.xtraTabConservazVH.Controls.Add(this.labelControl16);
            this.xtraTabConservazVH.Controls.Add(this.edConsSostESITOdir);
            this.xtraTabConservazVH.Controls.Add(this.cbConsSostBackup);
            this.xtraTabConservazVH.Name = "xtraTabConservazVH";
            this.xtraTabConservazVH.Size = new System.Drawing.Size(594, 460);
            this.xtraTabConservazVH.Text = "Conservazione sostitutiva";
            // 
            // labelControl17
            // 
            this.labelControl17.Location = new System.Drawing.Point(10, 15);
            this.labelControl17.Name = "labelControl17";
            this.labelControl17.TabIndex = 0;
            this.labelControl17.Text = "Deposito documenti da conservare";
            // 
            // edConsSostOUTdir
            // 
            this.edConsSostOUTdir.Location = new System.Drawing.Point(230, 12);
            this.edConsSostOUTdir.Name = "edConsSostOUTdir";
            this.edConsSostOUTdir.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.edConsSostOUTdir.Size = new System.Drawing.Size(354, 20);
            this.edConsSostOUTdir.TabIndex = 1;
            this.edConsSostOUTdir.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.edConsSostOUTdir.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl18
            // 
            this.labelControl18.Location = new System.Drawing.Point(10, 41);
            this.labelControl18.Name = "labelControl18";
            this.labelControl18.TabIndex = 2;
            this.labelControl18.Text = "Esiti validazione pacchetti (PdV)";
            // 
            // edConsSostRiceVHdir
            // 
            this.edConsSostRiceVHdir.Location = new System.Drawing.Point(230, 38);
            this.edConsSostRiceVHdir.Name = "edConsSostRiceVHdir";
            this.edConsSostRiceVHdir.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.edConsSostRiceVHdir.Size = new System.Drawing.Size(354, 20);
            this.edConsSostRiceVHdir.TabIndex = 3;
            this.edConsSostRiceVHdir.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.edConsSostRiceVHdir.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // labelControl16
            // 
            this.labelControl16.Location = new System.Drawing.Point(10, 67);
            this.labelControl16.Name = "labelControl16";
            this.labelControl16.TabIndex = 4;
            this.labelControl16.Text = "Rapporti di versamento (RdV)";
            // 
            // edConsSostESITOdir
            // 
            this.edConsSostESITOdir.Location = new System.Drawing.Point(230, 64);
            this.edConsSostESITOdir.Name = "edConsSostESITOdir";
            this.edConsSostESITOdir.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.edConsSostESITOdir.Size = new System.Drawing.Size(354, 20);
            this.edConsSostESITOdir.TabIndex = 5;
            this.edConsSostESITOdir.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.btPathEml_ButtonClick);
            this.edConsSostESITOdir.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btPathFEVarHub_KeyDown);
            // 
            // cbConsSostBackup
            // 
            this.cbConsSostBackup.Location = new System.Drawing.Point(8, 94);
            this.cbConsSostBackup.Name = "cbConsSostBackup";
            this.cbConsSostBackup.Properties.Caption = "Abilita backup dei pacchetti inviati in conservazione";
            this.cbConsSostBackup.Size = new System.Drawing.Size(560, 19);
            this.cbConsSostBackup.TabIndex = 6;
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // imapServer1
            // 
            this.imapServer1.DeleteMsgFromServer = false;
            this.imapServer1.MarkingOperation = TimingMarkingOperation.AfterDownload;
            this.imapServer1.Name = "imapServer1";
            this.imapServer1.OnError += new SolraLix.IMAPServer.OnErrorEventHandler(this.imapServer1_OnError);
            // 
            // ConfigForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(600, 520);
            this.Controls.Add(this.xtraTabControl1);
            this.Controls.Add(this.panelControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ConfigForm";
            this.Text = "Fattura Elettronica Pro - Configurazione generale";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ConfigForm_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ConfigForm_FormClosed);
            this.Shown += new System.EventHandler(this.PecConfigForm_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.xtraTabControl1.ResumeLayout(false);
            this.xtraTabPage1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.xtcDatiGenerali)).EndInit();
            this.xtcDatiGenerali.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelControl2)).EndInit();
            this.flyoutPanelControl2.ResumeLayout(false);
            this.xtpDatiComuni.ResumeLayout(false);
            this.xtpDatiComuni.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rgChannelType.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edNumMaxReordView.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            this.groupControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbSaveMail.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.rgSaveAs.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathEml.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupCtrlStyleSheet)).EndInit();
            this.groupCtrlStyleSheet.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.rgStyleSheet.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbStyleSheetKind.Properties)).EndInit();
            this.xtpOpzioni.ResumeLayout(false);
            this.xtpOpzioni.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbSendNoSignInvoice.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbZipInvioce.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbReportAlreadyExported.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbAbilitaElabNotif.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSplitFESummary.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSelectCSForced.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.rgTipoDocExport.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlDocPassivi)).EndInit();
            this.groupControlDocPassivi.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cbConfermaCont.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbAbilitaCambiaStatoPerUtente.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbContabPerUtente.Properties)).EndInit();
            this.xtraTabPage2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailSDI)).EndInit();
            this.groupControlMailSDI.ResumeLayout(false);
            this.groupControlMailSDI.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPec1Invio.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPecStd.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControlEmail)).EndInit();
            this.tabControlEmail.ResumeLayout(false);
            this.tabMailDitta.ResumeLayout(false);
            this.tabMailDitta.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer1)).EndInit();
            this.groupControlMailServer1.ResumeLayout(false);
            this.groupControlMailServer1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edImap1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProtocol.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailAddrPrincipale.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbEMailPathDownl.Properties)).EndInit();
            this.tabMailDedicata.ResumeLayout(false);
            this.tabMailDedicata.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer2)).EndInit();
            this.groupControlMailServer2.ResumeLayout(false);
            this.groupControlMailServer2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edImap2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailAddrSecordaria.Properties)).EndInit();
            this.xtraTabPageVARHUB.ResumeLayout(false);
            this.xtraTabPageVARHUB.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btPathFEVarHub.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathNotifVARHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btPathFRnotifVARHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edVARHUBDownlPath.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbVarHubSign.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSendToVHub.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            this.groupControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edIPServiceVARHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edPortaServizioVARHUB.Properties)).EndInit();
            this.xtraTabGenericHUB.ResumeLayout(false);
            this.xtraTabGenericHUB.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btFEpathHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btFRNotifHUB.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edGenHUBMaxXMLSize.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbGenericHUBSign.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSendToHub.Properties)).EndInit();
            this.xtraTabConservazVH.ResumeLayout(false);
            this.xtraTabConservazVH.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edConsSostOUTdir.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edConsSostRiceVHdir.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edConsSostESITOdir.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbConsSostBackup.Properties)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
