namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class MainForm
    {
        /// <summary>
        /// Shows the alerts of the form; its BeforeFormShow places them at the form's bottom right corner.
        /// </summary>
        private DevExpress.XtraBars.Alerter.AlertControl alertControl;

        #region Windows Form Designer generated code

        /// <summary>
        /// Creates the dashboard's controls, lays them out on the ribbon and the eight tab pages and wires their events.
        /// The fields are declared in MainForm.cs and Dispose is in MainForm.ShowMessage.cs.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraCharts.Series series1 = new DevExpress.XtraCharts.Series();
            DevExpress.XtraCharts.NestedDoughnutSeriesView nestedDoughnutSeriesView1 = new DevExpress.XtraCharts.NestedDoughnutSeriesView();
            DevExpress.XtraCharts.Series series2 = new DevExpress.XtraCharts.Series();
            DevExpress.XtraCharts.NestedDoughnutSeriesView nestedDoughnutSeriesView2 = new DevExpress.XtraCharts.NestedDoughnutSeriesView();
            DevExpress.XtraCharts.Series series3 = new DevExpress.XtraCharts.Series();
            DevExpress.XtraCharts.NestedDoughnutSeriesView nestedDoughnutSeriesView3 = new DevExpress.XtraCharts.NestedDoughnutSeriesView();
            DevExpress.XtraCharts.Series series4 = new DevExpress.XtraCharts.Series();
            DevExpress.XtraCharts.Series series5 = new DevExpress.XtraCharts.Series();
            DevExpress.XtraCharts.NestedDoughnutSeriesView nestedDoughnutSeriesView4 = new DevExpress.XtraCharts.NestedDoughnutSeriesView();
            DevExpress.XtraCharts.Series series6 = new DevExpress.XtraCharts.Series();
            DevExpress.XtraCharts.NestedDoughnutSeriesView nestedDoughnutSeriesView5 = new DevExpress.XtraCharts.NestedDoughnutSeriesView();
            DevExpress.XtraCharts.Series series7 = new DevExpress.XtraCharts.Series();
            this.ribbon = new DevExpress.XtraBars.Ribbon.RibbonControl();
            this.ribbonPageFncSelect = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupSetup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonStatusBar = new DevExpress.XtraBars.Ribbon.RibbonStatusBar();
            this.barBTconfigPEC = new DevExpress.XtraBars.BarButtonItem();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.panelCfgPEC = new DevExpress.Utils.FlyoutPanel();
            this.flyoutPanelControl1 = new DevExpress.Utils.FlyoutPanelControl();
            this.repositoryItemImageComboBox1 = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.repositoryItemTreeListLookUpEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit();
            this.repositoryItemTreeListLookUpEdit1TreeList = new DevExpress.XtraTreeList.TreeList();
            this.cbItalian = new DevExpress.XtraBars.BarCheckItem();
            this.cbEng = new DevExpress.XtraBars.BarCheckItem();
            this.skinRibbonGalleryBarItem1 = new DevExpress.XtraBars.SkinRibbonGalleryBarItem();
            this.btInfo = new DevExpress.XtraBars.BarButtonItem();
            this.flyoutPanelInfo = new DevExpress.Utils.FlyoutPanel();
            this.flyPanelInfo = new DevExpress.Utils.FlyoutPanelControl();
            this.lApplVer = new DevExpress.XtraEditors.LabelControl();
            this.lApplName = new DevExpress.XtraEditors.LabelControl();
            this.pictureEdit1 = new DevExpress.XtraEditors.PictureEdit();
            this.tabControlEmail = new DevExpress.XtraTab.XtraTabControl();
            this.tabMailDitta = new DevExpress.XtraTab.XtraTabPage();
            this.lPwdMail1 = new DevExpress.XtraEditors.LabelControl();
            this.edMailPwd1 = new DevExpress.XtraEditors.TextEdit();
            this.lUserMail1 = new DevExpress.XtraEditors.LabelControl();
            this.edMailUser1 = new DevExpress.XtraEditors.TextEdit();
            this.groupControlMailServer1 = new DevExpress.XtraEditors.GroupControl();
            this.edSmtpPort1 = new DevExpress.XtraEditors.SpinEdit();
            this.lPortSmtp1 = new DevExpress.XtraEditors.LabelControl();
            this.lSmtp1 = new DevExpress.XtraEditors.LabelControl();
            this.edSmtp1 = new DevExpress.XtraEditors.TextEdit();
            this.edImapPort1 = new DevExpress.XtraEditors.SpinEdit();
            this.lPortImap1 = new DevExpress.XtraEditors.LabelControl();
            this.lImap1 = new DevExpress.XtraEditors.LabelControl();
            this.edImap1 = new DevExpress.XtraEditors.TextEdit();
            this.tabMailDedicata = new DevExpress.XtraTab.XtraTabPage();
            this.lPwdMail2 = new DevExpress.XtraEditors.LabelControl();
            this.edMailPwd2 = new DevExpress.XtraEditors.TextEdit();
            this.lUserMail2 = new DevExpress.XtraEditors.LabelControl();
            this.edMailUser2 = new DevExpress.XtraEditors.TextEdit();
            this.groupControlMailServer2 = new DevExpress.XtraEditors.GroupControl();
            this.edSmtpPort2 = new DevExpress.XtraEditors.SpinEdit();
            this.lPortSmtp2 = new DevExpress.XtraEditors.LabelControl();
            this.lSmtp2 = new DevExpress.XtraEditors.LabelControl();
            this.edSmtp2 = new DevExpress.XtraEditors.TextEdit();
            this.edImapPort2 = new DevExpress.XtraEditors.SpinEdit();
            this.lPortImap2 = new DevExpress.XtraEditors.LabelControl();
            this.lImap2 = new DevExpress.XtraEditors.LabelControl();
            this.edImap2 = new DevExpress.XtraEditors.TextEdit();
            this.groupControlMailSDI = new DevExpress.XtraEditors.GroupControl();
            this.lSDIPrimoInvio = new DevExpress.XtraEditors.LabelControl();
            this.edSDIPec1Invio = new DevExpress.XtraEditors.TextEdit();
            this.lSDIStandard = new DevExpress.XtraEditors.LabelControl();
            this.edSDIPecStd = new DevExpress.XtraEditors.TextEdit();
            this.cbDelMsgSrv1 = new DevExpress.XtraEditors.CheckEdit();
            this.cbDelMsgSrv2 = new DevExpress.XtraEditors.CheckEdit();
            this.tabControlMain = new DevExpress.XtraTab.XtraTabControl();
            this.xTabFirmaFatt = new DevExpress.XtraTab.XtraTabPage();
            this.xTabInviaFatt = new DevExpress.XtraTab.XtraTabPage();
            this.treeListFirmaFatt = new DevExpress.XtraTreeList.TreeList();
            this.colValidata = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colFirmata = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.btCheckXML = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageFirma = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonFirma = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonViewFIle = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonViewAttach = new DevExpress.XtraBars.BarButtonItem();
            this.colData = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumero = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colCessComm = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTotale = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.ribbonPageSelectionFilter = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btApplyFilter = new DevExpress.XtraBars.BarButtonItem();
            this.edDaData = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.edAData = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.repositoryItemTextEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemTextEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemTextEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemTextEdit4 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemBreadCrumbEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemBreadCrumbEdit();
            this.lAData = new DevExpress.XtraBars.BarStaticItem();
            this.lDaData = new DevExpress.XtraBars.BarStaticItem();
            this.edDaNumero = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemTextEdit5 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.edANumero = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemTextEdit6 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.lDaNumero = new DevExpress.XtraBars.BarStaticItem();
            this.lANumero = new DevExpress.XtraBars.BarStaticItem();
            this.ribbonPageGroup3 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btClearFilter = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup4 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.repositoryItemTreeListLookUpEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit();
            this.repositoryItemTreeListLookUpEdit2TreeList = new DevExpress.XtraTreeList.TreeList();
            this.cbRedStatus = new DevExpress.XtraBars.BarCheckItem();
            this.cbGreenStatus = new DevExpress.XtraBars.BarCheckItem();
            this.lStatus = new DevExpress.XtraBars.BarStaticItem();
            this.lRagSoc = new DevExpress.XtraBars.BarStaticItem();
            this.cbStatus = new DevExpress.XtraBars.BarEditItem();
            this.repCbStatus = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemTextEdit7 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.ribbonPageGroup5 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.lMaxNumRec = new DevExpress.XtraBars.BarStaticItem();
            this.barEditItem1 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemTextEdit8 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.barEditMaxNumRecord = new DevExpress.XtraBars.BarEditItem();
            this.edMaxNumRecord = new DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit();
            this.edRagSoc = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemButtonEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.repositoryItemTextEdit9 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.imageNodeState = new System.Windows.Forms.ImageList(this.components);
            this.colVoid = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIDN_FATT = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.flyoutPanelShowAttachs = new DevExpress.Utils.FlyoutPanel();
            this.flyoutPanelShowAttach = new DevExpress.Utils.FlyoutPanelControl();
            this.btSettings = new DevExpress.XtraBars.BarButtonItem();
            this.flyoutSettings = new DevExpress.Utils.FlyoutPanel();
            this.flyoutPanelControl2 = new DevExpress.Utils.FlyoutPanelControl();
            this.lStatusBarFilter = new DevExpress.XtraPrinting.Preview.PrintPreviewStaticItem();
            this.repositoryItemProgressBar1 = new DevExpress.XtraEditors.Repository.RepositoryItemProgressBar();
            this.repositoryItemZoomTrackBar1 = new DevExpress.XtraEditors.Repository.RepositoryItemZoomTrackBar();
            this.btInvoiceDatails = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGestione = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.attachsFormCtrl1 = new AttachsFormCtrl();
            this.smtpServer = new SolraLix.SMTPServer(this.components);
            this.colRegIva = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTipo = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.barStaticItem2 = new DevExpress.XtraBars.BarStaticItem();
            this.barEditRegIva = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemComboBox1 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.cbRegIva = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.treeListInvioFE = new DevExpress.XtraTreeList.TreeList();
            this.treeListColumn1 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colFirmata2 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colInviata = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn4 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn5 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn6 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn7 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn8 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn9 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn2 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn10 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.repositoryItemTextEdit10 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.btSendEmail = new DevExpress.XtraBars.BarButtonItem();
            this.xtraTabNotifiche = new DevExpress.XtraTab.XtraTabPage();
            this.xtraTabFattRicevute = new DevExpress.XtraTab.XtraTabPage();
            this.treeListFattRicevute = new DevExpress.XtraTreeList.TreeList();
            this.treeListColumn3 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colStatoDaContFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colStatoContFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDtFatFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumFatFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colRegIvaFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTipoFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colFornFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTotFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumProtFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn20 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.repositoryItemTextEdit11 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.xtraTabFattInviareB2G = new DevExpress.XtraTab.XtraTabPage();
            this.btContabilizza = new DevExpress.XtraBars.BarButtonItem();
            this.btRiattiva = new DevExpress.XtraBars.BarButtonItem();
            this.treeListFattInvioPA = new DevExpress.XtraTreeList.TreeList();
            this.treeListColumn11 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn22 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn23 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn24 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn25 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn26 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn27 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn28 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn29 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn30 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListColumn31 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.repositoryItemTextEdit12 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.imapServer = new SolraLix.IMAPServer(this.components);
            this.btRiceviEmail = new DevExpress.XtraBars.BarButtonItem();
            this.btRevisioneDoc = new DevExpress.XtraBars.BarButtonItem();
            this.btRevisionePNIVA = new DevExpress.XtraBars.BarButtonItem();
            this.colDtProtFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.treeListNotifiche = new DevExpress.XtraTreeList.TreeList();
            this.colNull = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cDataNotifica = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cTipoNotifica = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumFat = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataFatNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colRegIvaNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIDNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.repositoryItemTextEdit13 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.colStatusNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.lnotused = new DevExpress.XtraBars.BarStaticItem();
            this.barEditItem2 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.barStaticItem4 = new DevExpress.XtraBars.BarStaticItem();
            this.barEditItem3 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit4 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.lnotused2 = new DevExpress.XtraBars.BarStaticItem();
            this.barEditItem4 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit5 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.ribbonPageGroup6 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.barStaticItem3 = new DevExpress.XtraBars.BarStaticItem();
            this.barButtonGroup1 = new DevExpress.XtraBars.BarButtonGroup();
            this.lDaDataRicez = new DevExpress.XtraBars.BarStaticItem();
            this.edDaDataRicez = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit6 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.lADataRicez = new DevExpress.XtraBars.BarStaticItem();
            this.edADataRicez = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit7 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.ribbonPageGroupDataRicez = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonGroup2 = new DevExpress.XtraBars.BarButtonGroup();
            this.barStaticItem7 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem8 = new DevExpress.XtraBars.BarStaticItem();
            this.barEditItem7 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit8 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.barEditItem8 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit9 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.colIntestNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTotaleNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNomeXmlNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.btElaboraNotifica = new DevExpress.XtraBars.BarButtonItem();
            this.btVisualizzaNotifica = new DevExpress.XtraBars.BarButtonItem();
            this.colDataRicSDINotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataConsegnaSDINotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataMessaADisposizioneNotif = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.btLegenda = new DevExpress.XtraBars.BarButtonItem();
            this.flyoutLegend = new DevExpress.Utils.FlyoutPanel();
            this.flyoutPanelLegend = new DevExpress.Utils.FlyoutPanelControl();
            this.labelFlag1 = new DevExpress.XtraEditors.LabelControl();
            this.labelFlag2 = new DevExpress.XtraEditors.LabelControl();
            this.labelBlack2 = new DevExpress.XtraEditors.LabelControl();
            this.labelPurple2 = new DevExpress.XtraEditors.LabelControl();
            this.labelBlue2 = new DevExpress.XtraEditors.LabelControl();
            this.labelGreen2 = new DevExpress.XtraEditors.LabelControl();
            this.labelRed2 = new DevExpress.XtraEditors.LabelControl();
            this.labelYellow2 = new DevExpress.XtraEditors.LabelControl();
            this.labelGray2 = new DevExpress.XtraEditors.LabelControl();
            this.edSendError2 = new DevExpress.XtraEditors.TextEdit();
            this.pictureBlack2 = new DevExpress.XtraEditors.PictureEdit();
            this.picturePurple2 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureBlue2 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureGreen2 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureRed2 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureYellow2 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureGray2 = new DevExpress.XtraEditors.PictureEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.labelBlack = new DevExpress.XtraEditors.LabelControl();
            this.labelPurple = new DevExpress.XtraEditors.LabelControl();
            this.labelBlue = new DevExpress.XtraEditors.LabelControl();
            this.labelGreen = new DevExpress.XtraEditors.LabelControl();
            this.labelRed = new DevExpress.XtraEditors.LabelControl();
            this.labelYellow = new DevExpress.XtraEditors.LabelControl();
            this.labelGray = new DevExpress.XtraEditors.LabelControl();
            this.edSendError = new DevExpress.XtraEditors.TextEdit();
            this.pictureBlack = new DevExpress.XtraEditors.PictureEdit();
            this.picturePurple = new DevExpress.XtraEditors.PictureEdit();
            this.pictureBlue = new DevExpress.XtraEditors.PictureEdit();
            this.pictureGreen = new DevExpress.XtraEditors.PictureEdit();
            this.pictureRed = new DevExpress.XtraEditors.PictureEdit();
            this.pictureYellow = new DevExpress.XtraEditors.PictureEdit();
            this.pictureGray = new DevExpress.XtraEditors.PictureEdit();
            this.btCheckAsOK = new DevExpress.XtraBars.BarButtonItem();
            this.btContabChangeStatus = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup7 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barSoloPA = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.colFEUPDCOUNT = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colFEPAUPDCOUNT = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.btResetSendStatus = new DevExpress.XtraBars.BarButtonItem();
            this.colFEPAEsito = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.labelFlag3 = new DevExpress.XtraEditors.LabelControl();
            this.labelBlack3 = new DevExpress.XtraEditors.LabelControl();
            this.labelPurple3 = new DevExpress.XtraEditors.LabelControl();
            this.labelBlue3 = new DevExpress.XtraEditors.LabelControl();
            this.labelGreen3 = new DevExpress.XtraEditors.LabelControl();
            this.labelRed3 = new DevExpress.XtraEditors.LabelControl();
            this.labelYellow3 = new DevExpress.XtraEditors.LabelControl();
            this.labelGray3 = new DevExpress.XtraEditors.LabelControl();
            this.edSendError3 = new DevExpress.XtraEditors.TextEdit();
            this.pictureBlack3 = new DevExpress.XtraEditors.PictureEdit();
            this.picturePurple3 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureBlue3 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureGreen3 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureRed3 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureYellow3 = new DevExpress.XtraEditors.PictureEdit();
            this.pictureGray3 = new DevExpress.XtraEditors.PictureEdit();
            this.btExportXML = new DevExpress.XtraBars.BarButtonItem();
            this.xtraFolderBrowserDialog1 = new DevExpress.XtraEditors.XtraFolderBrowserDialog(this.components);
            this.colDtRicFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.btRefreshGrid = new DevExpress.XtraBars.BarButtonItem();
            this.btShowLogImportFE = new DevExpress.XtraBars.BarButtonItem();
            this.btSaveGrid2 = new DevExpress.XtraBars.BarButtonItem();
            this.popupMenu1 = new DevExpress.XtraBars.PopupMenu();
            this.barStaticItem5 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem6 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem9 = new DevExpress.XtraBars.BarStaticItem();
            this.xtraSaveFileDialog1 = new DevExpress.XtraEditors.XtraSaveFileDialog(this.components);
            this.labelPurpleGreen2 = new DevExpress.XtraEditors.LabelControl();
            this.picturePurpleGreen2 = new DevExpress.XtraEditors.PictureEdit();
            this.barButtonGroup3 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonGroup4 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup5 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup6 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup7 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup8 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup9 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup10 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup11 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonGroup12 = new DevExpress.XtraBars.BarButtonGroup();
            this.barButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.barStaticItem1 = new DevExpress.XtraBars.BarStaticItem();
            this.lStatusBarTOTFE = new DevExpress.XtraBars.BarStaticItem();
            this.lStatusBarFETOSEND = new DevExpress.XtraBars.BarStaticItem();
            this.barEditItem5 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemPictureEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit();
            this.barButtonItem4 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem5 = new DevExpress.XtraBars.BarButtonItem();
            this.lStatusBarTOTFR = new DevExpress.XtraBars.BarStaticItem();
            this.barButtonItem6 = new DevExpress.XtraBars.BarButtonItem();
            this.lStatusBarFRdaContab = new DevExpress.XtraBars.BarStaticItem();
            this.barButtonItem7 = new DevExpress.XtraBars.BarButtonItem();
            this.lStatusBarFattInGriglia = new DevExpress.XtraBars.BarStaticItem();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.xtraTabPageDashBoardSummary = new DevExpress.XtraTab.XtraTabPage();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.btRefreshChart = new DevExpress.XtraBars.BarButtonItem();
            this.btFilterOffChart = new DevExpress.XtraBars.BarButtonItem();
            this.edDaDataChart = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit10 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.edADataChart = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit11 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.lDadataChart = new DevExpress.XtraBars.BarStaticItem();
            this.lAdataChart = new DevExpress.XtraBars.BarStaticItem();
            this.ribbonPageChart = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup8 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup9 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.btPrintChart = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup10 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.printingSystem1 = new DevExpress.XtraPrinting.PrintingSystem();
            this.printableComponentLink1 = new DevExpress.XtraPrinting.PrintableComponentLink();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControl4 = new DevExpress.XtraLayout.LayoutControl();
            this.panelControl3 = new DevExpress.XtraEditors.PanelControl();
            this.chartControlFR2 = new DevExpress.XtraCharts.ChartControl();
            this.panelControl5 = new DevExpress.XtraEditors.PanelControl();
            this.chartControlFR1 = new DevExpress.XtraCharts.ChartControl();
            this.layoutControlGroup3 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator6 = new DevExpress.XtraLayout.SimpleSeparator();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControl3 = new DevExpress.XtraLayout.LayoutControl();
            this.panelControl4 = new DevExpress.XtraEditors.PanelControl();
            this.chartControlFE2 = new DevExpress.XtraCharts.ChartControl();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.chartControlFE1 = new DevExpress.XtraCharts.ChartControl();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator5 = new DevExpress.XtraLayout.SimpleSeparator();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator4 = new DevExpress.XtraLayout.SimpleSeparator();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.printableComponentLink2 = new DevExpress.XtraPrinting.PrintableComponentLink();
            this.mailMessage = new SolraLix.MailMessage(this.components);
            this.ribbonPageGroupKindSelection = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.rgSelectType = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemRadioGroup1 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.barStaticItem10 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem11 = new DevExpress.XtraBars.BarStaticItem();
            this.repositoryItemComboBox2 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.ribbonPageGroup11 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.cbSPPUser = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemSPPUser = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.btAssignFRUser = new DevExpress.XtraBars.BarButtonItem();
            this.colUserFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cbUseWinPdfReader = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.cbStyleSheetKind = new DevExpress.XtraEditors.ComboBoxEdit();
            this.barStaticItem12 = new DevExpress.XtraBars.BarStaticItem();
            this.popupVisualizza = new DevExpress.XtraBars.PopupMenu();
            this.xtraTabOrdNSO = new DevExpress.XtraTab.XtraTabPage();
            this.treeListOrdNSO = new DevExpress.XtraTreeList.TreeList();
            this.treeListColumn12 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colStatoNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataOrdNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumOrdNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTipoOrdNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataRicNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDtStartSelling = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDtEndSelling = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colEndPointNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colEndPDescrNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colEndPointContactNSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIDTESTATANSO = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumProtSPP = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataProtSPP = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.imapServerNSO = new SolraLix.IMAPServer(this.components);
            this.barStaticItem13 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem14 = new DevExpress.XtraBars.BarStaticItem();
            this.mYear = new DevExpress.XtraBars.BarListItem();
            this.lbarStaticItemTotNSO = new DevExpress.XtraBars.BarStaticItem();
            this.barButtonItem8 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem9 = new DevExpress.XtraBars.BarButtonItem();
            this.cbNoSaveLastFilter = new DevExpress.XtraEditors.CheckEdit();
            this.cbChartYear = new DevExpress.XtraBars.BarEditItem();
            this.cbEditChartYear = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemComboBox4 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.CheckItemVoidControlChart = new DevExpress.XtraBars.BarCheckItem();
            this.colIdSdIFR = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIdSdiFE = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIdSdiFEB2G = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.btCicloPasssivo = new DevExpress.XtraBars.BarButtonItem();
            this.btNsoToOBVARIX = new DevExpress.XtraBars.BarButtonItem();
            this.labelBlueX = new DevExpress.XtraEditors.LabelControl();
            this.pictureBlueX = new DevExpress.XtraEditors.PictureEdit();
            this.colNSOriford = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.xtraTabAutoFatture = new DevExpress.XtraTab.XtraTabPage();
            this.treeListAutoFatture = new DevExpress.XtraTreeList.TreeList();
            this.treeListColumn13 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colFirmataAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colInviataAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colDataAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colNumeroAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colRegIVAAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTipoAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colCommittenteAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colTotaleAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colPECAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIdSdiAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colFepUpdCountAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.colIDFATTAutoFatt = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.repositoryItemTextEdit14 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.barCheckItemAutoFatture = new DevExpress.XtraBars.BarCheckItem();
            this.alertControl = new DevExpress.XtraBars.Alerter.AlertControl();
            ((System.ComponentModel.ISupportInitialize)(this.ribbon)).BeginInit();
            this.ribbon.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelCfgPEC)).BeginInit();
            this.panelCfgPEC.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelControl1)).BeginInit();
            this.flyoutPanelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemImageComboBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit1TreeList)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelInfo)).BeginInit();
            this.flyoutPanelInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyPanelInfo)).BeginInit();
            this.flyPanelInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControlEmail)).BeginInit();
            this.tabControlEmail.SuspendLayout();
            this.tabMailDitta.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer1)).BeginInit();
            this.groupControlMailServer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImap1.Properties)).BeginInit();
            this.tabMailDedicata.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer2)).BeginInit();
            this.groupControlMailServer2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImap2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailSDI)).BeginInit();
            this.groupControlMailSDI.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPec1Invio.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPecStd.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControlMain)).BeginInit();
            this.tabControlMain.SuspendLayout();
            this.xTabFirmaFatt.SuspendLayout();
            this.xTabInviaFatt.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListFirmaFatt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemBreadCrumbEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit2TreeList)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repCbStatus)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMaxNumRecord)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelShowAttachs)).BeginInit();
            this.flyoutPanelShowAttachs.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelShowAttach)).BeginInit();
            this.flyoutPanelShowAttach.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutSettings)).BeginInit();
            this.flyoutSettings.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelControl2)).BeginInit();
            this.flyoutPanelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemZoomTrackBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbRegIva)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.treeListInvioFE)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit10)).BeginInit();
            this.xtraTabNotifiche.SuspendLayout();
            this.xtraTabFattRicevute.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListFattRicevute)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit11)).BeginInit();
            this.xtraTabFattInviareB2G.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListFattInvioPA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.treeListNotifiche)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit6.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit7.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit8.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit9.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutLegend)).BeginInit();
            this.flyoutLegend.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelLegend)).BeginInit();
            this.flyoutPanelLegend.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray3.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurpleGreen2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemPictureEdit1)).BeginInit();
            this.xtraTabPageDashBoardSummary.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit10.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit11.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).BeginInit();
            this.layoutControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).BeginInit();
            this.panelControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl5)).BeginInit();
            this.panelControl5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).BeginInit();
            this.layoutControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl4)).BeginInit();
            this.panelControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemSPPUser)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseWinPdfReader.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbStyleSheetKind.Properties)).BeginInit();
            this.xtraTabOrdNSO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListOrdNSO)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbNoSaveLastFilter.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbEditChartYear)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlueX.Properties)).BeginInit();
            this.xtraTabAutoFatture.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListAutoFatture)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit14)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbon
            // 
            this.ribbon.ExpandCollapseItem.Id = 0;
            this.ribbon.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ribbon.ExpandCollapseItem,
            this.barBTconfigPEC,
            this.cbItalian,
            this.cbEng,
            this.skinRibbonGalleryBarItem1,
            this.btInfo,
            this.btCheckXML,
            this.barButtonFirma,
            this.barButtonViewFIle,
            this.barButtonViewAttach,
            this.btApplyFilter,
            this.edDaData,
            this.edAData,
            this.lAData,
            this.lDaData,
            this.edDaNumero,
            this.edANumero,
            this.lDaNumero,
            this.lANumero,
            this.btClearFilter,
            this.cbRedStatus,
            this.cbGreenStatus,
            this.lStatus,
            this.lRagSoc,
            this.cbStatus,
            this.lMaxNumRec,
            this.barEditItem1,
            this.barEditMaxNumRecord,
            this.edRagSoc,
            this.btSettings,
            this.lStatusBarFilter,
            this.btInvoiceDatails,
            this.barStaticItem2,
            this.barEditRegIva,
            this.btSendEmail,
            this.btContabilizza,
            this.btRiattiva,
            this.btRiceviEmail,
            this.btRevisioneDoc,
            this.btRevisionePNIVA,
            this.lnotused,
            this.barEditItem2,
            this.barStaticItem4,
            this.barEditItem3,
            this.lnotused2,
            this.barEditItem4,
            this.barButtonItem1,
            this.barStaticItem3,
            this.barButtonGroup1,
            this.lDaDataRicez,
            this.edDaDataRicez,
            this.lADataRicez,
            this.edADataRicez,
            this.barButtonGroup2,
            this.barStaticItem7,
            this.barStaticItem8,
            this.barEditItem7,
            this.barEditItem8,
            this.btElaboraNotifica,
            this.btVisualizzaNotifica,
            this.btLegenda,
            this.btCheckAsOK,
            this.btContabChangeStatus,
            this.barSoloPA,
            this.btResetSendStatus,
            this.btExportXML,
            this.btRefreshGrid,
            this.btShowLogImportFE,
            this.btSaveGrid2,
            this.barStaticItem5,
            this.barStaticItem6,
            this.barStaticItem9,
            this.barButtonGroup3,
            this.barButtonItem2,
            this.barButtonGroup4,
            this.barButtonGroup5,
            this.barButtonGroup6,
            this.barButtonGroup7,
            this.barButtonGroup8,
            this.barButtonGroup9,
            this.barButtonGroup10,
            this.barButtonGroup11,
            this.barButtonGroup12,
            this.barButtonItem3,
            this.barStaticItem1,
            this.lStatusBarTOTFE,
            this.lStatusBarFETOSEND,
            this.barEditItem5,
            this.barButtonItem4,
            this.barButtonItem5,
            this.lStatusBarTOTFR,
            this.barButtonItem6,
            this.lStatusBarFRdaContab,
            this.barButtonItem7,
            this.lStatusBarFattInGriglia,
            this.btRefreshChart,
            this.btFilterOffChart,
            this.edDaDataChart,
            this.edADataChart,
            this.lDadataChart,
            this.lAdataChart,
            this.btPrintChart,
            this.rgSelectType,
            this.barStaticItem10,
            this.barStaticItem11,
            this.cbSPPUser,
            this.btAssignFRUser,
            this.barStaticItem12,
            this.barStaticItem13,
            this.barStaticItem14,
            this.mYear,
            this.lbarStaticItemTotNSO,
            this.barButtonItem8,
            this.barButtonItem9,
            this.cbChartYear,
            this.CheckItemVoidControlChart,
            this.btCicloPasssivo,
            this.btNsoToOBVARIX,
            this.barCheckItemAutoFatture});
            this.ribbon.Location = new System.Drawing.Point(0, 0);
            this.ribbon.MaxItemId = 119;
            this.ribbon.Name = "ribbon";
            this.ribbon.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPageFncSelect,
            this.ribbonPageSelectionFilter,
            this.ribbonPageChart});
            this.ribbon.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemImageComboBox1,
            this.repositoryItemTreeListLookUpEdit1,
            this.repositoryItemDateEdit1,
            this.repositoryItemDateEdit2,
            this.repositoryItemTextEdit1,
            this.repositoryItemTextEdit2,
            this.repositoryItemTextEdit3,
            this.repositoryItemTextEdit4,
            this.repositoryItemBreadCrumbEdit1,
            this.repositoryItemTextEdit5,
            this.repositoryItemTextEdit6,
            this.repositoryItemTreeListLookUpEdit2,
            this.repCbStatus,
            this.repositoryItemTextEdit7,
            this.repositoryItemTextEdit8,
            this.edMaxNumRecord,
            this.repositoryItemButtonEdit1,
            this.repositoryItemProgressBar1,
            this.repositoryItemZoomTrackBar1,
            this.repositoryItemComboBox1,
            this.cbRegIva,
            this.repositoryItemDateEdit3,
            this.repositoryItemDateEdit4,
            this.repositoryItemDateEdit5,
            this.repositoryItemDateEdit6,
            this.repositoryItemDateEdit7,
            this.repositoryItemDateEdit8,
            this.repositoryItemDateEdit9,
            this.repositoryItemCheckEdit2,
            this.repositoryItemPictureEdit1,
            this.repositoryItemDateEdit10,
            this.repositoryItemDateEdit11,
            this.repositoryItemRadioGroup1,
            this.repositoryItemComboBox2,
            this.repositoryItemSPPUser,
            this.cbEditChartYear,
            this.repositoryItemComboBox4});
            this.ribbon.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.False;
            this.ribbon.ShowPageHeadersMode = DevExpress.XtraBars.Ribbon.ShowPageHeadersMode.Show;
            this.ribbon.ShowQatLocationSelector = false;
            this.ribbon.ShowToolbarCustomizeItem = false;
            this.ribbon.Size = new System.Drawing.Size(1280, 120);
            this.ribbon.StatusBar = this.ribbonStatusBar;
            this.ribbon.Toolbar.ShowCustomizeItem = false;
            // 
            // barBTconfigPEC
            // 
            this.barBTconfigPEC.Caption = "Configura PEC";
            this.barBTconfigPEC.Id = 1;
            this.barBTconfigPEC.Name = "barBTconfigPEC";
            this.barBTconfigPEC.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barBTconfigPEC.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barBTconfigPEC_ItemClick);
            // 
            // cbItalian
            // 
            this.cbItalian.Caption = "Italiano";
            this.cbItalian.GroupIndex = 1;
            this.cbItalian.Id = 2;
            this.cbItalian.Name = "cbItalian";
            this.cbItalian.CheckedChanged += new DevExpress.XtraBars.ItemClickEventHandler(this.cbEng_CheckedChanged);
            // 
            // cbEng
            // 
            this.cbEng.Caption = "English";
            this.cbEng.GroupIndex = 1;
            this.cbEng.Id = 3;
            this.cbEng.Name = "cbEng";
            this.cbEng.CheckedChanged += new DevExpress.XtraBars.ItemClickEventHandler(this.cbEng_CheckedChanged);
            // 
            // skinRibbonGalleryBarItem1
            // 
            this.skinRibbonGalleryBarItem1.Caption = "Tema";
            this.skinRibbonGalleryBarItem1.Id = 4;
            this.skinRibbonGalleryBarItem1.Name = "skinRibbonGalleryBarItem1";
            this.skinRibbonGalleryBarItem1.GalleryItemClick += new DevExpress.XtraBars.Ribbon.GalleryItemClickEventHandler(this.skinRibbonGalleryBarItem1_GalleryItemClick);
            // 
            // btInfo
            // 
            this.btInfo.Caption = "Info";
            this.btInfo.Id = 5;
            this.btInfo.Name = "btInfo";
            this.btInfo.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btInfo.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btInfo_ItemClick);
            // 
            // btCheckXML
            // 
            this.btCheckXML.Caption = "Valida XML";
            this.btCheckXML.Id = 6;
            this.btCheckXML.Name = "btCheckXML";
            this.btCheckXML.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btCheckXML.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btCheckXML_ItemClick);
            // 
            // barButtonFirma
            // 
            this.barButtonFirma.Caption = "Firma fatture";
            this.barButtonFirma.Id = 7;
            this.barButtonFirma.Name = "barButtonFirma";
            this.barButtonFirma.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonFirma.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonFirma_ItemClick);
            // 
            // barButtonViewFIle
            // 
            this.barButtonViewFIle.Caption = "Visualizza documento";
            this.barButtonViewFIle.Id = 8;
            this.barButtonViewFIle.Name = "barButtonViewFIle";
            this.barButtonViewFIle.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonViewFIle.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonViewFIle_ItemClick);
            // 
            // barButtonViewAttach
            // 
            this.barButtonViewAttach.Caption = "Visualizza allegati";
            this.barButtonViewAttach.Id = 9;
            this.barButtonViewAttach.Name = "barButtonViewAttach";
            this.barButtonViewAttach.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonViewAttach.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonViewAttach_ItemClick);
            // 
            // btApplyFilter
            // 
            this.btApplyFilter.Caption = "Applica filtro";
            this.btApplyFilter.Id = 10;
            this.btApplyFilter.Name = "btApplyFilter";
            this.btApplyFilter.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btApplyFilter.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btApplyFilter_ItemClick);
            // 
            // edDaData
            // 
            this.edDaData.Edit = this.repositoryItemDateEdit1;
            this.edDaData.EditWidth = 90;
            this.edDaData.Id = 11;
            this.edDaData.Name = "edDaData";
            // 
            // edAData
            // 
            this.edAData.Edit = this.repositoryItemDateEdit2;
            this.edAData.EditWidth = 90;
            this.edAData.Id = 12;
            this.edAData.Name = "edAData";
            this.edAData.EditValueChanged += new System.EventHandler(this.edAData_EditValueChanged);
            // 
            // lAData
            // 
            this.lAData.Caption = "A data";
            this.lAData.Id = 13;
            this.lAData.Name = "lAData";
            // 
            // lDaData
            // 
            this.lDaData.Caption = "Da data";
            this.lDaData.Id = 14;
            this.lDaData.Name = "lDaData";
            // 
            // edDaNumero
            // 
            this.edDaNumero.Edit = this.repositoryItemTextEdit5;
            this.edDaNumero.EditWidth = 70;
            this.edDaNumero.Id = 15;
            this.edDaNumero.Name = "edDaNumero";
            // 
            // edANumero
            // 
            this.edANumero.Edit = this.repositoryItemTextEdit6;
            this.edANumero.EditWidth = 70;
            this.edANumero.Id = 16;
            this.edANumero.Name = "edANumero";
            // 
            // lDaNumero
            // 
            this.lDaNumero.Caption = "Da numero";
            this.lDaNumero.Id = 17;
            this.lDaNumero.Name = "lDaNumero";
            // 
            // lANumero
            // 
            this.lANumero.Caption = "A numero";
            this.lANumero.Id = 18;
            this.lANumero.Name = "lANumero";
            // 
            // btClearFilter
            // 
            this.btClearFilter.Caption = "Rimuovi filtro";
            this.btClearFilter.Id = 19;
            this.btClearFilter.Name = "btClearFilter";
            this.btClearFilter.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btClearFilter.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btClearFilter_ItemClick);
            // 
            // cbRedStatus
            // 
            this.cbRedStatus.Id = 20;
            this.cbRedStatus.Name = "cbRedStatus";
            // 
            // cbGreenStatus
            // 
            this.cbGreenStatus.Id = 21;
            this.cbGreenStatus.Name = "cbGreenStatus";
            // 
            // lStatus
            // 
            this.lStatus.Caption = "Stato";
            this.lStatus.Id = 22;
            this.lStatus.Name = "lStatus";
            // 
            // lRagSoc
            // 
            this.lRagSoc.Caption = "Intestatario";
            this.lRagSoc.Id = 23;
            this.lRagSoc.Name = "lRagSoc";
            // 
            // cbStatus
            // 
            this.cbStatus.Edit = this.repCbStatus;
            this.cbStatus.EditWidth = 160;
            this.cbStatus.Id = 24;
            this.cbStatus.Name = "cbStatus";
            // 
            // lMaxNumRec
            // 
            this.lMaxNumRec.Caption = "Max record visual.";
            this.lMaxNumRec.Id = 25;
            this.lMaxNumRec.Name = "lMaxNumRec";
            // 
            // barEditItem1
            // 
            this.barEditItem1.Edit = this.repositoryItemTextEdit8;
            this.barEditItem1.Id = 26;
            this.barEditItem1.Name = "barEditItem1";
            // 
            // barEditMaxNumRecord
            // 
            this.barEditMaxNumRecord.Edit = this.edMaxNumRecord;
            this.barEditMaxNumRecord.EditWidth = 70;
            this.barEditMaxNumRecord.Id = 27;
            this.barEditMaxNumRecord.Name = "barEditMaxNumRecord";
            // 
            // edRagSoc
            // 
            this.edRagSoc.Edit = this.repositoryItemButtonEdit1;
            this.edRagSoc.EditWidth = 180;
            this.edRagSoc.Id = 28;
            this.edRagSoc.Name = "edRagSoc";
            // 
            // btSettings
            // 
            this.btSettings.Caption = "Impostazioni";
            this.btSettings.Id = 29;
            this.btSettings.Name = "btSettings";
            this.btSettings.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btSettings.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btSettings_ItemClick);
            // 
            // lStatusBarFilter
            // 
            this.lStatusBarFilter.Caption = "Filtro stato fattura :";
            this.lStatusBarFilter.Id = 30;
            this.lStatusBarFilter.Name = "lStatusBarFilter";
            // 
            // btInvoiceDatails
            // 
            this.btInvoiceDatails.Caption = "Dettaglio stato";
            this.btInvoiceDatails.Id = 31;
            this.btInvoiceDatails.Name = "btInvoiceDatails";
            this.btInvoiceDatails.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btInvoiceDatails.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btInvoiceDatails_ItemClick);
            // 
            // barStaticItem2
            // 
            this.barStaticItem2.Caption = "Registro IVA";
            this.barStaticItem2.Id = 32;
            this.barStaticItem2.Name = "barStaticItem2";
            // 
            // barEditRegIva
            // 
            this.barEditRegIva.Edit = this.cbRegIva;
            this.barEditRegIva.EditWidth = 150;
            this.barEditRegIva.Id = 33;
            this.barEditRegIva.Name = "barEditRegIva";
            // 
            // btSendEmail
            // 
            this.btSendEmail.Caption = "Invia a SdI";
            this.btSendEmail.Id = 34;
            this.btSendEmail.Name = "btSendEmail";
            this.btSendEmail.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btSendEmail.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btSendEmail_ItemClick);
            // 
            // btContabilizza
            // 
            this.btContabilizza.Caption = "Contabilizza";
            this.btContabilizza.Id = 35;
            this.btContabilizza.Name = "btContabilizza";
            this.btContabilizza.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // Tag: the event code the host ERP receives through FireEvent (10, 20 and 30 are other events).
            this.btContabilizza.Tag = 40;
            this.btContabilizza.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btContabilizza_ItemClick);
            // 
            // btRiattiva
            // 
            this.btRiattiva.Caption = "Riattiva documento";
            this.btRiattiva.Id = 36;
            this.btRiattiva.Name = "btRiattiva";
            this.btRiattiva.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRiattiva.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRiattiva_ItemClick);
            // 
            // btRiceviEmail
            // 
            this.btRiceviEmail.Caption = "Ricevi da SdI";
            this.btRiceviEmail.Id = 37;
            this.btRiceviEmail.Name = "btRiceviEmail";
            this.btRiceviEmail.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRiceviEmail.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRiceviEmail_ItemClick);
            // 
            // btRevisioneDoc
            // 
            this.btRevisioneDoc.Caption = "Revisione documento";
            this.btRevisioneDoc.Id = 38;
            this.btRevisioneDoc.Name = "btRevisioneDoc";
            this.btRevisioneDoc.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRevisioneDoc.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRevisioneDoc_ItemClick);
            // 
            // btRevisionePNIVA
            // 
            this.btRevisionePNIVA.Caption = "Revisione prima nota IVA";
            this.btRevisionePNIVA.Id = 39;
            this.btRevisionePNIVA.Name = "btRevisionePNIVA";
            this.btRevisionePNIVA.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRevisionePNIVA.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRevisionePNIVA_ItemClick);
            // 
            // lnotused
            // 
            this.lnotused.Id = 40;
            this.lnotused.Name = "lnotused";
            // 
            // barEditItem2
            // 
            this.barEditItem2.Edit = this.repositoryItemDateEdit3;
            this.barEditItem2.Id = 41;
            this.barEditItem2.Name = "barEditItem2";
            // 
            // barStaticItem4
            // 
            this.barStaticItem4.Id = 42;
            this.barStaticItem4.Name = "barStaticItem4";
            // 
            // barEditItem3
            // 
            this.barEditItem3.Edit = this.repositoryItemDateEdit4;
            this.barEditItem3.Id = 43;
            this.barEditItem3.Name = "barEditItem3";
            // 
            // lnotused2
            // 
            this.lnotused2.Id = 44;
            this.lnotused2.Name = "lnotused2";
            // 
            // barEditItem4
            // 
            this.barEditItem4.Edit = this.repositoryItemDateEdit5;
            this.barEditItem4.Id = 45;
            this.barEditItem4.Name = "barEditItem4";
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Id = 46;
            this.barButtonItem1.Name = "barButtonItem1";
            // 
            // barStaticItem3
            // 
            this.barStaticItem3.Id = 47;
            this.barStaticItem3.Name = "barStaticItem3";
            // 
            // barButtonGroup1
            // 
            this.barButtonGroup1.Id = 48;
            this.barButtonGroup1.Name = "barButtonGroup1";
            // 
            // lDaDataRicez
            // 
            this.lDaDataRicez.Caption = "Da data ricez.";
            this.lDaDataRicez.Id = 49;
            this.lDaDataRicez.Name = "lDaDataRicez";
            // 
            // edDaDataRicez
            // 
            this.edDaDataRicez.Edit = this.repositoryItemDateEdit6;
            this.edDaDataRicez.EditWidth = 90;
            this.edDaDataRicez.Id = 50;
            this.edDaDataRicez.Name = "edDaDataRicez";
            this.edDaDataRicez.EditValueChanged += new System.EventHandler(this.edDaDataRicez_EditValueChanged);
            // 
            // lADataRicez
            // 
            this.lADataRicez.Caption = "A data ricez.";
            this.lADataRicez.Id = 51;
            this.lADataRicez.Name = "lADataRicez";
            // 
            // edADataRicez
            // 
            this.edADataRicez.Edit = this.repositoryItemDateEdit7;
            this.edADataRicez.EditWidth = 90;
            this.edADataRicez.Id = 52;
            this.edADataRicez.Name = "edADataRicez";
            // 
            // barButtonGroup2
            // 
            this.barButtonGroup2.Id = 53;
            this.barButtonGroup2.Name = "barButtonGroup2";
            // 
            // barStaticItem7
            // 
            this.barStaticItem7.Id = 54;
            this.barStaticItem7.Name = "barStaticItem7";
            // 
            // barStaticItem8
            // 
            this.barStaticItem8.Id = 55;
            this.barStaticItem8.Name = "barStaticItem8";
            // 
            // barEditItem7
            // 
            this.barEditItem7.Edit = this.repositoryItemDateEdit8;
            this.barEditItem7.Id = 56;
            this.barEditItem7.Name = "barEditItem7";
            // 
            // barEditItem8
            // 
            this.barEditItem8.Edit = this.repositoryItemDateEdit9;
            this.barEditItem8.Id = 57;
            this.barEditItem8.Name = "barEditItem8";
            // 
            // btElaboraNotifica
            // 
            this.btElaboraNotifica.Caption = "Elabora notifica";
            this.btElaboraNotifica.Id = 58;
            this.btElaboraNotifica.Name = "btElaboraNotifica";
            this.btElaboraNotifica.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // btVisualizzaNotifica
            // 
            this.btVisualizzaNotifica.Caption = "Visualizza notifica";
            this.btVisualizzaNotifica.Id = 59;
            this.btVisualizzaNotifica.Name = "btVisualizzaNotifica";
            this.btVisualizzaNotifica.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // btLegenda
            // 
            this.btLegenda.Caption = "Legenda";
            this.btLegenda.Id = 60;
            this.btLegenda.Name = "btLegenda";
            this.btLegenda.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btLegenda.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btLegenda_ItemClick);
            // 
            // btCheckAsOK
            // 
            this.btCheckAsOK.Caption = "Segna come consegnata";
            this.btCheckAsOK.Id = 61;
            this.btCheckAsOK.Name = "btCheckAsOK";
            this.btCheckAsOK.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btCheckAsOK.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btCheckAsOK_ItemClick);
            // 
            // btContabChangeStatus
            // 
            this.btContabChangeStatus.Caption = "Cambia stato contabiliz.";
            this.btContabChangeStatus.Id = 62;
            this.btContabChangeStatus.Name = "btContabChangeStatus";
            this.btContabChangeStatus.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btContabChangeStatus.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btContabChangeStatus_ItemClick);
            // 
            // barSoloPA
            // 
            this.barSoloPA.Caption = "Solo fatture P.A.";
            this.barSoloPA.Edit = this.repositoryItemCheckEdit2;
            this.barSoloPA.EditValue = false;
            this.barSoloPA.EditWidth = 20;
            this.barSoloPA.Id = 63;
            this.barSoloPA.Name = "barSoloPA";
            // 
            // btResetSendStatus
            // 
            this.btResetSendStatus.Caption = "Reimposta da inviare";
            this.btResetSendStatus.Id = 64;
            this.btResetSendStatus.Name = "btResetSendStatus";
            this.btResetSendStatus.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btResetSendStatus.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btResetSendStatus_ItemClick);
            // 
            // btExportXML
            // 
            this.btExportXML.Caption = "Esporta XML";
            this.btExportXML.Id = 65;
            this.btExportXML.Name = "btExportXML";
            this.btExportXML.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btExportXML.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btExportXML_ItemClick);
            // 
            // btRefreshGrid
            // 
            this.btRefreshGrid.Caption = "Aggiorna griglia";
            this.btRefreshGrid.Id = 66;
            this.btRefreshGrid.Name = "btRefreshGrid";
            this.btRefreshGrid.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRefreshGrid.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRefreshGrid_ItemClick);
            // 
            // btShowLogImportFE
            // 
            this.btShowLogImportFE.Caption = "Log importazione";
            this.btShowLogImportFE.Id = 67;
            this.btShowLogImportFE.Name = "btShowLogImportFE";
            this.btShowLogImportFE.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btShowLogImportFE.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btShowLogImportFE_ItemClick);
            // 
            // btSaveGrid2
            // 
            this.btSaveGrid2.Caption = "Salva griglia";
            this.btSaveGrid2.Id = 68;
            this.btSaveGrid2.Name = "btSaveGrid2";
            this.btSaveGrid2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // barStaticItem5
            // 
            this.barStaticItem5.Id = 69;
            this.barStaticItem5.Name = "barStaticItem5";
            // 
            // barStaticItem6
            // 
            this.barStaticItem6.Id = 70;
            this.barStaticItem6.Name = "barStaticItem6";
            // 
            // barStaticItem9
            // 
            this.barStaticItem9.Id = 71;
            this.barStaticItem9.Name = "barStaticItem9";
            // 
            // barButtonGroup3
            // 
            this.barButtonGroup3.Id = 72;
            this.barButtonGroup3.Name = "barButtonGroup3";
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Id = 73;
            this.barButtonItem2.Name = "barButtonItem2";
            // 
            // barButtonGroup4
            // 
            this.barButtonGroup4.Id = 74;
            this.barButtonGroup4.Name = "barButtonGroup4";
            // 
            // barButtonGroup5
            // 
            this.barButtonGroup5.Id = 75;
            this.barButtonGroup5.Name = "barButtonGroup5";
            // 
            // barButtonGroup6
            // 
            this.barButtonGroup6.Id = 76;
            this.barButtonGroup6.Name = "barButtonGroup6";
            // 
            // barButtonGroup7
            // 
            this.barButtonGroup7.Id = 77;
            this.barButtonGroup7.Name = "barButtonGroup7";
            // 
            // barButtonGroup8
            // 
            this.barButtonGroup8.Id = 78;
            this.barButtonGroup8.Name = "barButtonGroup8";
            // 
            // barButtonGroup9
            // 
            this.barButtonGroup9.Id = 79;
            this.barButtonGroup9.Name = "barButtonGroup9";
            // 
            // barButtonGroup10
            // 
            this.barButtonGroup10.Id = 80;
            this.barButtonGroup10.Name = "barButtonGroup10";
            // 
            // barButtonGroup11
            // 
            this.barButtonGroup11.Id = 81;
            this.barButtonGroup11.Name = "barButtonGroup11";
            // 
            // barButtonGroup12
            // 
            this.barButtonGroup12.Id = 82;
            this.barButtonGroup12.Name = "barButtonGroup12";
            // 
            // barButtonItem3
            // 
            this.barButtonItem3.Id = 83;
            this.barButtonItem3.Name = "barButtonItem3";
            // 
            // barStaticItem1
            // 
            this.barStaticItem1.Id = 84;
            this.barStaticItem1.Name = "barStaticItem1";
            // 
            // lStatusBarTOTFE
            // 
            this.lStatusBarTOTFE.Caption = "Totale fatture attive : n.d.";
            this.lStatusBarTOTFE.Id = 85;
            this.lStatusBarTOTFE.Name = "lStatusBarTOTFE";
            // 
            // lStatusBarFETOSEND
            // 
            this.lStatusBarFETOSEND.Caption = "Totale fatture da inviare : n.d.";
            this.lStatusBarFETOSEND.Id = 86;
            this.lStatusBarFETOSEND.Name = "lStatusBarFETOSEND";
            // 
            // barEditItem5
            // 
            this.barEditItem5.Edit = this.repositoryItemPictureEdit1;
            this.barEditItem5.Id = 87;
            this.barEditItem5.Name = "barEditItem5";
            // 
            // barButtonItem4
            // 
            this.barButtonItem4.Id = 88;
            this.barButtonItem4.Name = "barButtonItem4";
            // 
            // barButtonItem5
            // 
            this.barButtonItem5.Id = 89;
            this.barButtonItem5.Name = "barButtonItem5";
            // 
            // lStatusBarTOTFR
            // 
            this.lStatusBarTOTFR.Caption = "Totale fatture passive : n.d.";
            this.lStatusBarTOTFR.Id = 90;
            this.lStatusBarTOTFR.Name = "lStatusBarTOTFR";
            // 
            // barButtonItem6
            // 
            this.barButtonItem6.Id = 91;
            this.barButtonItem6.Name = "barButtonItem6";
            // 
            // lStatusBarFRdaContab
            // 
            this.lStatusBarFRdaContab.Caption = "Totale fatture da contabilizzare : n.d.";
            this.lStatusBarFRdaContab.Id = 92;
            this.lStatusBarFRdaContab.Name = "lStatusBarFRdaContab";
            // 
            // barButtonItem7
            // 
            this.barButtonItem7.Id = 93;
            this.barButtonItem7.Name = "barButtonItem7";
            // 
            // lStatusBarFattInGriglia
            // 
            this.lStatusBarFattInGriglia.Caption = "Fatture elencate in tabella : n.d.";
            this.lStatusBarFattInGriglia.Id = 94;
            this.lStatusBarFattInGriglia.Name = "lStatusBarFattInGriglia";
            // 
            // btRefreshChart
            // 
            this.btRefreshChart.Caption = "Aggiorna grafici";
            this.btRefreshChart.Id = 95;
            this.btRefreshChart.Name = "btRefreshChart";
            this.btRefreshChart.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRefreshChart.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRefreshChart_ItemClick);
            // 
            // btFilterOffChart
            // 
            this.btFilterOffChart.Caption = "Rimuovi filtro";
            this.btFilterOffChart.Id = 96;
            this.btFilterOffChart.Name = "btFilterOffChart";
            this.btFilterOffChart.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btFilterOffChart.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btFilterOffChart_ItemClick);
            // 
            // edDaDataChart
            // 
            this.edDaDataChart.Edit = this.repositoryItemDateEdit10;
            this.edDaDataChart.EditWidth = 90;
            this.edDaDataChart.Id = 97;
            this.edDaDataChart.Name = "edDaDataChart";
            // 
            // edADataChart
            // 
            this.edADataChart.Edit = this.repositoryItemDateEdit11;
            this.edADataChart.EditWidth = 90;
            this.edADataChart.Id = 98;
            this.edADataChart.Name = "edADataChart";
            // 
            // lDadataChart
            // 
            this.lDadataChart.Caption = "Da data";
            this.lDadataChart.Id = 99;
            this.lDadataChart.Name = "lDadataChart";
            // 
            // lAdataChart
            // 
            this.lAdataChart.Caption = "A data";
            this.lAdataChart.Id = 100;
            this.lAdataChart.Name = "lAdataChart";
            // 
            // btPrintChart
            // 
            this.btPrintChart.Caption = "Stampa";
            this.btPrintChart.Id = 101;
            this.btPrintChart.Name = "btPrintChart";
            this.btPrintChart.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btPrintChart.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btPrintChart_ItemClick);
            // 
            // rgSelectType
            // 
            this.rgSelectType.Edit = this.repositoryItemRadioGroup1;
            this.rgSelectType.EditHeight = 42;
            this.rgSelectType.EditValue = 0;
            this.rgSelectType.EditWidth = 190;
            this.rgSelectType.Id = 102;
            this.rgSelectType.Name = "rgSelectType";
            // 
            // barStaticItem10
            // 
            this.barStaticItem10.Id = 103;
            this.barStaticItem10.Name = "barStaticItem10";
            // 
            // barStaticItem11
            // 
            this.barStaticItem11.Id = 104;
            this.barStaticItem11.Name = "barStaticItem11";
            // 
            // cbSPPUser
            // 
            this.cbSPPUser.Caption = "Utente";
            this.cbSPPUser.Edit = this.repositoryItemSPPUser;
            this.cbSPPUser.EditWidth = 110;
            this.cbSPPUser.Id = 105;
            this.cbSPPUser.Name = "cbSPPUser";
            // 
            // btAssignFRUser
            // 
            this.btAssignFRUser.Caption = "Assegna utente";
            this.btAssignFRUser.Id = 106;
            this.btAssignFRUser.Name = "btAssignFRUser";
            this.btAssignFRUser.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btAssignFRUser.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btAssignFRUser_ItemClick);
            // 
            // barStaticItem12
            // 
            this.barStaticItem12.Id = 107;
            this.barStaticItem12.Name = "barStaticItem12";
            // 
            // barStaticItem13
            // 
            this.barStaticItem13.Id = 108;
            this.barStaticItem13.Name = "barStaticItem13";
            // 
            // barStaticItem14
            // 
            this.barStaticItem14.Id = 109;
            this.barStaticItem14.Name = "barStaticItem14";
            // 
            // mYear
            // 
            this.mYear.Caption = "Anno rif.";
            this.mYear.Id = 110;
            this.mYear.Name = "mYear";
            this.mYear.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.mYear_ItemClick);
            this.mYear.ListItemClick += new DevExpress.XtraBars.ListItemClickEventHandler(this.mYear_ListItemClick);
            // 
            // lbarStaticItemTotNSO
            // 
            this.lbarStaticItemTotNSO.Caption = "Totale ordini NSO : n.d.";
            this.lbarStaticItemTotNSO.Id = 111;
            this.lbarStaticItemTotNSO.Name = "lbarStaticItemTotNSO";
            // 
            // barButtonItem8
            // 
            this.barButtonItem8.Id = 112;
            this.barButtonItem8.Name = "barButtonItem8";
            // 
            // barButtonItem9
            // 
            this.barButtonItem9.Id = 113;
            this.barButtonItem9.Name = "barButtonItem9";
            // 
            // cbChartYear
            // 
            this.cbChartYear.Caption = "Anno";
            this.cbChartYear.Edit = this.cbEditChartYear;
            this.cbChartYear.EditWidth = 80;
            this.cbChartYear.Id = 114;
            this.cbChartYear.Name = "cbChartYear";
            this.cbChartYear.EditValueChanged += new System.EventHandler(this.cbChartYear_EditValueChanged);
            // 
            // CheckItemVoidControlChart
            // 
            this.CheckItemVoidControlChart.Caption = "";
            this.CheckItemVoidControlChart.Id = 115;
            this.CheckItemVoidControlChart.Name = "CheckItemVoidControlChart";
            // 
            // btCicloPasssivo
            // 
            this.btCicloPasssivo.Caption = "Ciclo passivo";
            this.btCicloPasssivo.Id = 116;
            this.btCicloPasssivo.Name = "btCicloPasssivo";
            this.btCicloPasssivo.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // Tag: the event code the host ERP receives through FireEvent (10, 20 and 30 are other events).
            this.btCicloPasssivo.Tag = 50;
            this.btCicloPasssivo.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btCicloPasssivo_ItemClick);
            // 
            // btNsoToOBVARIX
            // 
            this.btNsoToOBVARIX.Caption = "Acquisisci ordine";
            this.btNsoToOBVARIX.Id = 117;
            this.btNsoToOBVARIX.Name = "btNsoToOBVARIX";
            this.btNsoToOBVARIX.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // Tag: the event code the host ERP receives through FireEvent (10, 20 and 30 are other events).
            this.btNsoToOBVARIX.Tag = 60;
            this.btNsoToOBVARIX.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btNsoToOBVARIX_ItemClick);
            // 
            // barCheckItemAutoFatture
            // 
            this.barCheckItemAutoFatture.Caption = "Solo autofatture";
            this.barCheckItemAutoFatture.Id = 118;
            this.barCheckItemAutoFatture.Name = "barCheckItemAutoFatture";
            // 
            // repositoryItemImageComboBox1
            // 
            this.repositoryItemImageComboBox1.AutoHeight = false;
            this.repositoryItemImageComboBox1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemImageComboBox1.Name = "repositoryItemImageComboBox1";
            // 
            // repositoryItemTreeListLookUpEdit1
            // 
            this.repositoryItemTreeListLookUpEdit1.AutoHeight = false;
            this.repositoryItemTreeListLookUpEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemTreeListLookUpEdit1.Name = "repositoryItemTreeListLookUpEdit1";
            // 
            // repositoryItemDateEdit1
            // 
            this.repositoryItemDateEdit1.AutoHeight = false;
            this.repositoryItemDateEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit1.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit1.Name = "repositoryItemDateEdit1";
            // 
            // repositoryItemDateEdit2
            // 
            this.repositoryItemDateEdit2.AutoHeight = false;
            this.repositoryItemDateEdit2.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit2.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit2.Name = "repositoryItemDateEdit2";
            // 
            // repositoryItemTextEdit1
            // 
            this.repositoryItemTextEdit1.AutoHeight = false;
            this.repositoryItemTextEdit1.Name = "repositoryItemTextEdit1";
            // 
            // repositoryItemTextEdit2
            // 
            this.repositoryItemTextEdit2.AutoHeight = false;
            this.repositoryItemTextEdit2.Name = "repositoryItemTextEdit2";
            // 
            // repositoryItemTextEdit3
            // 
            this.repositoryItemTextEdit3.AutoHeight = false;
            this.repositoryItemTextEdit3.Name = "repositoryItemTextEdit3";
            // 
            // repositoryItemTextEdit4
            // 
            this.repositoryItemTextEdit4.AutoHeight = false;
            this.repositoryItemTextEdit4.Name = "repositoryItemTextEdit4";
            // 
            // repositoryItemBreadCrumbEdit1
            // 
            this.repositoryItemBreadCrumbEdit1.AutoHeight = false;
            this.repositoryItemBreadCrumbEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemBreadCrumbEdit1.Name = "repositoryItemBreadCrumbEdit1";
            // 
            // repositoryItemTextEdit5
            // 
            this.repositoryItemTextEdit5.AutoHeight = false;
            this.repositoryItemTextEdit5.Name = "repositoryItemTextEdit5";
            // 
            // repositoryItemTextEdit6
            // 
            this.repositoryItemTextEdit6.AutoHeight = false;
            this.repositoryItemTextEdit6.Name = "repositoryItemTextEdit6";
            // 
            // repositoryItemTreeListLookUpEdit2
            // 
            this.repositoryItemTreeListLookUpEdit2.AutoHeight = false;
            this.repositoryItemTreeListLookUpEdit2.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemTreeListLookUpEdit2.Name = "repositoryItemTreeListLookUpEdit2";
            // 
            // repCbStatus
            // 
            this.repCbStatus.AutoHeight = false;
            this.repCbStatus.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repCbStatus.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.repCbStatus.Name = "repCbStatus";
            // 
            // repositoryItemTextEdit7
            // 
            this.repositoryItemTextEdit7.AutoHeight = false;
            this.repositoryItemTextEdit7.Name = "repositoryItemTextEdit7";
            // 
            // repositoryItemTextEdit8
            // 
            this.repositoryItemTextEdit8.AutoHeight = false;
            this.repositoryItemTextEdit8.Name = "repositoryItemTextEdit8";
            // 
            // edMaxNumRecord
            // 
            this.edMaxNumRecord.AutoHeight = false;
            this.edMaxNumRecord.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edMaxNumRecord.IsFloatValue = false;
            this.edMaxNumRecord.Name = "edMaxNumRecord";
            // 
            // repositoryItemButtonEdit1
            // 
            this.repositoryItemButtonEdit1.AutoHeight = false;
            this.repositoryItemButtonEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.repositoryItemButtonEdit1.Name = "repositoryItemButtonEdit1";
            this.repositoryItemButtonEdit1.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.repositoryItemButtonEdit1_ButtonClick);
            // 
            // repositoryItemProgressBar1
            // 
            this.repositoryItemProgressBar1.AutoHeight = false;
            this.repositoryItemProgressBar1.Name = "repositoryItemProgressBar1";
            // 
            // repositoryItemZoomTrackBar1
            // 
            this.repositoryItemZoomTrackBar1.AutoHeight = false;
            this.repositoryItemZoomTrackBar1.Name = "repositoryItemZoomTrackBar1";
            // 
            // repositoryItemComboBox1
            // 
            this.repositoryItemComboBox1.AutoHeight = false;
            this.repositoryItemComboBox1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox1.Name = "repositoryItemComboBox1";
            // 
            // cbRegIva
            // 
            this.cbRegIva.AutoHeight = false;
            this.cbRegIva.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbRegIva.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbRegIva.Name = "cbRegIva";
            // 
            // repositoryItemDateEdit3
            // 
            this.repositoryItemDateEdit3.AutoHeight = false;
            this.repositoryItemDateEdit3.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit3.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit3.Name = "repositoryItemDateEdit3";
            // 
            // repositoryItemDateEdit4
            // 
            this.repositoryItemDateEdit4.AutoHeight = false;
            this.repositoryItemDateEdit4.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit4.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit4.Name = "repositoryItemDateEdit4";
            // 
            // repositoryItemDateEdit5
            // 
            this.repositoryItemDateEdit5.AutoHeight = false;
            this.repositoryItemDateEdit5.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit5.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit5.Name = "repositoryItemDateEdit5";
            // 
            // repositoryItemDateEdit6
            // 
            this.repositoryItemDateEdit6.AutoHeight = false;
            this.repositoryItemDateEdit6.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit6.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit6.Name = "repositoryItemDateEdit6";
            // 
            // repositoryItemDateEdit7
            // 
            this.repositoryItemDateEdit7.AutoHeight = false;
            this.repositoryItemDateEdit7.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit7.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit7.Name = "repositoryItemDateEdit7";
            // 
            // repositoryItemDateEdit8
            // 
            this.repositoryItemDateEdit8.AutoHeight = false;
            this.repositoryItemDateEdit8.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit8.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit8.Name = "repositoryItemDateEdit8";
            // 
            // repositoryItemDateEdit9
            // 
            this.repositoryItemDateEdit9.AutoHeight = false;
            this.repositoryItemDateEdit9.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit9.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit9.Name = "repositoryItemDateEdit9";
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.Caption = "";
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // repositoryItemPictureEdit1
            // 
            this.repositoryItemPictureEdit1.AutoHeight = false;
            this.repositoryItemPictureEdit1.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.repositoryItemPictureEdit1.Name = "repositoryItemPictureEdit1";
            // 
            // repositoryItemDateEdit10
            // 
            this.repositoryItemDateEdit10.AutoHeight = false;
            this.repositoryItemDateEdit10.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit10.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit10.Name = "repositoryItemDateEdit10";
            // 
            // repositoryItemDateEdit11
            // 
            this.repositoryItemDateEdit11.AutoHeight = false;
            this.repositoryItemDateEdit11.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit11.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit11.Name = "repositoryItemDateEdit11";
            // 
            // repositoryItemRadioGroup1
            // 
            this.repositoryItemRadioGroup1.AutoHeight = false;
            this.repositoryItemRadioGroup1.Columns = 1;
            this.repositoryItemRadioGroup1.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Sel. per data e num. doc."),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Sel. data ric. e num. protoc.")});
            this.repositoryItemRadioGroup1.Name = "repositoryItemRadioGroup1";
            // 
            // repositoryItemComboBox2
            // 
            this.repositoryItemComboBox2.AutoHeight = false;
            this.repositoryItemComboBox2.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox2.Name = "repositoryItemComboBox2";
            // 
            // repositoryItemSPPUser
            // 
            this.repositoryItemSPPUser.AutoHeight = false;
            this.repositoryItemSPPUser.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemSPPUser.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.repositoryItemSPPUser.Name = "repositoryItemSPPUser";
            // 
            // cbEditChartYear
            // 
            this.cbEditChartYear.AutoHeight = false;
            this.cbEditChartYear.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbEditChartYear.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbEditChartYear.Name = "cbEditChartYear";
            // 
            // repositoryItemComboBox4
            // 
            this.repositoryItemComboBox4.AutoHeight = false;
            this.repositoryItemComboBox4.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox4.Name = "repositoryItemComboBox4";
            // 
            // ribbonPageFncSelect
            // 
            this.ribbonPageFncSelect.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageFirma,
            this.ribbonPageGestione,
            this.ribbonPageGroup6,
            this.ribbonPageGroupSetup});
            this.ribbonPageFncSelect.Name = "ribbonPageFncSelect";
            this.ribbonPageFncSelect.Text = "Funzioni";
            // 
            // ribbonPageSelectionFilter
            // 
            this.ribbonPageSelectionFilter.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2,
            this.ribbonPageGroupDataRicez,
            this.ribbonPageGroupKindSelection,
            this.ribbonPageGroup3,
            this.ribbonPageGroup4,
            this.ribbonPageGroup5,
            this.ribbonPageGroup7,
            this.ribbonPageGroup11});
            this.ribbonPageSelectionFilter.Name = "ribbonPageSelectionFilter";
            this.ribbonPageSelectionFilter.Text = "Filtri";
            // 
            // ribbonPageChart
            // 
            this.ribbonPageChart.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup8,
            this.ribbonPageGroup9,
            this.ribbonPageGroup10});
            this.ribbonPageChart.Name = "ribbonPageChart";
            this.ribbonPageChart.Text = "Riepilogo";
            // 
            // ribbonPageFirma
            // 
            this.ribbonPageFirma.ItemLinks.Add(this.btCheckXML);
            this.ribbonPageFirma.ItemLinks.Add(this.barButtonFirma);
            this.ribbonPageFirma.Name = "ribbonPageFirma";
            this.ribbonPageFirma.ShowCaptionButton = false;
            this.ribbonPageFirma.Text = "Firma e validazione";
            // 
            // ribbonPageGestione
            // 
            this.ribbonPageGestione.ItemLinks.Add(this.btSendEmail);
            this.ribbonPageGestione.ItemLinks.Add(this.btRiceviEmail);
            this.ribbonPageGestione.ItemLinks.Add(this.btElaboraNotifica);
            this.ribbonPageGestione.ItemLinks.Add(this.btContabilizza);
            this.ribbonPageGestione.ItemLinks.Add(this.btCicloPasssivo);
            this.ribbonPageGestione.ItemLinks.Add(this.btNsoToOBVARIX);
            this.ribbonPageGestione.ItemLinks.Add(this.btContabChangeStatus);
            this.ribbonPageGestione.ItemLinks.Add(this.btAssignFRUser);
            this.ribbonPageGestione.ItemLinks.Add(this.btCheckAsOK);
            this.ribbonPageGestione.ItemLinks.Add(this.btResetSendStatus);
            this.ribbonPageGestione.ItemLinks.Add(this.btRiattiva);
            this.ribbonPageGestione.ItemLinks.Add(this.btRevisioneDoc);
            this.ribbonPageGestione.ItemLinks.Add(this.btRevisionePNIVA);
            this.ribbonPageGestione.ItemLinks.Add(this.btExportXML);
            this.ribbonPageGestione.Name = "ribbonPageGestione";
            this.ribbonPageGestione.ShowCaptionButton = false;
            this.ribbonPageGestione.Text = "Gestione";
            // 
            // ribbonPageGroup6
            // 
            this.ribbonPageGroup6.ItemLinks.Add(this.barButtonViewFIle);
            this.ribbonPageGroup6.ItemLinks.Add(this.btVisualizzaNotifica);
            this.ribbonPageGroup6.ItemLinks.Add(this.barButtonViewAttach);
            this.ribbonPageGroup6.ItemLinks.Add(this.btInvoiceDatails);
            this.ribbonPageGroup6.ItemLinks.Add(this.btLegenda);
            this.ribbonPageGroup6.ItemLinks.Add(this.btRefreshGrid);
            this.ribbonPageGroup6.ItemLinks.Add(this.btShowLogImportFE);
            this.ribbonPageGroup6.ItemLinks.Add(this.btSaveGrid2);
            this.ribbonPageGroup6.Name = "ribbonPageGroup6";
            this.ribbonPageGroup6.ShowCaptionButton = false;
            this.ribbonPageGroup6.Text = "Visualizza";
            // 
            // ribbonPageGroupSetup
            // 
            this.ribbonPageGroupSetup.ItemLinks.Add(this.barBTconfigPEC);
            this.ribbonPageGroupSetup.ItemLinks.Add(this.btSettings);
            this.ribbonPageGroupSetup.ItemLinks.Add(this.cbItalian, true);
            this.ribbonPageGroupSetup.ItemLinks.Add(this.cbEng);
            this.ribbonPageGroupSetup.ItemLinks.Add(this.skinRibbonGalleryBarItem1);
            this.ribbonPageGroupSetup.ItemLinks.Add(this.btInfo, true);
            this.ribbonPageGroupSetup.Name = "ribbonPageGroupSetup";
            this.ribbonPageGroupSetup.ShowCaptionButton = false;
            this.ribbonPageGroupSetup.Text = "Impostazioni";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.btApplyFilter);
            this.ribbonPageGroup1.ItemLinks.Add(this.btClearFilter);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.ShowCaptionButton = false;
            this.ribbonPageGroup1.Text = "Filtro";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.lDaData);
            this.ribbonPageGroup2.ItemLinks.Add(this.edDaData);
            this.ribbonPageGroup2.ItemLinks.Add(this.lAData);
            this.ribbonPageGroup2.ItemLinks.Add(this.edAData);
            this.ribbonPageGroup2.ItemLinks.Add(this.lDaNumero, true);
            this.ribbonPageGroup2.ItemLinks.Add(this.edDaNumero);
            this.ribbonPageGroup2.ItemLinks.Add(this.lANumero);
            this.ribbonPageGroup2.ItemLinks.Add(this.edANumero);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.ShowCaptionButton = false;
            this.ribbonPageGroup2.Text = "Data e numero documento";
            // 
            // ribbonPageGroupDataRicez
            // 
            this.ribbonPageGroupDataRicez.ItemLinks.Add(this.lDaDataRicez);
            this.ribbonPageGroupDataRicez.ItemLinks.Add(this.edDaDataRicez);
            this.ribbonPageGroupDataRicez.ItemLinks.Add(this.lADataRicez);
            this.ribbonPageGroupDataRicez.ItemLinks.Add(this.edADataRicez);
            this.ribbonPageGroupDataRicez.Name = "ribbonPageGroupDataRicez";
            this.ribbonPageGroupDataRicez.ShowCaptionButton = false;
            this.ribbonPageGroupDataRicez.Text = "Data ricezione";
            // 
            // ribbonPageGroupKindSelection
            // 
            this.ribbonPageGroupKindSelection.ItemLinks.Add(this.rgSelectType);
            this.ribbonPageGroupKindSelection.Name = "ribbonPageGroupKindSelection";
            this.ribbonPageGroupKindSelection.ShowCaptionButton = false;
            this.ribbonPageGroupKindSelection.Text = "Tipo selezione";
            // 
            // ribbonPageGroup3
            // 
            this.ribbonPageGroup3.ItemLinks.Add(this.lStatus);
            this.ribbonPageGroup3.ItemLinks.Add(this.cbStatus);
            this.ribbonPageGroup3.Name = "ribbonPageGroup3";
            this.ribbonPageGroup3.ShowCaptionButton = false;
            this.ribbonPageGroup3.Text = "Stato";
            // 
            // ribbonPageGroup4
            // 
            this.ribbonPageGroup4.ItemLinks.Add(this.lRagSoc);
            this.ribbonPageGroup4.ItemLinks.Add(this.edRagSoc);
            this.ribbonPageGroup4.Name = "ribbonPageGroup4";
            this.ribbonPageGroup4.ShowCaptionButton = false;
            this.ribbonPageGroup4.Text = "Intestatario";
            // 
            // ribbonPageGroup5
            // 
            this.ribbonPageGroup5.ItemLinks.Add(this.barStaticItem2);
            this.ribbonPageGroup5.ItemLinks.Add(this.barEditRegIva);
            this.ribbonPageGroup5.ItemLinks.Add(this.lMaxNumRec, true);
            this.ribbonPageGroup5.ItemLinks.Add(this.barEditMaxNumRecord);
            this.ribbonPageGroup5.Name = "ribbonPageGroup5";
            this.ribbonPageGroup5.ShowCaptionButton = false;
            this.ribbonPageGroup5.Text = "Registro IVA e record";
            // 
            // ribbonPageGroup7
            // 
            this.ribbonPageGroup7.ItemLinks.Add(this.barSoloPA);
            this.ribbonPageGroup7.ItemLinks.Add(this.barCheckItemAutoFatture);
            this.ribbonPageGroup7.Name = "ribbonPageGroup7";
            this.ribbonPageGroup7.ShowCaptionButton = false;
            this.ribbonPageGroup7.Text = "Opzioni";
            // 
            // ribbonPageGroup11
            // 
            this.ribbonPageGroup11.ItemLinks.Add(this.cbSPPUser);
            this.ribbonPageGroup11.Name = "ribbonPageGroup11";
            this.ribbonPageGroup11.ShowCaptionButton = false;
            this.ribbonPageGroup11.Text = "Utente";
            // 
            // ribbonPageGroup8
            // 
            this.ribbonPageGroup8.ItemLinks.Add(this.lDadataChart);
            this.ribbonPageGroup8.ItemLinks.Add(this.edDaDataChart);
            this.ribbonPageGroup8.ItemLinks.Add(this.lAdataChart);
            this.ribbonPageGroup8.ItemLinks.Add(this.edADataChart);
            this.ribbonPageGroup8.ItemLinks.Add(this.cbChartYear, true);
            this.ribbonPageGroup8.ItemLinks.Add(this.CheckItemVoidControlChart);
            this.ribbonPageGroup8.Name = "ribbonPageGroup8";
            this.ribbonPageGroup8.ShowCaptionButton = false;
            this.ribbonPageGroup8.Text = "Periodo";
            // 
            // ribbonPageGroup9
            // 
            this.ribbonPageGroup9.ItemLinks.Add(this.btRefreshChart);
            this.ribbonPageGroup9.ItemLinks.Add(this.btFilterOffChart);
            this.ribbonPageGroup9.Name = "ribbonPageGroup9";
            this.ribbonPageGroup9.ShowCaptionButton = false;
            this.ribbonPageGroup9.Text = "Grafici";
            // 
            // ribbonPageGroup10
            // 
            this.ribbonPageGroup10.ItemLinks.Add(this.btPrintChart);
            this.ribbonPageGroup10.Name = "ribbonPageGroup10";
            this.ribbonPageGroup10.ShowCaptionButton = false;
            this.ribbonPageGroup10.Text = "Stampa";
            // 
            // ribbonStatusBar
            // 
            this.ribbonStatusBar.ItemLinks.Add(this.lStatusBarFilter);
            this.ribbonStatusBar.ItemLinks.Add(this.lStatusBarFattInGriglia, true);
            this.ribbonStatusBar.ItemLinks.Add(this.mYear, true);
            this.ribbonStatusBar.ItemLinks.Add(this.lStatusBarTOTFE);
            this.ribbonStatusBar.ItemLinks.Add(this.lStatusBarFETOSEND);
            this.ribbonStatusBar.ItemLinks.Add(this.lStatusBarTOTFR);
            this.ribbonStatusBar.ItemLinks.Add(this.lStatusBarFRdaContab);
            this.ribbonStatusBar.ItemLinks.Add(this.lbarStaticItemTotNSO);
            this.ribbonStatusBar.Location = new System.Drawing.Point(0, 736);
            this.ribbonStatusBar.Name = "ribbonStatusBar";
            this.ribbonStatusBar.Ribbon = this.ribbon;
            this.ribbonStatusBar.Size = new System.Drawing.Size(1280, 24);
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.flyoutLegend);
            this.panelControl1.Controls.Add(this.flyoutPanelShowAttachs);
            this.panelControl1.Controls.Add(this.flyoutSettings);
            this.panelControl1.Controls.Add(this.flyoutPanelInfo);
            this.panelControl1.Controls.Add(this.panelCfgPEC);
            this.panelControl1.Controls.Add(this.tabControlMain);
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 120);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(1280, 616);
            this.panelControl1.TabIndex = 2;
            // 
            // panelCfgPEC
            // 
            this.panelCfgPEC.Controls.Add(this.flyoutPanelControl1);
            this.panelCfgPEC.Location = new System.Drawing.Point(20, 20);
            this.panelCfgPEC.Name = "panelCfgPEC";
            this.panelCfgPEC.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.TopLeft;
            this.panelCfgPEC.OptionsButtonPanel.ButtonPanelHeight = 30;
            this.panelCfgPEC.OptionsButtonPanel.Buttons.AddRange(new DevExpress.XtraEditors.ButtonPanel.BaseButton[] {
            new DevExpress.Utils.PeekFormButton("Salva") { Tag = "SAVE" },
            new DevExpress.Utils.PeekFormButton("Annulla") { Tag = "CANCEL" }});
            this.panelCfgPEC.OptionsButtonPanel.ShowButtonPanel = true;
            this.panelCfgPEC.OwnerControl = this.tabControlMain;
            this.panelCfgPEC.Size = new System.Drawing.Size(415, 355);
            this.panelCfgPEC.TabIndex = 1;
            this.panelCfgPEC.ButtonClick += new DevExpress.Utils.FlyoutPanelButtonClickEventHandler(this.panelCfgPEC_ButtonClick);
            // 
            // flyoutPanelControl1
            // 
            this.flyoutPanelControl1.Controls.Add(this.groupControlMailSDI);
            this.flyoutPanelControl1.Controls.Add(this.tabControlEmail);
            this.flyoutPanelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flyoutPanelControl1.FlyoutPanel = this.panelCfgPEC;
            this.flyoutPanelControl1.Location = new System.Drawing.Point(0, 0);
            this.flyoutPanelControl1.Name = "flyoutPanelControl1";
            this.flyoutPanelControl1.Size = new System.Drawing.Size(415, 325);
            this.flyoutPanelControl1.TabIndex = 0;
            // 
            // tabControlEmail
            // 
            this.tabControlEmail.Location = new System.Drawing.Point(6, 6);
            this.tabControlEmail.Name = "tabControlEmail";
            this.tabControlEmail.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.tabMailDitta,
            this.tabMailDedicata});
            this.tabControlEmail.SelectedTabPage = this.tabMailDitta;
            this.tabControlEmail.Size = new System.Drawing.Size(403, 222);
            this.tabControlEmail.TabIndex = 0;
            // 
            // tabMailDitta
            // 
            this.tabMailDitta.Controls.Add(this.cbDelMsgSrv1);
            this.tabMailDitta.Controls.Add(this.lPwdMail1);
            this.tabMailDitta.Controls.Add(this.edMailPwd1);
            this.tabMailDitta.Controls.Add(this.lUserMail1);
            this.tabMailDitta.Controls.Add(this.edMailUser1);
            this.tabMailDitta.Controls.Add(this.groupControlMailServer1);
            this.tabMailDitta.Name = "tabMailDitta";
            this.tabMailDitta.Size = new System.Drawing.Size(401, 196);
            this.tabMailDitta.Text = "Casella aziendale";
            // 
            // groupControlMailServer1
            // 
            this.groupControlMailServer1.Controls.Add(this.edSmtpPort1);
            this.groupControlMailServer1.Controls.Add(this.lPortSmtp1);
            this.groupControlMailServer1.Controls.Add(this.lSmtp1);
            this.groupControlMailServer1.Controls.Add(this.edSmtp1);
            this.groupControlMailServer1.Controls.Add(this.edImapPort1);
            this.groupControlMailServer1.Controls.Add(this.lPortImap1);
            this.groupControlMailServer1.Controls.Add(this.lImap1);
            this.groupControlMailServer1.Controls.Add(this.edImap1);
            this.groupControlMailServer1.Location = new System.Drawing.Point(5, 5);
            this.groupControlMailServer1.Name = "groupControlMailServer1";
            this.groupControlMailServer1.Size = new System.Drawing.Size(390, 84);
            this.groupControlMailServer1.TabIndex = 0;
            this.groupControlMailServer1.Text = "Server di posta";
            // 
            // lImap1
            // 
            this.lImap1.Location = new System.Drawing.Point(10, 30);
            this.lImap1.Name = "lImap1";
            this.lImap1.Size = new System.Drawing.Size(66, 13);
            this.lImap1.TabIndex = 0;
            this.lImap1.Text = "Server IMAP";
            // 
            // edImap1
            // 
            this.edImap1.Location = new System.Drawing.Point(92, 27);
            this.edImap1.MenuManager = this.ribbon;
            this.edImap1.Name = "edImap1";
            this.edImap1.Size = new System.Drawing.Size(170, 20);
            this.edImap1.TabIndex = 1;
            // 
            // lPortImap1
            // 
            this.lPortImap1.Location = new System.Drawing.Point(272, 30);
            this.lPortImap1.Name = "lPortImap1";
            this.lPortImap1.Size = new System.Drawing.Size(30, 13);
            this.lPortImap1.TabIndex = 2;
            this.lPortImap1.Text = "Porta";
            // 
            // edImapPort1
            // 
            this.edImapPort1.EditValue = new decimal(new int[] {0, 0, 0, 0});
            this.edImapPort1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edImapPort1.Properties.IsFloatValue = false;
            this.edImapPort1.Properties.MaxValue = new decimal(new int[] {65535, 0, 0, 0});
            this.edImapPort1.Location = new System.Drawing.Point(310, 27);
            this.edImapPort1.MenuManager = this.ribbon;
            this.edImapPort1.Name = "edImapPort1";
            this.edImapPort1.Size = new System.Drawing.Size(70, 20);
            this.edImapPort1.TabIndex = 3;
            // 
            // lSmtp1
            // 
            this.lSmtp1.Location = new System.Drawing.Point(10, 58);
            this.lSmtp1.Name = "lSmtp1";
            this.lSmtp1.Size = new System.Drawing.Size(66, 13);
            this.lSmtp1.TabIndex = 4;
            this.lSmtp1.Text = "Server SMTP";
            // 
            // edSmtp1
            // 
            this.edSmtp1.Location = new System.Drawing.Point(92, 55);
            this.edSmtp1.MenuManager = this.ribbon;
            this.edSmtp1.Name = "edSmtp1";
            this.edSmtp1.Size = new System.Drawing.Size(170, 20);
            this.edSmtp1.TabIndex = 5;
            // 
            // lPortSmtp1
            // 
            this.lPortSmtp1.Location = new System.Drawing.Point(272, 58);
            this.lPortSmtp1.Name = "lPortSmtp1";
            this.lPortSmtp1.Size = new System.Drawing.Size(30, 13);
            this.lPortSmtp1.TabIndex = 6;
            this.lPortSmtp1.Text = "Porta";
            // 
            // edSmtpPort1
            // 
            this.edSmtpPort1.EditValue = new decimal(new int[] {0, 0, 0, 0});
            this.edSmtpPort1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edSmtpPort1.Properties.IsFloatValue = false;
            this.edSmtpPort1.Properties.MaxValue = new decimal(new int[] {65535, 0, 0, 0});
            this.edSmtpPort1.Location = new System.Drawing.Point(310, 55);
            this.edSmtpPort1.MenuManager = this.ribbon;
            this.edSmtpPort1.Name = "edSmtpPort1";
            this.edSmtpPort1.Size = new System.Drawing.Size(70, 20);
            this.edSmtpPort1.TabIndex = 7;
            // 
            // lUserMail1
            // 
            this.lUserMail1.Location = new System.Drawing.Point(10, 103);
            this.lUserMail1.Name = "lUserMail1";
            this.lUserMail1.Size = new System.Drawing.Size(36, 13);
            this.lUserMail1.TabIndex = 1;
            this.lUserMail1.Text = "Utente";
            // 
            // edMailUser1
            // 
            this.edMailUser1.Location = new System.Drawing.Point(110, 100);
            this.edMailUser1.MenuManager = this.ribbon;
            this.edMailUser1.Name = "edMailUser1";
            this.edMailUser1.Size = new System.Drawing.Size(285, 20);
            this.edMailUser1.TabIndex = 2;
            // 
            // lPwdMail1
            // 
            this.lPwdMail1.Location = new System.Drawing.Point(10, 129);
            this.lPwdMail1.Name = "lPwdMail1";
            this.lPwdMail1.Size = new System.Drawing.Size(48, 13);
            this.lPwdMail1.TabIndex = 3;
            this.lPwdMail1.Text = "Password";
            // 
            // edMailPwd1
            // 
            this.edMailPwd1.Properties.UseSystemPasswordChar = true;
            this.edMailPwd1.Location = new System.Drawing.Point(110, 126);
            this.edMailPwd1.MenuManager = this.ribbon;
            this.edMailPwd1.Name = "edMailPwd1";
            this.edMailPwd1.Size = new System.Drawing.Size(285, 20);
            this.edMailPwd1.TabIndex = 4;
            // 
            // cbDelMsgSrv1
            // 
            this.cbDelMsgSrv1.Properties.Caption = "Cancella i messaggi dal server";
            this.cbDelMsgSrv1.Location = new System.Drawing.Point(108, 152);
            this.cbDelMsgSrv1.MenuManager = this.ribbon;
            this.cbDelMsgSrv1.Name = "cbDelMsgSrv1";
            this.cbDelMsgSrv1.Size = new System.Drawing.Size(287, 19);
            this.cbDelMsgSrv1.TabIndex = 5;
            // 
            // repositoryItemTextEdit9
            // 
            this.repositoryItemTextEdit9.AutoHeight = false;
            this.repositoryItemTextEdit9.Name = "repositoryItemTextEdit9";
            // 
            // repositoryItemTextEdit10
            // 
            this.repositoryItemTextEdit10.AutoHeight = false;
            this.repositoryItemTextEdit10.Name = "repositoryItemTextEdit10";
            // 
            // repositoryItemTextEdit11
            // 
            this.repositoryItemTextEdit11.AutoHeight = false;
            this.repositoryItemTextEdit11.Name = "repositoryItemTextEdit11";
            // 
            // repositoryItemTextEdit12
            // 
            this.repositoryItemTextEdit12.AutoHeight = false;
            this.repositoryItemTextEdit12.Name = "repositoryItemTextEdit12";
            // 
            // repositoryItemTextEdit13
            // 
            this.repositoryItemTextEdit13.AutoHeight = false;
            this.repositoryItemTextEdit13.Name = "repositoryItemTextEdit13";
            // 
            // repositoryItemTextEdit14
            // 
            this.repositoryItemTextEdit14.AutoHeight = false;
            this.repositoryItemTextEdit14.Name = "repositoryItemTextEdit14";
            // 
            // treeListFirmaFatt
            // 
            this.treeListFirmaFatt.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.colVoid,
            this.colValidata,
            this.colFirmata,
            this.colData,
            this.colNumero,
            this.colRegIva,
            this.colTipo,
            this.colCessComm,
            this.colTotale,
            this.colIDN_FATT});
            this.treeListFirmaFatt.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListFirmaFatt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListFirmaFatt.Location = new System.Drawing.Point(0, 0);
            this.treeListFirmaFatt.Name = "treeListFirmaFatt";
            this.treeListFirmaFatt.OptionsBehavior.Editable = false;
            this.treeListFirmaFatt.OptionsView.ShowButtons = false;
            this.treeListFirmaFatt.OptionsView.ShowCheckBoxes = true;
            this.treeListFirmaFatt.OptionsView.ShowIndicator = false;
            this.treeListFirmaFatt.OptionsView.ShowRoot = false;
            this.treeListFirmaFatt.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemTextEdit9});
            this.treeListFirmaFatt.Size = new System.Drawing.Size(1278, 560);
            this.treeListFirmaFatt.TabIndex = 0;
            this.treeListFirmaFatt.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListFirmaFatt.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListFirmaFatt.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListFirmaFatt.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListFirmaFatt.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // colVoid
            // 
            this.colVoid.MinWidth = 16;
            this.colVoid.Name = "colVoid";
            this.colVoid.OptionsColumn.AllowEdit = false;
            this.colVoid.OptionsColumn.AllowMove = false;
            this.colVoid.OptionsColumn.FixedWidth = true;
            this.colVoid.OptionsColumn.ReadOnly = true;
            this.colVoid.Visible = true;
            this.colVoid.VisibleIndex = 0;
            this.colVoid.Width = 16;
            // 
            // colValidata
            // 
            this.colValidata.Caption = "Validata";
            this.colValidata.FieldName = "Validata";
            this.colValidata.Name = "colValidata";
            this.colValidata.OptionsColumn.AllowEdit = false;
            this.colValidata.OptionsColumn.AllowMove = false;
            this.colValidata.OptionsColumn.ReadOnly = true;
            this.colValidata.Visible = true;
            this.colValidata.VisibleIndex = 1;
            this.colValidata.Width = 60;
            // 
            // colFirmata
            // 
            this.colFirmata.Caption = "Firmata";
            this.colFirmata.FieldName = "Firmata";
            this.colFirmata.Name = "colFirmata";
            this.colFirmata.OptionsColumn.AllowEdit = false;
            this.colFirmata.OptionsColumn.AllowMove = false;
            this.colFirmata.OptionsColumn.ReadOnly = true;
            this.colFirmata.Visible = true;
            this.colFirmata.VisibleIndex = 2;
            this.colFirmata.Width = 60;
            // 
            // colData
            // 
            this.colData.Caption = "Data";
            this.colData.FieldName = "Data";
            this.colData.Name = "colData";
            this.colData.OptionsColumn.AllowEdit = false;
            this.colData.OptionsColumn.AllowMove = false;
            this.colData.OptionsColumn.ReadOnly = true;
            this.colData.Visible = true;
            this.colData.VisibleIndex = 3;
            this.colData.Width = 70;
            // 
            // colNumero
            // 
            this.colNumero.Caption = "Numero";
            this.colNumero.FieldName = "Numero";
            this.colNumero.Name = "colNumero";
            this.colNumero.OptionsColumn.AllowEdit = false;
            this.colNumero.OptionsColumn.AllowMove = false;
            this.colNumero.OptionsColumn.ReadOnly = true;
            this.colNumero.Visible = true;
            this.colNumero.VisibleIndex = 4;
            this.colNumero.Width = 90;
            // 
            // colRegIva
            // 
            this.colRegIva.Caption = "Reg. IVA";
            this.colRegIva.FieldName = "RegIva";
            this.colRegIva.Name = "colRegIva";
            this.colRegIva.OptionsColumn.AllowEdit = false;
            this.colRegIva.OptionsColumn.AllowMove = false;
            this.colRegIva.OptionsColumn.ReadOnly = true;
            this.colRegIva.Visible = true;
            this.colRegIva.VisibleIndex = 5;
            this.colRegIva.Width = 60;
            // 
            // colTipo
            // 
            this.colTipo.Caption = "Tipo";
            this.colTipo.FieldName = "Tipo";
            this.colTipo.Name = "colTipo";
            this.colTipo.OptionsColumn.AllowEdit = false;
            this.colTipo.OptionsColumn.AllowMove = false;
            this.colTipo.OptionsColumn.ReadOnly = true;
            this.colTipo.Visible = true;
            this.colTipo.VisibleIndex = 6;
            this.colTipo.Width = 60;
            // 
            // colCessComm
            // 
            this.colCessComm.Caption = "Cessionario/Committente";
            this.colCessComm.FieldName = "CessComm";
            this.colCessComm.Name = "colCessComm";
            this.colCessComm.OptionsColumn.AllowEdit = false;
            this.colCessComm.OptionsColumn.AllowMove = false;
            this.colCessComm.OptionsColumn.ReadOnly = true;
            this.colCessComm.Visible = true;
            this.colCessComm.VisibleIndex = 7;
            this.colCessComm.Width = 400;
            // 
            // colTotale
            // 
            this.colTotale.Caption = "Totale";
            this.colTotale.FieldName = "Totale";
            this.colTotale.Name = "colTotale";
            this.colTotale.OptionsColumn.AllowEdit = false;
            this.colTotale.OptionsColumn.AllowMove = false;
            this.colTotale.OptionsColumn.ReadOnly = true;
            this.colTotale.Visible = true;
            this.colTotale.VisibleIndex = 8;
            this.colTotale.Width = 110;
            // 
            // colIDN_FATT
            // 
            this.colIDN_FATT.Caption = "IDTESTATA";
            this.colIDN_FATT.FieldName = "colIDN_FATT";
            this.colIDN_FATT.Name = "colIDN_FATT";
            this.colIDN_FATT.OptionsColumn.AllowEdit = false;
            this.colIDN_FATT.OptionsColumn.AllowMove = false;
            this.colIDN_FATT.OptionsColumn.ReadOnly = true;
            this.colIDN_FATT.Width = 40;
            // 
            // treeListInvioFE
            // 
            this.treeListInvioFE.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.treeListColumn1,
            this.colFirmata2,
            this.colInviata,
            this.treeListColumn4,
            this.treeListColumn5,
            this.treeListColumn6,
            this.treeListColumn7,
            this.treeListColumn8,
            this.treeListColumn9,
            this.treeListColumn2,
            this.colIdSdiFE,
            this.colFEUPDCOUNT,
            this.treeListColumn10});
            this.treeListInvioFE.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListInvioFE.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListInvioFE.Location = new System.Drawing.Point(0, 0);
            this.treeListInvioFE.Name = "treeListInvioFE";
            this.treeListInvioFE.OptionsBehavior.Editable = false;
            this.treeListInvioFE.OptionsView.ShowButtons = false;
            this.treeListInvioFE.OptionsView.ShowCheckBoxes = true;
            this.treeListInvioFE.OptionsView.ShowIndicator = false;
            this.treeListInvioFE.OptionsView.ShowRoot = false;
            this.treeListInvioFE.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemTextEdit10});
            this.treeListInvioFE.Size = new System.Drawing.Size(1278, 560);
            this.treeListInvioFE.TabIndex = 0;
            this.treeListInvioFE.CustomColumnSort += new DevExpress.XtraTreeList.CustomColumnSortEventHandler(this.treeListInvioFE_CustomColumnSort);
            this.treeListInvioFE.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListInvioFE.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListInvioFE.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListInvioFE.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListInvioFE.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // treeListColumn1
            // 
            this.treeListColumn1.MinWidth = 16;
            this.treeListColumn1.Name = "treeListColumn1";
            this.treeListColumn1.OptionsColumn.AllowEdit = false;
            this.treeListColumn1.OptionsColumn.AllowMove = false;
            this.treeListColumn1.OptionsColumn.FixedWidth = true;
            this.treeListColumn1.OptionsColumn.ReadOnly = true;
            this.treeListColumn1.Visible = true;
            this.treeListColumn1.VisibleIndex = 0;
            this.treeListColumn1.Width = 16;
            // 
            // colFirmata2
            // 
            this.colFirmata2.Caption = "Firmata";
            this.colFirmata2.FieldName = "Firmata";
            this.colFirmata2.Name = "colFirmata2";
            this.colFirmata2.OptionsColumn.AllowEdit = false;
            this.colFirmata2.OptionsColumn.AllowMove = false;
            this.colFirmata2.OptionsColumn.ReadOnly = true;
            this.colFirmata2.Visible = true;
            this.colFirmata2.VisibleIndex = 1;
            this.colFirmata2.Width = 60;
            // 
            // colInviata
            // 
            this.colInviata.Caption = "Inviata";
            this.colInviata.FieldName = "Inviata";
            this.colInviata.Name = "colInviata";
            this.colInviata.OptionsColumn.AllowEdit = false;
            this.colInviata.OptionsColumn.AllowMove = false;
            this.colInviata.OptionsColumn.ReadOnly = true;
            this.colInviata.Visible = true;
            this.colInviata.VisibleIndex = 2;
            this.colInviata.Width = 60;
            // 
            // treeListColumn4
            // 
            this.treeListColumn4.Caption = "Data";
            this.treeListColumn4.FieldName = "Data";
            this.treeListColumn4.Name = "treeListColumn4";
            this.treeListColumn4.OptionsColumn.AllowEdit = false;
            this.treeListColumn4.OptionsColumn.AllowMove = false;
            this.treeListColumn4.OptionsColumn.ReadOnly = true;
            this.treeListColumn4.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.treeListColumn4.Visible = true;
            this.treeListColumn4.VisibleIndex = 3;
            this.treeListColumn4.Width = 70;
            // 
            // treeListColumn5
            // 
            this.treeListColumn5.Caption = "Numero";
            this.treeListColumn5.FieldName = "Numero";
            this.treeListColumn5.Name = "treeListColumn5";
            this.treeListColumn5.OptionsColumn.AllowEdit = false;
            this.treeListColumn5.OptionsColumn.AllowMove = false;
            this.treeListColumn5.OptionsColumn.ReadOnly = true;
            this.treeListColumn5.Visible = true;
            this.treeListColumn5.VisibleIndex = 4;
            this.treeListColumn5.Width = 90;
            // 
            // treeListColumn6
            // 
            this.treeListColumn6.Caption = "Reg. IVA";
            this.treeListColumn6.FieldName = "RegIva";
            this.treeListColumn6.Name = "treeListColumn6";
            this.treeListColumn6.OptionsColumn.AllowEdit = false;
            this.treeListColumn6.OptionsColumn.AllowMove = false;
            this.treeListColumn6.OptionsColumn.ReadOnly = true;
            this.treeListColumn6.Visible = true;
            this.treeListColumn6.VisibleIndex = 5;
            this.treeListColumn6.Width = 60;
            // 
            // treeListColumn7
            // 
            this.treeListColumn7.Caption = "Tipo";
            this.treeListColumn7.FieldName = "Tipo";
            this.treeListColumn7.Name = "treeListColumn7";
            this.treeListColumn7.OptionsColumn.AllowEdit = false;
            this.treeListColumn7.OptionsColumn.AllowMove = false;
            this.treeListColumn7.OptionsColumn.ReadOnly = true;
            this.treeListColumn7.Visible = true;
            this.treeListColumn7.VisibleIndex = 6;
            this.treeListColumn7.Width = 60;
            // 
            // treeListColumn8
            // 
            this.treeListColumn8.Caption = "Cessionario/Committente";
            this.treeListColumn8.FieldName = "Intestatario";
            this.treeListColumn8.Name = "treeListColumn8";
            this.treeListColumn8.OptionsColumn.AllowEdit = false;
            this.treeListColumn8.OptionsColumn.AllowMove = false;
            this.treeListColumn8.OptionsColumn.ReadOnly = true;
            this.treeListColumn8.Visible = true;
            this.treeListColumn8.VisibleIndex = 7;
            this.treeListColumn8.Width = 330;
            // 
            // treeListColumn9
            // 
            this.treeListColumn9.Caption = "Totale";
            this.treeListColumn9.FieldName = "Totale";
            this.treeListColumn9.Name = "treeListColumn9";
            this.treeListColumn9.OptionsColumn.AllowEdit = false;
            this.treeListColumn9.OptionsColumn.AllowMove = false;
            this.treeListColumn9.OptionsColumn.ReadOnly = true;
            this.treeListColumn9.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.treeListColumn9.Visible = true;
            this.treeListColumn9.VisibleIndex = 8;
            this.treeListColumn9.Width = 110;
            // 
            // treeListColumn2
            // 
            this.treeListColumn2.Caption = "PEC";
            this.treeListColumn2.FieldName = "PEC";
            this.treeListColumn2.Name = "treeListColumn2";
            this.treeListColumn2.OptionsColumn.AllowEdit = false;
            this.treeListColumn2.OptionsColumn.AllowMove = false;
            this.treeListColumn2.OptionsColumn.ReadOnly = true;
            this.treeListColumn2.Visible = true;
            this.treeListColumn2.VisibleIndex = 9;
            this.treeListColumn2.Width = 160;
            // 
            // colIdSdiFE
            // 
            this.colIdSdiFE.Caption = "Id SdI";
            this.colIdSdiFE.FieldName = "IdSdI";
            this.colIdSdiFE.Name = "colIdSdiFE";
            this.colIdSdiFE.OptionsColumn.AllowEdit = false;
            this.colIdSdiFE.OptionsColumn.AllowMove = false;
            this.colIdSdiFE.OptionsColumn.ReadOnly = true;
            this.colIdSdiFE.Visible = true;
            this.colIdSdiFE.VisibleIndex = 10;
            this.colIdSdiFE.Width = 70;
            // 
            // colFEUPDCOUNT
            // 
            this.colFEUPDCOUNT.Caption = "UPDCOUNT";
            this.colFEUPDCOUNT.FieldName = "UPDCOUNT";
            this.colFEUPDCOUNT.Name = "colFEUPDCOUNT";
            this.colFEUPDCOUNT.OptionsColumn.AllowEdit = false;
            this.colFEUPDCOUNT.OptionsColumn.AllowMove = false;
            this.colFEUPDCOUNT.OptionsColumn.ReadOnly = true;
            this.colFEUPDCOUNT.Width = 40;
            // 
            // treeListColumn10
            // 
            this.treeListColumn10.Caption = "IDTESTATA";
            this.treeListColumn10.FieldName = "IDTESTATA";
            this.treeListColumn10.Name = "treeListColumn10";
            this.treeListColumn10.OptionsColumn.AllowEdit = false;
            this.treeListColumn10.OptionsColumn.AllowMove = false;
            this.treeListColumn10.OptionsColumn.ReadOnly = true;
            this.treeListColumn10.Width = 40;
            // 
            // treeListFattInvioPA
            // 
            this.treeListFattInvioPA.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.treeListColumn11,
            this.treeListColumn22,
            this.treeListColumn23,
            this.colFEPAEsito,
            this.treeListColumn24,
            this.treeListColumn25,
            this.treeListColumn26,
            this.treeListColumn27,
            this.treeListColumn28,
            this.treeListColumn29,
            this.treeListColumn30,
            this.colIdSdiFEB2G,
            this.colFEPAUPDCOUNT,
            this.treeListColumn31});
            this.treeListFattInvioPA.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListFattInvioPA.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListFattInvioPA.Location = new System.Drawing.Point(0, 0);
            this.treeListFattInvioPA.Name = "treeListFattInvioPA";
            this.treeListFattInvioPA.OptionsBehavior.Editable = false;
            this.treeListFattInvioPA.OptionsView.ShowButtons = false;
            this.treeListFattInvioPA.OptionsView.ShowCheckBoxes = true;
            this.treeListFattInvioPA.OptionsView.ShowIndicator = false;
            this.treeListFattInvioPA.OptionsView.ShowRoot = false;
            this.treeListFattInvioPA.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemTextEdit12});
            this.treeListFattInvioPA.Size = new System.Drawing.Size(1278, 560);
            this.treeListFattInvioPA.TabIndex = 0;
            this.treeListFattInvioPA.CustomColumnSort += new DevExpress.XtraTreeList.CustomColumnSortEventHandler(this.treeListInvioFE_CustomColumnSort);
            this.treeListFattInvioPA.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListFattInvioPA.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListFattInvioPA.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListFattInvioPA.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListFattInvioPA.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // treeListColumn11
            // 
            this.treeListColumn11.MinWidth = 16;
            this.treeListColumn11.Name = "treeListColumn11";
            this.treeListColumn11.OptionsColumn.AllowEdit = false;
            this.treeListColumn11.OptionsColumn.AllowMove = false;
            this.treeListColumn11.OptionsColumn.FixedWidth = true;
            this.treeListColumn11.OptionsColumn.ReadOnly = true;
            this.treeListColumn11.Visible = true;
            this.treeListColumn11.VisibleIndex = 0;
            this.treeListColumn11.Width = 16;
            // 
            // treeListColumn22
            // 
            this.treeListColumn22.Caption = "Firmata";
            this.treeListColumn22.FieldName = "Firmata";
            this.treeListColumn22.Name = "treeListColumn22";
            this.treeListColumn22.OptionsColumn.AllowEdit = false;
            this.treeListColumn22.OptionsColumn.AllowMove = false;
            this.treeListColumn22.OptionsColumn.ReadOnly = true;
            this.treeListColumn22.Visible = true;
            this.treeListColumn22.VisibleIndex = 1;
            this.treeListColumn22.Width = 60;
            // 
            // treeListColumn23
            // 
            this.treeListColumn23.Caption = "Inviata";
            this.treeListColumn23.FieldName = "Inviata";
            this.treeListColumn23.Name = "treeListColumn23";
            this.treeListColumn23.OptionsColumn.AllowEdit = false;
            this.treeListColumn23.OptionsColumn.AllowMove = false;
            this.treeListColumn23.OptionsColumn.ReadOnly = true;
            this.treeListColumn23.Visible = true;
            this.treeListColumn23.VisibleIndex = 2;
            this.treeListColumn23.Width = 60;
            // 
            // colFEPAEsito
            // 
            this.colFEPAEsito.Caption = "Esito PA";
            this.colFEPAEsito.FieldName = "EsitoPA";
            this.colFEPAEsito.Name = "colFEPAEsito";
            this.colFEPAEsito.OptionsColumn.AllowEdit = false;
            this.colFEPAEsito.OptionsColumn.AllowMove = false;
            this.colFEPAEsito.OptionsColumn.ReadOnly = true;
            this.colFEPAEsito.Visible = true;
            this.colFEPAEsito.VisibleIndex = 3;
            this.colFEPAEsito.Width = 60;
            // 
            // treeListColumn24
            // 
            this.treeListColumn24.Caption = "Data";
            this.treeListColumn24.FieldName = "Data";
            this.treeListColumn24.Name = "treeListColumn24";
            this.treeListColumn24.OptionsColumn.AllowEdit = false;
            this.treeListColumn24.OptionsColumn.AllowMove = false;
            this.treeListColumn24.OptionsColumn.ReadOnly = true;
            this.treeListColumn24.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.treeListColumn24.Visible = true;
            this.treeListColumn24.VisibleIndex = 4;
            this.treeListColumn24.Width = 70;
            // 
            // treeListColumn25
            // 
            this.treeListColumn25.Caption = "Numero";
            this.treeListColumn25.FieldName = "Numero";
            this.treeListColumn25.Name = "treeListColumn25";
            this.treeListColumn25.OptionsColumn.AllowEdit = false;
            this.treeListColumn25.OptionsColumn.AllowMove = false;
            this.treeListColumn25.OptionsColumn.ReadOnly = true;
            this.treeListColumn25.Visible = true;
            this.treeListColumn25.VisibleIndex = 5;
            this.treeListColumn25.Width = 90;
            // 
            // treeListColumn26
            // 
            this.treeListColumn26.Caption = "Reg. IVA";
            this.treeListColumn26.FieldName = "RegIva";
            this.treeListColumn26.Name = "treeListColumn26";
            this.treeListColumn26.OptionsColumn.AllowEdit = false;
            this.treeListColumn26.OptionsColumn.AllowMove = false;
            this.treeListColumn26.OptionsColumn.ReadOnly = true;
            this.treeListColumn26.Visible = true;
            this.treeListColumn26.VisibleIndex = 6;
            this.treeListColumn26.Width = 60;
            // 
            // treeListColumn27
            // 
            this.treeListColumn27.Caption = "Tipo";
            this.treeListColumn27.FieldName = "Tipo";
            this.treeListColumn27.Name = "treeListColumn27";
            this.treeListColumn27.OptionsColumn.AllowEdit = false;
            this.treeListColumn27.OptionsColumn.AllowMove = false;
            this.treeListColumn27.OptionsColumn.ReadOnly = true;
            this.treeListColumn27.Visible = true;
            this.treeListColumn27.VisibleIndex = 7;
            this.treeListColumn27.Width = 60;
            // 
            // treeListColumn28
            // 
            this.treeListColumn28.Caption = "Pubblica amministrazione";
            this.treeListColumn28.FieldName = "Intestatario";
            this.treeListColumn28.Name = "treeListColumn28";
            this.treeListColumn28.OptionsColumn.AllowEdit = false;
            this.treeListColumn28.OptionsColumn.AllowMove = false;
            this.treeListColumn28.OptionsColumn.ReadOnly = true;
            this.treeListColumn28.Visible = true;
            this.treeListColumn28.VisibleIndex = 8;
            this.treeListColumn28.Width = 330;
            // 
            // treeListColumn29
            // 
            this.treeListColumn29.Caption = "Totale";
            this.treeListColumn29.FieldName = "Totale";
            this.treeListColumn29.Name = "treeListColumn29";
            this.treeListColumn29.OptionsColumn.AllowEdit = false;
            this.treeListColumn29.OptionsColumn.AllowMove = false;
            this.treeListColumn29.OptionsColumn.ReadOnly = true;
            this.treeListColumn29.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.treeListColumn29.Visible = true;
            this.treeListColumn29.VisibleIndex = 9;
            this.treeListColumn29.Width = 110;
            // 
            // treeListColumn30
            // 
            this.treeListColumn30.Caption = "PEC";
            this.treeListColumn30.FieldName = "PEC";
            this.treeListColumn30.Name = "treeListColumn30";
            this.treeListColumn30.OptionsColumn.AllowEdit = false;
            this.treeListColumn30.OptionsColumn.AllowMove = false;
            this.treeListColumn30.OptionsColumn.ReadOnly = true;
            this.treeListColumn30.Visible = true;
            this.treeListColumn30.VisibleIndex = 10;
            this.treeListColumn30.Width = 160;
            // 
            // colIdSdiFEB2G
            // 
            this.colIdSdiFEB2G.Caption = "Id SdI";
            this.colIdSdiFEB2G.FieldName = "IdSdI";
            this.colIdSdiFEB2G.Name = "colIdSdiFEB2G";
            this.colIdSdiFEB2G.OptionsColumn.AllowEdit = false;
            this.colIdSdiFEB2G.OptionsColumn.AllowMove = false;
            this.colIdSdiFEB2G.OptionsColumn.ReadOnly = true;
            this.colIdSdiFEB2G.Visible = true;
            this.colIdSdiFEB2G.VisibleIndex = 11;
            this.colIdSdiFEB2G.Width = 70;
            // 
            // colFEPAUPDCOUNT
            // 
            this.colFEPAUPDCOUNT.Caption = "UPDCOUNT";
            this.colFEPAUPDCOUNT.FieldName = "UPDCOUNT";
            this.colFEPAUPDCOUNT.Name = "colFEPAUPDCOUNT";
            this.colFEPAUPDCOUNT.OptionsColumn.AllowEdit = false;
            this.colFEPAUPDCOUNT.OptionsColumn.AllowMove = false;
            this.colFEPAUPDCOUNT.OptionsColumn.ReadOnly = true;
            this.colFEPAUPDCOUNT.Width = 40;
            // 
            // treeListColumn31
            // 
            this.treeListColumn31.Caption = "IDTESTATA";
            this.treeListColumn31.FieldName = "IDTESTATA";
            this.treeListColumn31.Name = "treeListColumn31";
            this.treeListColumn31.OptionsColumn.AllowEdit = false;
            this.treeListColumn31.OptionsColumn.AllowMove = false;
            this.treeListColumn31.OptionsColumn.ReadOnly = true;
            this.treeListColumn31.Width = 40;
            // 
            // treeListNotifiche
            // 
            this.treeListNotifiche.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.colNull,
            this.colStatusNotif,
            this.cDataNotifica,
            this.cTipoNotifica,
            this.colDataRicSDINotif,
            this.colDataConsegnaSDINotif,
            this.colDataMessaADisposizioneNotif,
            this.colDataFatNotif,
            this.colNumFat,
            this.colRegIvaNotif,
            this.colIntestNotif,
            this.colTotaleNotif,
            this.colNomeXmlNotif,
            this.colIDNotif});
            this.treeListNotifiche.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListNotifiche.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListNotifiche.Location = new System.Drawing.Point(0, 0);
            this.treeListNotifiche.Name = "treeListNotifiche";
            this.treeListNotifiche.OptionsBehavior.Editable = false;
            this.treeListNotifiche.OptionsView.ShowButtons = false;
            this.treeListNotifiche.OptionsView.ShowCheckBoxes = true;
            this.treeListNotifiche.OptionsView.ShowIndicator = false;
            this.treeListNotifiche.OptionsView.ShowRoot = false;
            this.treeListNotifiche.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemTextEdit13});
            this.treeListNotifiche.Size = new System.Drawing.Size(1278, 560);
            this.treeListNotifiche.TabIndex = 0;
            this.treeListNotifiche.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListNotifiche.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListNotifiche.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListNotifiche.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListNotifiche.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // colNull
            // 
            this.colNull.MinWidth = 16;
            this.colNull.Name = "colNull";
            this.colNull.OptionsColumn.AllowEdit = false;
            this.colNull.OptionsColumn.AllowMove = false;
            this.colNull.OptionsColumn.FixedWidth = true;
            this.colNull.OptionsColumn.ReadOnly = true;
            this.colNull.Visible = true;
            this.colNull.VisibleIndex = 0;
            this.colNull.Width = 16;
            // 
            // colStatusNotif
            // 
            this.colStatusNotif.Caption = "Stato";
            this.colStatusNotif.FieldName = "StatusNotif";
            this.colStatusNotif.Name = "colStatusNotif";
            this.colStatusNotif.OptionsColumn.AllowEdit = false;
            this.colStatusNotif.OptionsColumn.AllowMove = false;
            this.colStatusNotif.OptionsColumn.ReadOnly = true;
            this.colStatusNotif.Visible = true;
            this.colStatusNotif.VisibleIndex = 1;
            this.colStatusNotif.Width = 60;
            // 
            // cDataNotifica
            // 
            this.cDataNotifica.Caption = "Data notifica";
            this.cDataNotifica.FieldName = "DataNotifica";
            this.cDataNotifica.Name = "cDataNotifica";
            this.cDataNotifica.OptionsColumn.AllowEdit = false;
            this.cDataNotifica.OptionsColumn.AllowMove = false;
            this.cDataNotifica.OptionsColumn.ReadOnly = true;
            this.cDataNotifica.Visible = true;
            this.cDataNotifica.VisibleIndex = 2;
            this.cDataNotifica.Width = 70;
            // 
            // cTipoNotifica
            // 
            this.cTipoNotifica.Caption = "Tipo notifica";
            this.cTipoNotifica.FieldName = "TipoNotifica";
            this.cTipoNotifica.Name = "cTipoNotifica";
            this.cTipoNotifica.OptionsColumn.AllowEdit = false;
            this.cTipoNotifica.OptionsColumn.AllowMove = false;
            this.cTipoNotifica.OptionsColumn.ReadOnly = true;
            this.cTipoNotifica.Visible = true;
            this.cTipoNotifica.VisibleIndex = 3;
            this.cTipoNotifica.Width = 170;
            // 
            // colDataRicSDINotif
            // 
            this.colDataRicSDINotif.Caption = "Data ric. SdI";
            this.colDataRicSDINotif.FieldName = "DataRicSDINotif";
            this.colDataRicSDINotif.Name = "colDataRicSDINotif";
            this.colDataRicSDINotif.OptionsColumn.AllowEdit = false;
            this.colDataRicSDINotif.OptionsColumn.AllowMove = false;
            this.colDataRicSDINotif.OptionsColumn.ReadOnly = true;
            this.colDataRicSDINotif.Visible = true;
            this.colDataRicSDINotif.VisibleIndex = 4;
            this.colDataRicSDINotif.Width = 80;
            // 
            // colDataConsegnaSDINotif
            // 
            this.colDataConsegnaSDINotif.Caption = "Data consegna";
            this.colDataConsegnaSDINotif.FieldName = "DataConsegnaSDINotif";
            this.colDataConsegnaSDINotif.Name = "colDataConsegnaSDINotif";
            this.colDataConsegnaSDINotif.OptionsColumn.AllowEdit = false;
            this.colDataConsegnaSDINotif.OptionsColumn.AllowMove = false;
            this.colDataConsegnaSDINotif.OptionsColumn.ReadOnly = true;
            this.colDataConsegnaSDINotif.Visible = true;
            this.colDataConsegnaSDINotif.VisibleIndex = 5;
            this.colDataConsegnaSDINotif.Width = 80;
            // 
            // colDataMessaADisposizioneNotif
            // 
            this.colDataMessaADisposizioneNotif.Caption = "Data messa a disp.";
            this.colDataMessaADisposizioneNotif.FieldName = "DataMessaADisposizioneNotif";
            this.colDataMessaADisposizioneNotif.Name = "colDataMessaADisposizioneNotif";
            this.colDataMessaADisposizioneNotif.OptionsColumn.AllowEdit = false;
            this.colDataMessaADisposizioneNotif.OptionsColumn.AllowMove = false;
            this.colDataMessaADisposizioneNotif.OptionsColumn.ReadOnly = true;
            this.colDataMessaADisposizioneNotif.Visible = true;
            this.colDataMessaADisposizioneNotif.VisibleIndex = 6;
            this.colDataMessaADisposizioneNotif.Width = 100;
            // 
            // colDataFatNotif
            // 
            this.colDataFatNotif.Caption = "Data fattura";
            this.colDataFatNotif.FieldName = "DataFattNotif";
            this.colDataFatNotif.Name = "colDataFatNotif";
            this.colDataFatNotif.OptionsColumn.AllowEdit = false;
            this.colDataFatNotif.OptionsColumn.AllowMove = false;
            this.colDataFatNotif.OptionsColumn.ReadOnly = true;
            this.colDataFatNotif.Visible = true;
            this.colDataFatNotif.VisibleIndex = 7;
            this.colDataFatNotif.Width = 70;
            // 
            // colNumFat
            // 
            this.colNumFat.Caption = "Num. fattura";
            this.colNumFat.FieldName = "NumFattNotif";
            this.colNumFat.Name = "colNumFat";
            this.colNumFat.OptionsColumn.AllowEdit = false;
            this.colNumFat.OptionsColumn.AllowMove = false;
            this.colNumFat.OptionsColumn.ReadOnly = true;
            this.colNumFat.Visible = true;
            this.colNumFat.VisibleIndex = 8;
            this.colNumFat.Width = 90;
            // 
            // colRegIvaNotif
            // 
            this.colRegIvaNotif.Caption = "Reg. IVA";
            this.colRegIvaNotif.FieldName = "RegIvaNotif";
            this.colRegIvaNotif.Name = "colRegIvaNotif";
            this.colRegIvaNotif.OptionsColumn.AllowEdit = false;
            this.colRegIvaNotif.OptionsColumn.AllowMove = false;
            this.colRegIvaNotif.OptionsColumn.ReadOnly = true;
            this.colRegIvaNotif.Visible = true;
            this.colRegIvaNotif.VisibleIndex = 9;
            this.colRegIvaNotif.Width = 55;
            // 
            // colIntestNotif
            // 
            this.colIntestNotif.Caption = "Intestatario";
            this.colIntestNotif.FieldName = "RagSocNotif";
            this.colIntestNotif.Name = "colIntestNotif";
            this.colIntestNotif.OptionsColumn.AllowEdit = false;
            this.colIntestNotif.OptionsColumn.AllowMove = false;
            this.colIntestNotif.OptionsColumn.ReadOnly = true;
            this.colIntestNotif.Visible = true;
            this.colIntestNotif.VisibleIndex = 10;
            this.colIntestNotif.Width = 220;
            // 
            // colTotaleNotif
            // 
            this.colTotaleNotif.Caption = "Totale";
            this.colTotaleNotif.FieldName = "TotaleNotif";
            this.colTotaleNotif.Name = "colTotaleNotif";
            this.colTotaleNotif.OptionsColumn.AllowEdit = false;
            this.colTotaleNotif.OptionsColumn.AllowMove = false;
            this.colTotaleNotif.OptionsColumn.ReadOnly = true;
            this.colTotaleNotif.Visible = true;
            this.colTotaleNotif.VisibleIndex = 11;
            this.colTotaleNotif.Width = 90;
            // 
            // colNomeXmlNotif
            // 
            this.colNomeXmlNotif.Caption = "Nome file XML";
            this.colNomeXmlNotif.FieldName = "NomeXmlNotif";
            this.colNomeXmlNotif.Name = "colNomeXmlNotif";
            this.colNomeXmlNotif.OptionsColumn.AllowEdit = false;
            this.colNomeXmlNotif.OptionsColumn.AllowMove = false;
            this.colNomeXmlNotif.OptionsColumn.ReadOnly = true;
            this.colNomeXmlNotif.Width = 150;
            // 
            // colIDNotif
            // 
            this.colIDNotif.Caption = "IDNOTIF";
            this.colIDNotif.FieldName = "IDNotif";
            this.colIDNotif.Name = "colIDNotif";
            this.colIDNotif.OptionsColumn.AllowEdit = false;
            this.colIDNotif.OptionsColumn.AllowMove = false;
            this.colIDNotif.OptionsColumn.ReadOnly = true;
            this.colIDNotif.Width = 40;
            // 
            // treeListFattRicevute
            // 
            this.treeListFattRicevute.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.treeListColumn3,
            this.colStatoDaContFR,
            this.colStatoContFR,
            this.colDtFatFR,
            this.colNumFatFR,
            this.colRegIvaFR,
            this.colFornFR,
            this.colTotFR,
            this.colDtRicFR,
            this.colTipoFR,
            this.colNumProtFR,
            this.colDtProtFR,
            this.colUserFR,
            this.colIdSdIFR,
            this.treeListColumn20});
            this.treeListFattRicevute.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListFattRicevute.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListFattRicevute.Location = new System.Drawing.Point(0, 0);
            this.treeListFattRicevute.Name = "treeListFattRicevute";
            this.treeListFattRicevute.OptionsBehavior.Editable = false;
            this.treeListFattRicevute.OptionsView.ShowButtons = false;
            this.treeListFattRicevute.OptionsView.ShowCheckBoxes = true;
            this.treeListFattRicevute.OptionsView.ShowIndicator = false;
            this.treeListFattRicevute.OptionsView.ShowRoot = false;
            this.treeListFattRicevute.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemTextEdit11});
            this.treeListFattRicevute.Size = new System.Drawing.Size(1278, 560);
            this.treeListFattRicevute.TabIndex = 0;
            this.treeListFattRicevute.CustomColumnSort += new DevExpress.XtraTreeList.CustomColumnSortEventHandler(this.treeListInvioFE_CustomColumnSort);
            this.treeListFattRicevute.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListFattRicevute.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListFattRicevute.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListFattRicevute.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListFattRicevute.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // treeListColumn3
            // 
            this.treeListColumn3.MinWidth = 16;
            this.treeListColumn3.Name = "treeListColumn3";
            this.treeListColumn3.OptionsColumn.AllowEdit = false;
            this.treeListColumn3.OptionsColumn.AllowMove = false;
            this.treeListColumn3.OptionsColumn.FixedWidth = true;
            this.treeListColumn3.OptionsColumn.ReadOnly = true;
            this.treeListColumn3.Visible = true;
            this.treeListColumn3.VisibleIndex = 0;
            this.treeListColumn3.Width = 16;
            // 
            // colStatoDaContFR
            // 
            this.colStatoDaContFR.Caption = "Da contab.";
            this.colStatoDaContFR.FieldName = "DaContabilizzare";
            this.colStatoDaContFR.Name = "colStatoDaContFR";
            this.colStatoDaContFR.OptionsColumn.AllowEdit = false;
            this.colStatoDaContFR.OptionsColumn.AllowMove = false;
            this.colStatoDaContFR.OptionsColumn.ReadOnly = true;
            this.colStatoDaContFR.Visible = true;
            this.colStatoDaContFR.VisibleIndex = 1;
            this.colStatoDaContFR.Width = 75;
            // 
            // colStatoContFR
            // 
            this.colStatoContFR.Caption = "Contabil.";
            this.colStatoContFR.FieldName = "Contabil.";
            this.colStatoContFR.Name = "colStatoContFR";
            this.colStatoContFR.OptionsColumn.AllowEdit = false;
            this.colStatoContFR.OptionsColumn.AllowMove = false;
            this.colStatoContFR.OptionsColumn.ReadOnly = true;
            this.colStatoContFR.Visible = true;
            this.colStatoContFR.VisibleIndex = 2;
            this.colStatoContFR.Width = 75;
            // 
            // colDtFatFR
            // 
            this.colDtFatFR.Caption = "Data";
            this.colDtFatFR.FieldName = "Data";
            this.colDtFatFR.Name = "colDtFatFR";
            this.colDtFatFR.OptionsColumn.AllowEdit = false;
            this.colDtFatFR.OptionsColumn.AllowMove = false;
            this.colDtFatFR.OptionsColumn.ReadOnly = true;
            this.colDtFatFR.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.colDtFatFR.Visible = true;
            this.colDtFatFR.VisibleIndex = 3;
            this.colDtFatFR.Width = 70;
            // 
            // colNumFatFR
            // 
            this.colNumFatFR.Caption = "Numero";
            this.colNumFatFR.FieldName = "Numero";
            this.colNumFatFR.Name = "colNumFatFR";
            this.colNumFatFR.OptionsColumn.AllowEdit = false;
            this.colNumFatFR.OptionsColumn.AllowMove = false;
            this.colNumFatFR.OptionsColumn.ReadOnly = true;
            this.colNumFatFR.Visible = true;
            this.colNumFatFR.VisibleIndex = 4;
            this.colNumFatFR.Width = 110;
            // 
            // colRegIvaFR
            // 
            this.colRegIvaFR.Caption = "Reg. IVA";
            this.colRegIvaFR.FieldName = "RegIVA";
            this.colRegIvaFR.Name = "colRegIvaFR";
            this.colRegIvaFR.OptionsColumn.AllowEdit = false;
            this.colRegIvaFR.OptionsColumn.AllowMove = false;
            this.colRegIvaFR.OptionsColumn.ReadOnly = true;
            this.colRegIvaFR.Visible = true;
            this.colRegIvaFR.VisibleIndex = 5;
            this.colRegIvaFR.Width = 45;
            // 
            // colFornFR
            // 
            this.colFornFR.Caption = "Cedente/Prestatore";
            this.colFornFR.FieldName = "CedentePrestatore";
            this.colFornFR.Name = "colFornFR";
            this.colFornFR.OptionsColumn.AllowEdit = false;
            this.colFornFR.OptionsColumn.AllowMove = false;
            this.colFornFR.OptionsColumn.ReadOnly = true;
            this.colFornFR.Visible = true;
            this.colFornFR.VisibleIndex = 6;
            this.colFornFR.Width = 300;
            // 
            // colTotFR
            // 
            this.colTotFR.Caption = "Totale";
            this.colTotFR.FieldName = "Totale";
            this.colTotFR.Name = "colTotFR";
            this.colTotFR.OptionsColumn.AllowEdit = false;
            this.colTotFR.OptionsColumn.AllowMove = false;
            this.colTotFR.OptionsColumn.ReadOnly = true;
            this.colTotFR.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.colTotFR.Visible = true;
            this.colTotFR.VisibleIndex = 7;
            this.colTotFR.Width = 90;
            // 
            // colDtRicFR
            // 
            this.colDtRicFR.Caption = "Data ricez.";
            this.colDtRicFR.FieldName = "DatatRic";
            this.colDtRicFR.Name = "colDtRicFR";
            this.colDtRicFR.OptionsColumn.AllowEdit = false;
            this.colDtRicFR.OptionsColumn.AllowMove = false;
            this.colDtRicFR.OptionsColumn.ReadOnly = true;
            this.colDtRicFR.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.colDtRicFR.Visible = true;
            this.colDtRicFR.VisibleIndex = 8;
            this.colDtRicFR.Width = 70;
            // 
            // colTipoFR
            // 
            this.colTipoFR.Caption = "Tipo";
            this.colTipoFR.FieldName = "Tipo";
            this.colTipoFR.Name = "colTipoFR";
            this.colTipoFR.OptionsColumn.AllowEdit = false;
            this.colTipoFR.OptionsColumn.AllowMove = false;
            this.colTipoFR.OptionsColumn.ReadOnly = true;
            this.colTipoFR.Visible = true;
            this.colTipoFR.VisibleIndex = 9;
            this.colTipoFR.Width = 55;
            // 
            // colNumProtFR
            // 
            this.colNumProtFR.Caption = "Num. protocollo";
            this.colNumProtFR.FieldName = "NumProtocollo";
            this.colNumProtFR.Name = "colNumProtFR";
            this.colNumProtFR.OptionsColumn.AllowEdit = false;
            this.colNumProtFR.OptionsColumn.AllowMove = false;
            this.colNumProtFR.OptionsColumn.ReadOnly = true;
            this.colNumProtFR.Visible = true;
            this.colNumProtFR.VisibleIndex = 10;
            this.colNumProtFR.Width = 70;
            // 
            // colDtProtFR
            // 
            this.colDtProtFR.Caption = "Data reg.";
            this.colDtProtFR.FieldName = "DataReg";
            this.colDtProtFR.Name = "colDtProtFR";
            this.colDtProtFR.OptionsColumn.AllowEdit = false;
            this.colDtProtFR.OptionsColumn.AllowMove = false;
            this.colDtProtFR.OptionsColumn.ReadOnly = true;
            this.colDtProtFR.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.colDtProtFR.Visible = true;
            this.colDtProtFR.VisibleIndex = 11;
            this.colDtProtFR.Width = 70;
            // 
            // colUserFR
            // 
            this.colUserFR.Caption = "Utente";
            this.colUserFR.FieldName = "colUserFR";
            this.colUserFR.Name = "colUserFR";
            this.colUserFR.OptionsColumn.AllowEdit = false;
            this.colUserFR.OptionsColumn.AllowMove = false;
            this.colUserFR.OptionsColumn.ReadOnly = true;
            this.colUserFR.Visible = true;
            this.colUserFR.VisibleIndex = 12;
            this.colUserFR.Width = 55;
            // 
            // colIdSdIFR
            // 
            this.colIdSdIFR.Caption = "Id SdI";
            this.colIdSdIFR.FieldName = "colIdSdIFR";
            this.colIdSdIFR.Name = "colIdSdIFR";
            this.colIdSdIFR.OptionsColumn.AllowEdit = false;
            this.colIdSdIFR.OptionsColumn.AllowMove = false;
            this.colIdSdIFR.OptionsColumn.ReadOnly = true;
            this.colIdSdIFR.Visible = true;
            this.colIdSdIFR.VisibleIndex = 13;
            this.colIdSdIFR.Width = 70;
            // 
            // treeListColumn20
            // 
            this.treeListColumn20.Caption = "IDTESTATA";
            this.treeListColumn20.FieldName = "colIDN_FATT";
            this.treeListColumn20.Name = "treeListColumn20";
            this.treeListColumn20.OptionsColumn.AllowEdit = false;
            this.treeListColumn20.OptionsColumn.AllowMove = false;
            this.treeListColumn20.OptionsColumn.ReadOnly = true;
            this.treeListColumn20.Width = 40;
            // 
            // treeListOrdNSO
            // 
            this.treeListOrdNSO.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.treeListColumn12,
            this.colStatoNSO,
            this.colTipoOrdNSO,
            this.colDataOrdNSO,
            this.colNumOrdNSO,
            this.colDataRicNSO,
            this.colDtStartSelling,
            this.colDtEndSelling,
            this.colEndPointNSO,
            this.colEndPDescrNSO,
            this.colEndPointContactNSO,
            this.colNumProtSPP,
            this.colDataProtSPP,
            this.colNSOriford,
            this.colIDTESTATANSO});
            this.treeListOrdNSO.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListOrdNSO.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListOrdNSO.Location = new System.Drawing.Point(0, 0);
            this.treeListOrdNSO.Name = "treeListOrdNSO";
            this.treeListOrdNSO.OptionsBehavior.Editable = false;
            this.treeListOrdNSO.OptionsView.ShowButtons = false;
            this.treeListOrdNSO.OptionsView.ShowCheckBoxes = true;
            this.treeListOrdNSO.OptionsView.ShowIndicator = false;
            this.treeListOrdNSO.OptionsView.ShowRoot = false;
            this.treeListOrdNSO.Size = new System.Drawing.Size(1278, 560);
            this.treeListOrdNSO.TabIndex = 0;
            this.treeListOrdNSO.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListOrdNSO.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListOrdNSO.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListOrdNSO.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListOrdNSO.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // treeListColumn12
            // 
            this.treeListColumn12.MinWidth = 16;
            this.treeListColumn12.Name = "treeListColumn12";
            this.treeListColumn12.OptionsColumn.AllowEdit = false;
            this.treeListColumn12.OptionsColumn.AllowMove = false;
            this.treeListColumn12.OptionsColumn.FixedWidth = true;
            this.treeListColumn12.OptionsColumn.ReadOnly = true;
            this.treeListColumn12.Visible = true;
            this.treeListColumn12.VisibleIndex = 0;
            this.treeListColumn12.Width = 16;
            // 
            // colStatoNSO
            // 
            this.colStatoNSO.Caption = "Stato";
            this.colStatoNSO.FieldName = "colStatoNSO";
            this.colStatoNSO.Name = "colStatoNSO";
            this.colStatoNSO.OptionsColumn.AllowEdit = false;
            this.colStatoNSO.OptionsColumn.AllowMove = false;
            this.colStatoNSO.OptionsColumn.ReadOnly = true;
            this.colStatoNSO.Visible = true;
            this.colStatoNSO.VisibleIndex = 1;
            this.colStatoNSO.Width = 45;
            // 
            // colTipoOrdNSO
            // 
            this.colTipoOrdNSO.Caption = "Tipo ordine";
            this.colTipoOrdNSO.FieldName = "colTipoOrdNSO";
            this.colTipoOrdNSO.Name = "colTipoOrdNSO";
            this.colTipoOrdNSO.OptionsColumn.AllowEdit = false;
            this.colTipoOrdNSO.OptionsColumn.AllowMove = false;
            this.colTipoOrdNSO.OptionsColumn.ReadOnly = true;
            this.colTipoOrdNSO.Visible = true;
            this.colTipoOrdNSO.VisibleIndex = 2;
            this.colTipoOrdNSO.Width = 35;
            // 
            // colDataOrdNSO
            // 
            this.colDataOrdNSO.Caption = "Data ordine";
            this.colDataOrdNSO.FieldName = "colDataOrdNSO";
            this.colDataOrdNSO.Name = "colDataOrdNSO";
            this.colDataOrdNSO.OptionsColumn.AllowEdit = false;
            this.colDataOrdNSO.OptionsColumn.AllowMove = false;
            this.colDataOrdNSO.OptionsColumn.ReadOnly = true;
            this.colDataOrdNSO.Visible = true;
            this.colDataOrdNSO.VisibleIndex = 3;
            this.colDataOrdNSO.Width = 70;
            // 
            // colNumOrdNSO
            // 
            this.colNumOrdNSO.Caption = "Num. ordine";
            this.colNumOrdNSO.FieldName = "colNumOrdNSO";
            this.colNumOrdNSO.Name = "colNumOrdNSO";
            this.colNumOrdNSO.OptionsColumn.AllowEdit = false;
            this.colNumOrdNSO.OptionsColumn.AllowMove = false;
            this.colNumOrdNSO.OptionsColumn.ReadOnly = true;
            this.colNumOrdNSO.Visible = true;
            this.colNumOrdNSO.VisibleIndex = 4;
            this.colNumOrdNSO.Width = 90;
            // 
            // colDataRicNSO
            // 
            this.colDataRicNSO.Caption = "Data ricez.";
            this.colDataRicNSO.FieldName = "colDataRicNSO";
            this.colDataRicNSO.Name = "colDataRicNSO";
            this.colDataRicNSO.OptionsColumn.AllowEdit = false;
            this.colDataRicNSO.OptionsColumn.AllowMove = false;
            this.colDataRicNSO.OptionsColumn.ReadOnly = true;
            this.colDataRicNSO.Visible = true;
            this.colDataRicNSO.VisibleIndex = 5;
            this.colDataRicNSO.Width = 70;
            // 
            // colDtStartSelling
            // 
            this.colDtStartSelling.Caption = "Inizio consegna";
            this.colDtStartSelling.FieldName = "colDtStartSelling";
            this.colDtStartSelling.Name = "colDtStartSelling";
            this.colDtStartSelling.OptionsColumn.AllowEdit = false;
            this.colDtStartSelling.OptionsColumn.AllowMove = false;
            this.colDtStartSelling.OptionsColumn.ReadOnly = true;
            this.colDtStartSelling.Visible = true;
            this.colDtStartSelling.VisibleIndex = 6;
            this.colDtStartSelling.Width = 90;
            // 
            // colDtEndSelling
            // 
            this.colDtEndSelling.Caption = "Fine consegna";
            this.colDtEndSelling.FieldName = "colDtEndSelling";
            this.colDtEndSelling.Name = "colDtEndSelling";
            this.colDtEndSelling.OptionsColumn.AllowEdit = false;
            this.colDtEndSelling.OptionsColumn.AllowMove = false;
            this.colDtEndSelling.OptionsColumn.ReadOnly = true;
            this.colDtEndSelling.Visible = true;
            this.colDtEndSelling.VisibleIndex = 7;
            this.colDtEndSelling.Width = 90;
            // 
            // colEndPointNSO
            // 
            this.colEndPointNSO.Caption = "Endpoint";
            this.colEndPointNSO.FieldName = "colEndPointNSO";
            this.colEndPointNSO.Name = "colEndPointNSO";
            this.colEndPointNSO.OptionsColumn.AllowEdit = false;
            this.colEndPointNSO.OptionsColumn.AllowMove = false;
            this.colEndPointNSO.OptionsColumn.ReadOnly = true;
            this.colEndPointNSO.Visible = true;
            this.colEndPointNSO.VisibleIndex = 8;
            this.colEndPointNSO.Width = 130;
            // 
            // colEndPDescrNSO
            // 
            this.colEndPDescrNSO.Caption = "Descrizione endpoint";
            this.colEndPDescrNSO.FieldName = "colEndPDescrNSO";
            this.colEndPDescrNSO.Name = "colEndPDescrNSO";
            this.colEndPDescrNSO.OptionsColumn.AllowEdit = false;
            this.colEndPDescrNSO.OptionsColumn.AllowMove = false;
            this.colEndPDescrNSO.OptionsColumn.ReadOnly = true;
            this.colEndPDescrNSO.Visible = true;
            this.colEndPDescrNSO.VisibleIndex = 9;
            this.colEndPDescrNSO.Width = 200;
            // 
            // colEndPointContactNSO
            // 
            this.colEndPointContactNSO.Caption = "Contatto endpoint";
            this.colEndPointContactNSO.FieldName = "colEndPointContactNSO";
            this.colEndPointContactNSO.Name = "colEndPointContactNSO";
            this.colEndPointContactNSO.OptionsColumn.AllowEdit = false;
            this.colEndPointContactNSO.OptionsColumn.AllowMove = false;
            this.colEndPointContactNSO.OptionsColumn.ReadOnly = true;
            this.colEndPointContactNSO.Visible = true;
            this.colEndPointContactNSO.VisibleIndex = 10;
            this.colEndPointContactNSO.Width = 90;
            // 
            // colNumProtSPP
            // 
            this.colNumProtSPP.Caption = "Num. protocollo";
            this.colNumProtSPP.FieldName = "colNumProtSPP";
            this.colNumProtSPP.Name = "colNumProtSPP";
            this.colNumProtSPP.OptionsColumn.AllowEdit = false;
            this.colNumProtSPP.OptionsColumn.AllowMove = false;
            this.colNumProtSPP.OptionsColumn.ReadOnly = true;
            this.colNumProtSPP.Visible = true;
            this.colNumProtSPP.VisibleIndex = 11;
            this.colNumProtSPP.Width = 80;
            // 
            // colDataProtSPP
            // 
            this.colDataProtSPP.Caption = "Data protocollo";
            this.colDataProtSPP.FieldName = "colDataProtSPP";
            this.colDataProtSPP.Name = "colDataProtSPP";
            this.colDataProtSPP.OptionsColumn.AllowEdit = false;
            this.colDataProtSPP.OptionsColumn.AllowMove = false;
            this.colDataProtSPP.OptionsColumn.ReadOnly = true;
            this.colDataProtSPP.Visible = true;
            this.colDataProtSPP.VisibleIndex = 12;
            this.colDataProtSPP.Width = 70;
            // 
            // colNSOriford
            // 
            this.colNSOriford.Caption = "Rif. ordine";
            this.colNSOriford.FieldName = "colNSOriford";
            this.colNSOriford.Name = "colNSOriford";
            this.colNSOriford.OptionsColumn.AllowEdit = false;
            this.colNSOriford.OptionsColumn.AllowMove = false;
            this.colNSOriford.OptionsColumn.ReadOnly = true;
            this.colNSOriford.Visible = true;
            this.colNSOriford.VisibleIndex = 13;
            this.colNSOriford.Width = 80;
            // 
            // colIDTESTATANSO
            // 
            this.colIDTESTATANSO.Caption = "IDTESTATA";
            this.colIDTESTATANSO.FieldName = "colIDTESTATANSO";
            this.colIDTESTATANSO.Name = "colIDTESTATANSO";
            this.colIDTESTATANSO.OptionsColumn.AllowEdit = false;
            this.colIDTESTATANSO.OptionsColumn.AllowMove = false;
            this.colIDTESTATANSO.OptionsColumn.ReadOnly = true;
            this.colIDTESTATANSO.Width = 40;
            // 
            // treeListAutoFatture
            // 
            this.treeListAutoFatture.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.treeListColumn13,
            this.colFirmataAutoFatt,
            this.colInviataAutoFatt,
            this.colDataAutoFatt,
            this.colNumeroAutoFatt,
            this.colRegIVAAutoFatt,
            this.colTipoAutoFatt,
            this.colCommittenteAutoFatt,
            this.colTotaleAutoFatt,
            this.colPECAutoFatt,
            this.colIdSdiAutoFatt,
            this.colFepUpdCountAutoFatt,
            this.colIDFATTAutoFatt});
            this.treeListAutoFatture.Cursor = System.Windows.Forms.Cursors.Default;
            this.treeListAutoFatture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeListAutoFatture.Location = new System.Drawing.Point(0, 0);
            this.treeListAutoFatture.Name = "treeListAutoFatture";
            this.treeListAutoFatture.OptionsBehavior.Editable = false;
            this.treeListAutoFatture.OptionsView.ShowButtons = false;
            this.treeListAutoFatture.OptionsView.ShowCheckBoxes = true;
            this.treeListAutoFatture.OptionsView.ShowIndicator = false;
            this.treeListAutoFatture.OptionsView.ShowRoot = false;
            this.treeListAutoFatture.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemTextEdit14});
            this.treeListAutoFatture.Size = new System.Drawing.Size(1278, 560);
            this.treeListAutoFatture.TabIndex = 0;
            this.treeListAutoFatture.CustomColumnSort += new DevExpress.XtraTreeList.CustomColumnSortEventHandler(this.treeListInvioFE_CustomColumnSort);
            this.treeListAutoFatture.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.treeListFirmaFatt_CustomDrawNodeCell);
            this.treeListAutoFatture.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.treeListFirmaFatt_CustomDrawColumnHeader);
            this.treeListAutoFatture.NodeCellStyle += new DevExpress.XtraTreeList.GetCustomNodeCellStyleEventHandler(this.TreeList_NodeCellStyle);
            this.treeListAutoFatture.AfterCheckNode += new DevExpress.XtraTreeList.NodeEventHandler(this.treeListFirmaFatt_AfterCheckNode);
            this.treeListAutoFatture.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeListFirmaFatt_MouseUp);
            // 
            // treeListColumn13
            // 
            this.treeListColumn13.MinWidth = 16;
            this.treeListColumn13.Name = "treeListColumn13";
            this.treeListColumn13.OptionsColumn.AllowEdit = false;
            this.treeListColumn13.OptionsColumn.AllowMove = false;
            this.treeListColumn13.OptionsColumn.FixedWidth = true;
            this.treeListColumn13.OptionsColumn.ReadOnly = true;
            this.treeListColumn13.Visible = true;
            this.treeListColumn13.VisibleIndex = 0;
            this.treeListColumn13.Width = 16;
            // 
            // colFirmataAutoFatt
            // 
            this.colFirmataAutoFatt.Caption = "Firmata";
            this.colFirmataAutoFatt.FieldName = "Firmata";
            this.colFirmataAutoFatt.Name = "colFirmataAutoFatt";
            this.colFirmataAutoFatt.OptionsColumn.AllowEdit = false;
            this.colFirmataAutoFatt.OptionsColumn.AllowMove = false;
            this.colFirmataAutoFatt.OptionsColumn.ReadOnly = true;
            this.colFirmataAutoFatt.Visible = true;
            this.colFirmataAutoFatt.VisibleIndex = 1;
            this.colFirmataAutoFatt.Width = 60;
            // 
            // colInviataAutoFatt
            // 
            this.colInviataAutoFatt.Caption = "Inviata";
            this.colInviataAutoFatt.FieldName = "Inviata";
            this.colInviataAutoFatt.Name = "colInviataAutoFatt";
            this.colInviataAutoFatt.OptionsColumn.AllowEdit = false;
            this.colInviataAutoFatt.OptionsColumn.AllowMove = false;
            this.colInviataAutoFatt.OptionsColumn.ReadOnly = true;
            this.colInviataAutoFatt.Visible = true;
            this.colInviataAutoFatt.VisibleIndex = 2;
            this.colInviataAutoFatt.Width = 60;
            // 
            // colDataAutoFatt
            // 
            this.colDataAutoFatt.Caption = "Data";
            this.colDataAutoFatt.FieldName = "Data";
            this.colDataAutoFatt.Name = "colDataAutoFatt";
            this.colDataAutoFatt.OptionsColumn.AllowEdit = false;
            this.colDataAutoFatt.OptionsColumn.AllowMove = false;
            this.colDataAutoFatt.OptionsColumn.ReadOnly = true;
            this.colDataAutoFatt.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.colDataAutoFatt.Visible = true;
            this.colDataAutoFatt.VisibleIndex = 3;
            this.colDataAutoFatt.Width = 70;
            // 
            // colNumeroAutoFatt
            // 
            this.colNumeroAutoFatt.Caption = "Numero";
            this.colNumeroAutoFatt.FieldName = "Numero";
            this.colNumeroAutoFatt.Name = "colNumeroAutoFatt";
            this.colNumeroAutoFatt.OptionsColumn.AllowEdit = false;
            this.colNumeroAutoFatt.OptionsColumn.AllowMove = false;
            this.colNumeroAutoFatt.OptionsColumn.ReadOnly = true;
            this.colNumeroAutoFatt.Visible = true;
            this.colNumeroAutoFatt.VisibleIndex = 4;
            this.colNumeroAutoFatt.Width = 90;
            // 
            // colRegIVAAutoFatt
            // 
            this.colRegIVAAutoFatt.Caption = "Reg. IVA";
            this.colRegIVAAutoFatt.FieldName = "RegIva";
            this.colRegIVAAutoFatt.Name = "colRegIVAAutoFatt";
            this.colRegIVAAutoFatt.OptionsColumn.AllowEdit = false;
            this.colRegIVAAutoFatt.OptionsColumn.AllowMove = false;
            this.colRegIVAAutoFatt.OptionsColumn.ReadOnly = true;
            this.colRegIVAAutoFatt.Visible = true;
            this.colRegIVAAutoFatt.VisibleIndex = 5;
            this.colRegIVAAutoFatt.Width = 60;
            // 
            // colTipoAutoFatt
            // 
            this.colTipoAutoFatt.Caption = "Tipo";
            this.colTipoAutoFatt.FieldName = "Tipo";
            this.colTipoAutoFatt.Name = "colTipoAutoFatt";
            this.colTipoAutoFatt.OptionsColumn.AllowEdit = false;
            this.colTipoAutoFatt.OptionsColumn.AllowMove = false;
            this.colTipoAutoFatt.OptionsColumn.ReadOnly = true;
            this.colTipoAutoFatt.Visible = true;
            this.colTipoAutoFatt.VisibleIndex = 6;
            this.colTipoAutoFatt.Width = 60;
            // 
            // colCommittenteAutoFatt
            // 
            this.colCommittenteAutoFatt.Caption = "Cedente/Prestatore";
            this.colCommittenteAutoFatt.FieldName = "Intestatario";
            this.colCommittenteAutoFatt.Name = "colCommittenteAutoFatt";
            this.colCommittenteAutoFatt.OptionsColumn.AllowEdit = false;
            this.colCommittenteAutoFatt.OptionsColumn.AllowMove = false;
            this.colCommittenteAutoFatt.OptionsColumn.ReadOnly = true;
            this.colCommittenteAutoFatt.Visible = true;
            this.colCommittenteAutoFatt.VisibleIndex = 7;
            this.colCommittenteAutoFatt.Width = 330;
            // 
            // colTotaleAutoFatt
            // 
            this.colTotaleAutoFatt.Caption = "Totale";
            this.colTotaleAutoFatt.FieldName = "Totale";
            this.colTotaleAutoFatt.Name = "colTotaleAutoFatt";
            this.colTotaleAutoFatt.OptionsColumn.AllowEdit = false;
            this.colTotaleAutoFatt.OptionsColumn.AllowMove = false;
            this.colTotaleAutoFatt.OptionsColumn.ReadOnly = true;
            this.colTotaleAutoFatt.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            this.colTotaleAutoFatt.Visible = true;
            this.colTotaleAutoFatt.VisibleIndex = 8;
            this.colTotaleAutoFatt.Width = 110;
            // 
            // colPECAutoFatt
            // 
            this.colPECAutoFatt.Caption = "PEC";
            this.colPECAutoFatt.FieldName = "PEC";
            this.colPECAutoFatt.Name = "colPECAutoFatt";
            this.colPECAutoFatt.OptionsColumn.AllowEdit = false;
            this.colPECAutoFatt.OptionsColumn.AllowMove = false;
            this.colPECAutoFatt.OptionsColumn.ReadOnly = true;
            this.colPECAutoFatt.Visible = true;
            this.colPECAutoFatt.VisibleIndex = 9;
            this.colPECAutoFatt.Width = 160;
            // 
            // colIdSdiAutoFatt
            // 
            this.colIdSdiAutoFatt.Caption = "Id SdI";
            this.colIdSdiAutoFatt.FieldName = "IdSdI";
            this.colIdSdiAutoFatt.Name = "colIdSdiAutoFatt";
            this.colIdSdiAutoFatt.OptionsColumn.AllowEdit = false;
            this.colIdSdiAutoFatt.OptionsColumn.AllowMove = false;
            this.colIdSdiAutoFatt.OptionsColumn.ReadOnly = true;
            this.colIdSdiAutoFatt.Visible = true;
            this.colIdSdiAutoFatt.VisibleIndex = 10;
            this.colIdSdiAutoFatt.Width = 70;
            // 
            // colFepUpdCountAutoFatt
            // 
            this.colFepUpdCountAutoFatt.Caption = "UPDCOUNT";
            this.colFepUpdCountAutoFatt.FieldName = "UPDCOUNT";
            this.colFepUpdCountAutoFatt.Name = "colFepUpdCountAutoFatt";
            this.colFepUpdCountAutoFatt.OptionsColumn.AllowEdit = false;
            this.colFepUpdCountAutoFatt.OptionsColumn.AllowMove = false;
            this.colFepUpdCountAutoFatt.OptionsColumn.ReadOnly = true;
            this.colFepUpdCountAutoFatt.Width = 40;
            // 
            // colIDFATTAutoFatt
            // 
            this.colIDFATTAutoFatt.Caption = "IDTESTATA";
            this.colIDFATTAutoFatt.FieldName = "IDTESTATA";
            this.colIDFATTAutoFatt.Name = "colIDFATTAutoFatt";
            this.colIDFATTAutoFatt.OptionsColumn.AllowEdit = false;
            this.colIDFATTAutoFatt.OptionsColumn.AllowMove = false;
            this.colIDFATTAutoFatt.OptionsColumn.ReadOnly = true;
            this.colIDFATTAutoFatt.Width = 40;
            // 
            // tabMailDedicata
            // 
            this.tabMailDedicata.Controls.Add(this.cbDelMsgSrv2);
            this.tabMailDedicata.Controls.Add(this.lPwdMail2);
            this.tabMailDedicata.Controls.Add(this.edMailPwd2);
            this.tabMailDedicata.Controls.Add(this.lUserMail2);
            this.tabMailDedicata.Controls.Add(this.edMailUser2);
            this.tabMailDedicata.Controls.Add(this.groupControlMailServer2);
            this.tabMailDedicata.Name = "tabMailDedicata";
            this.tabMailDedicata.Size = new System.Drawing.Size(401, 196);
            this.tabMailDedicata.Text = "Casella dedicata";
            // 
            // groupControlMailServer2
            // 
            this.groupControlMailServer2.Controls.Add(this.edSmtpPort2);
            this.groupControlMailServer2.Controls.Add(this.lPortSmtp2);
            this.groupControlMailServer2.Controls.Add(this.lSmtp2);
            this.groupControlMailServer2.Controls.Add(this.edSmtp2);
            this.groupControlMailServer2.Controls.Add(this.edImapPort2);
            this.groupControlMailServer2.Controls.Add(this.lPortImap2);
            this.groupControlMailServer2.Controls.Add(this.lImap2);
            this.groupControlMailServer2.Controls.Add(this.edImap2);
            this.groupControlMailServer2.Location = new System.Drawing.Point(5, 5);
            this.groupControlMailServer2.Name = "groupControlMailServer2";
            this.groupControlMailServer2.Size = new System.Drawing.Size(390, 84);
            this.groupControlMailServer2.TabIndex = 0;
            this.groupControlMailServer2.Text = "Server di posta";
            // 
            // lImap2
            // 
            this.lImap2.Location = new System.Drawing.Point(10, 30);
            this.lImap2.Name = "lImap2";
            this.lImap2.Size = new System.Drawing.Size(66, 13);
            this.lImap2.TabIndex = 0;
            this.lImap2.Text = "Server IMAP";
            // 
            // edImap2
            // 
            this.edImap2.Location = new System.Drawing.Point(92, 27);
            this.edImap2.MenuManager = this.ribbon;
            this.edImap2.Name = "edImap2";
            this.edImap2.Size = new System.Drawing.Size(170, 20);
            this.edImap2.TabIndex = 1;
            // 
            // lPortImap2
            // 
            this.lPortImap2.Location = new System.Drawing.Point(272, 30);
            this.lPortImap2.Name = "lPortImap2";
            this.lPortImap2.Size = new System.Drawing.Size(30, 13);
            this.lPortImap2.TabIndex = 2;
            this.lPortImap2.Text = "Porta";
            // 
            // edImapPort2
            // 
            this.edImapPort2.EditValue = new decimal(new int[] {0, 0, 0, 0});
            this.edImapPort2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edImapPort2.Properties.IsFloatValue = false;
            this.edImapPort2.Properties.MaxValue = new decimal(new int[] {65535, 0, 0, 0});
            this.edImapPort2.Location = new System.Drawing.Point(310, 27);
            this.edImapPort2.MenuManager = this.ribbon;
            this.edImapPort2.Name = "edImapPort2";
            this.edImapPort2.Size = new System.Drawing.Size(70, 20);
            this.edImapPort2.TabIndex = 3;
            // 
            // lSmtp2
            // 
            this.lSmtp2.Location = new System.Drawing.Point(10, 58);
            this.lSmtp2.Name = "lSmtp2";
            this.lSmtp2.Size = new System.Drawing.Size(66, 13);
            this.lSmtp2.TabIndex = 4;
            this.lSmtp2.Text = "Server SMTP";
            // 
            // edSmtp2
            // 
            this.edSmtp2.Location = new System.Drawing.Point(92, 55);
            this.edSmtp2.MenuManager = this.ribbon;
            this.edSmtp2.Name = "edSmtp2";
            this.edSmtp2.Size = new System.Drawing.Size(170, 20);
            this.edSmtp2.TabIndex = 5;
            // 
            // lPortSmtp2
            // 
            this.lPortSmtp2.Location = new System.Drawing.Point(272, 58);
            this.lPortSmtp2.Name = "lPortSmtp2";
            this.lPortSmtp2.Size = new System.Drawing.Size(30, 13);
            this.lPortSmtp2.TabIndex = 6;
            this.lPortSmtp2.Text = "Porta";
            // 
            // edSmtpPort2
            // 
            this.edSmtpPort2.EditValue = new decimal(new int[] {0, 0, 0, 0});
            this.edSmtpPort2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.edSmtpPort2.Properties.IsFloatValue = false;
            this.edSmtpPort2.Properties.MaxValue = new decimal(new int[] {65535, 0, 0, 0});
            this.edSmtpPort2.Location = new System.Drawing.Point(310, 55);
            this.edSmtpPort2.MenuManager = this.ribbon;
            this.edSmtpPort2.Name = "edSmtpPort2";
            this.edSmtpPort2.Size = new System.Drawing.Size(70, 20);
            this.edSmtpPort2.TabIndex = 7;
            // 
            // lUserMail2
            // 
            this.lUserMail2.Location = new System.Drawing.Point(10, 103);
            this.lUserMail2.Name = "lUserMail2";
            this.lUserMail2.Size = new System.Drawing.Size(36, 13);
            this.lUserMail2.TabIndex = 1;
            this.lUserMail2.Text = "Utente";
            // 
            // edMailUser2
            // 
            this.edMailUser2.Location = new System.Drawing.Point(110, 100);
            this.edMailUser2.MenuManager = this.ribbon;
            this.edMailUser2.Name = "edMailUser2";
            this.edMailUser2.Size = new System.Drawing.Size(285, 20);
            this.edMailUser2.TabIndex = 2;
            // 
            // lPwdMail2
            // 
            this.lPwdMail2.Location = new System.Drawing.Point(10, 129);
            this.lPwdMail2.Name = "lPwdMail2";
            this.lPwdMail2.Size = new System.Drawing.Size(48, 13);
            this.lPwdMail2.TabIndex = 3;
            this.lPwdMail2.Text = "Password";
            // 
            // edMailPwd2
            // 
            this.edMailPwd2.Properties.UseSystemPasswordChar = true;
            this.edMailPwd2.Location = new System.Drawing.Point(110, 126);
            this.edMailPwd2.MenuManager = this.ribbon;
            this.edMailPwd2.Name = "edMailPwd2";
            this.edMailPwd2.Size = new System.Drawing.Size(285, 20);
            this.edMailPwd2.TabIndex = 4;
            // 
            // cbDelMsgSrv2
            // 
            this.cbDelMsgSrv2.Properties.Caption = "Cancella i messaggi dal server";
            this.cbDelMsgSrv2.Location = new System.Drawing.Point(108, 152);
            this.cbDelMsgSrv2.MenuManager = this.ribbon;
            this.cbDelMsgSrv2.Name = "cbDelMsgSrv2";
            this.cbDelMsgSrv2.Size = new System.Drawing.Size(287, 19);
            this.cbDelMsgSrv2.TabIndex = 5;
            // 
            // groupControlMailSDI
            // 
            this.groupControlMailSDI.Controls.Add(this.edSDIPecStd);
            this.groupControlMailSDI.Controls.Add(this.lSDIStandard);
            this.groupControlMailSDI.Controls.Add(this.edSDIPec1Invio);
            this.groupControlMailSDI.Controls.Add(this.lSDIPrimoInvio);
            this.groupControlMailSDI.Location = new System.Drawing.Point(6, 232);
            this.groupControlMailSDI.Name = "groupControlMailSDI";
            this.groupControlMailSDI.Size = new System.Drawing.Size(403, 86);
            this.groupControlMailSDI.TabIndex = 1;
            this.groupControlMailSDI.Text = "Indirizzi PEC SdI";
            // 
            // lSDIPrimoInvio
            // 
            this.lSDIPrimoInvio.Location = new System.Drawing.Point(10, 30);
            this.lSDIPrimoInvio.Name = "lSDIPrimoInvio";
            this.lSDIPrimoInvio.Size = new System.Drawing.Size(66, 13);
            this.lSDIPrimoInvio.TabIndex = 0;
            this.lSDIPrimoInvio.Text = "Primo invio";
            // 
            // edSDIPec1Invio
            // 
            this.edSDIPec1Invio.Location = new System.Drawing.Point(150, 27);
            this.edSDIPec1Invio.MenuManager = this.ribbon;
            this.edSDIPec1Invio.Name = "edSDIPec1Invio";
            this.edSDIPec1Invio.Size = new System.Drawing.Size(245, 20);
            this.edSDIPec1Invio.TabIndex = 1;
            // 
            // lSDIStandard
            // 
            this.lSDIStandard.Location = new System.Drawing.Point(10, 58);
            this.lSDIStandard.Name = "lSDIStandard";
            this.lSDIStandard.Size = new System.Drawing.Size(48, 13);
            this.lSDIStandard.TabIndex = 2;
            this.lSDIStandard.Text = "Standard";
            // 
            // edSDIPecStd
            // 
            this.edSDIPecStd.Location = new System.Drawing.Point(150, 55);
            this.edSDIPecStd.MenuManager = this.ribbon;
            this.edSDIPecStd.Name = "edSDIPecStd";
            this.edSDIPecStd.Size = new System.Drawing.Size(245, 20);
            this.edSDIPecStd.TabIndex = 3;
            // 
            // flyoutPanelInfo
            // 
            this.flyoutPanelInfo.Controls.Add(this.flyPanelInfo);
            this.flyoutPanelInfo.Location = new System.Drawing.Point(349, 213);
            this.flyoutPanelInfo.Name = "flyoutPanelInfo";
            this.flyoutPanelInfo.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.Center;
            this.flyoutPanelInfo.Options.CloseOnOuterClick = true;
            this.flyoutPanelInfo.OwnerControl = this.tabControlMain;
            this.flyoutPanelInfo.Size = new System.Drawing.Size(417, 122);
            this.flyoutPanelInfo.TabIndex = 2;
            // 
            // flyPanelInfo
            // 
            this.flyPanelInfo.Controls.Add(this.pictureEdit1);
            this.flyPanelInfo.Controls.Add(this.lApplVer);
            this.flyPanelInfo.Controls.Add(this.lApplName);
            this.flyPanelInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flyPanelInfo.FlyoutPanel = this.flyoutPanelInfo;
            this.flyPanelInfo.Location = new System.Drawing.Point(0, 0);
            this.flyPanelInfo.Name = "flyPanelInfo";
            this.flyPanelInfo.Size = new System.Drawing.Size(417, 122);
            this.flyPanelInfo.TabIndex = 0;
            // 
            // pictureEdit1
            // 
            this.pictureEdit1.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureEdit1.Margin = new System.Windows.Forms.Padding(0);
            this.pictureEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureEdit1.Properties.Appearance.Options.UseBackColor = true;
            this.pictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureEdit1.Properties.ReadOnly = true;
            this.pictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureEdit1.Location = new System.Drawing.Point(15, 20);
            this.pictureEdit1.MenuManager = this.ribbon;
            this.pictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch;
            this.pictureEdit1.Name = "pictureEdit1";
            this.pictureEdit1.Size = new System.Drawing.Size(72, 68);
            this.pictureEdit1.TabIndex = 2;
            // 
            // lApplVer
            // 
            this.lApplVer.Appearance.Font = new System.Drawing.Font("Tahoma", 10F);
            this.lApplVer.Appearance.Options.UseFont = true;
            this.lApplVer.Appearance.Options.UseTextOptions = true;
            this.lApplVer.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            this.lApplVer.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lApplVer.Location = new System.Drawing.Point(93, 65);
            this.lApplVer.Name = "lApplVer";
            this.lApplVer.Size = new System.Drawing.Size(320, 17);
            this.lApplVer.TabIndex = 1;
            this.lApplVer.Text = "";
            // 
            // lApplName
            // 
            this.lApplName.Appearance.Font = new System.Drawing.Font("Tahoma", 14F, System.Drawing.FontStyle.Bold);
            this.lApplName.Appearance.Options.UseFont = true;
            this.lApplName.Appearance.Options.UseTextOptions = true;
            this.lApplName.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            this.lApplName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lApplName.Location = new System.Drawing.Point(94, 29);
            this.lApplName.Name = "lApplName";
            this.lApplName.Size = new System.Drawing.Size(320, 32);
            this.lApplName.TabIndex = 0;
            this.lApplName.Text = "Fattura Elettronica Pro";
            // 
            // flyoutSettings
            // 
            this.flyoutSettings.Controls.Add(this.flyoutPanelControl2);
            this.flyoutSettings.Location = new System.Drawing.Point(0, 0);
            this.flyoutSettings.Name = "flyoutSettings";
            this.flyoutSettings.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.TopLeft;
            this.flyoutSettings.OptionsButtonPanel.ButtonPanelHeight = 30;
            this.flyoutSettings.OptionsButtonPanel.Buttons.AddRange(new DevExpress.XtraEditors.ButtonPanel.BaseButton[] {
            new DevExpress.Utils.PeekFormButton("Salva") { Tag = "SAVE" },
            new DevExpress.Utils.PeekFormButton("Annulla") { Tag = "CANCEL" }});
            this.flyoutSettings.OptionsButtonPanel.ShowButtonPanel = true;
            this.flyoutSettings.OwnerControl = this.tabControlMain;
            this.flyoutSettings.Size = new System.Drawing.Size(360, 160);
            this.flyoutSettings.TabIndex = 3;
            this.flyoutSettings.ButtonClick += new DevExpress.Utils.FlyoutPanelButtonClickEventHandler(this.flyoutSettings_ButtonClick);
            this.flyoutSettings.Showing += new DevExpress.Utils.FlyoutPanelEventHandler(this.flyoutSettings_Showing);
            // 
            // flyoutPanelControl2
            // 
            this.flyoutPanelControl2.Controls.Add(this.cbNoSaveLastFilter);
            this.flyoutPanelControl2.Controls.Add(this.cbUseWinPdfReader);
            this.flyoutPanelControl2.Controls.Add(this.cbStyleSheetKind);
            this.flyoutPanelControl2.Controls.Add(this.labelControl2);
            this.flyoutPanelControl2.Controls.Add(this.labelControl3);
            this.flyoutPanelControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flyoutPanelControl2.FlyoutPanel = this.flyoutSettings;
            this.flyoutPanelControl2.Location = new System.Drawing.Point(0, 0);
            this.flyoutPanelControl2.Name = "flyoutPanelControl2";
            this.flyoutPanelControl2.Size = new System.Drawing.Size(360, 130);
            this.flyoutPanelControl2.TabIndex = 0;
            this.flyoutPanelControl2.Layout += new System.Windows.Forms.LayoutEventHandler(this.flyoutPanelControl2_Layout);
            // 
            // labelControl3
            // 
            this.labelControl3.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.labelControl3.Appearance.Options.UseFont = true;
            this.labelControl3.Location = new System.Drawing.Point(10, 8);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(200, 13);
            this.labelControl3.TabIndex = 0;
            this.labelControl3.Text = "Impostazioni locali";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(10, 38);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(90, 13);
            this.labelControl2.TabIndex = 1;
            this.labelControl2.Text = "Foglio di stile";
            // 
            // cbStyleSheetKind
            // 
            this.cbStyleSheetKind.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbStyleSheetKind.Properties.Items.AddRange(new object[] {
            "Da configurazione",
            "Chiedi ogni volta",
            "AssoSoftware",
            "Agenzia delle Entrate",
            "Var Hub",
            "Personalizzato"});
            this.cbStyleSheetKind.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbStyleSheetKind.Location = new System.Drawing.Point(110, 35);
            this.cbStyleSheetKind.MenuManager = this.ribbon;
            this.cbStyleSheetKind.Name = "cbStyleSheetKind";
            this.cbStyleSheetKind.Size = new System.Drawing.Size(240, 20);
            this.cbStyleSheetKind.TabIndex = 2;
            // 
            // cbUseWinPdfReader
            // 
            this.cbUseWinPdfReader.Properties.Caption = "Usa il lettore PDF di sistema";
            this.cbUseWinPdfReader.Location = new System.Drawing.Point(8, 64);
            this.cbUseWinPdfReader.MenuManager = this.ribbon;
            this.cbUseWinPdfReader.Name = "cbUseWinPdfReader";
            this.cbUseWinPdfReader.Size = new System.Drawing.Size(340, 19);
            this.cbUseWinPdfReader.TabIndex = 3;
            // 
            // cbNoSaveLastFilter
            // 
            this.cbNoSaveLastFilter.Properties.Caption = "Non salvare l'ultimo filtro usato";
            this.cbNoSaveLastFilter.Location = new System.Drawing.Point(8, 90);
            this.cbNoSaveLastFilter.MenuManager = this.ribbon;
            this.cbNoSaveLastFilter.Name = "cbNoSaveLastFilter";
            this.cbNoSaveLastFilter.Size = new System.Drawing.Size(340, 19);
            this.cbNoSaveLastFilter.TabIndex = 4;
            // 
            // flyoutPanelShowAttachs
            // 
            this.flyoutPanelShowAttachs.Controls.Add(this.flyoutPanelShowAttach);
            this.flyoutPanelShowAttachs.Location = new System.Drawing.Point(400, 60);
            this.flyoutPanelShowAttachs.Name = "flyoutPanelShowAttachs";
            this.flyoutPanelShowAttachs.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.Center;
            this.flyoutPanelShowAttachs.OptionsButtonPanel.ButtonPanelHeight = 30;
            this.flyoutPanelShowAttachs.OptionsButtonPanel.Buttons.AddRange(new DevExpress.XtraEditors.ButtonPanel.BaseButton[] {
            new DevExpress.Utils.PeekFormButton("Chiudi") { Tag = "CANCEL" }});
            this.flyoutPanelShowAttachs.OptionsButtonPanel.ShowButtonPanel = true;
            this.flyoutPanelShowAttachs.OwnerControl = this.tabControlMain;
            this.flyoutPanelShowAttachs.Size = new System.Drawing.Size(420, 330);
            this.flyoutPanelShowAttachs.TabIndex = 4;
            this.flyoutPanelShowAttachs.ButtonClick += new DevExpress.Utils.FlyoutPanelButtonClickEventHandler(this.flyoutPanelShowAttachs_ButtonClick);
            // 
            // flyoutPanelShowAttach
            // 
            this.flyoutPanelShowAttach.Controls.Add(this.attachsFormCtrl1);
            this.flyoutPanelShowAttach.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flyoutPanelShowAttach.FlyoutPanel = this.flyoutPanelShowAttachs;
            this.flyoutPanelShowAttach.Location = new System.Drawing.Point(0, 0);
            this.flyoutPanelShowAttach.Name = "flyoutPanelShowAttach";
            this.flyoutPanelShowAttach.Size = new System.Drawing.Size(420, 300);
            this.flyoutPanelShowAttach.TabIndex = 0;
            // 
            // attachsFormCtrl1
            // 
            this.attachsFormCtrl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.attachsFormCtrl1.Location = new System.Drawing.Point(0, 0);
            this.attachsFormCtrl1.Name = "attachsFormCtrl1";
            this.attachsFormCtrl1.Size = new System.Drawing.Size(420, 300);
            this.attachsFormCtrl1.TabIndex = 0;
            // 
            // flyoutLegend
            // 
            this.flyoutLegend.Controls.Add(this.flyoutPanelLegend);
            this.flyoutLegend.Location = new System.Drawing.Point(800, 0);
            this.flyoutLegend.Name = "flyoutLegend";
            this.flyoutLegend.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.TopRight;
            this.flyoutLegend.Options.CloseOnOuterClick = true;
            this.flyoutLegend.OwnerControl = this.tabControlMain;
            this.flyoutLegend.Size = new System.Drawing.Size(420, 470);
            this.flyoutLegend.TabIndex = 5;
            // 
            // flyoutPanelLegend
            // 
            this.flyoutPanelLegend.Controls.Add(this.labelControl1);
            this.flyoutPanelLegend.Controls.Add(this.labelFlag1);
            this.flyoutPanelLegend.Controls.Add(this.labelFlag2);
            this.flyoutPanelLegend.Controls.Add(this.labelFlag3);
            this.flyoutPanelLegend.Controls.Add(this.labelBlueX);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlueX);
            this.flyoutPanelLegend.Controls.Add(this.labelPurpleGreen2);
            this.flyoutPanelLegend.Controls.Add(this.picturePurpleGreen2);
            this.flyoutPanelLegend.Controls.Add(this.labelGray);
            this.flyoutPanelLegend.Controls.Add(this.labelYellow);
            this.flyoutPanelLegend.Controls.Add(this.labelRed);
            this.flyoutPanelLegend.Controls.Add(this.labelGreen);
            this.flyoutPanelLegend.Controls.Add(this.labelBlue);
            this.flyoutPanelLegend.Controls.Add(this.labelPurple);
            this.flyoutPanelLegend.Controls.Add(this.labelBlack);
            this.flyoutPanelLegend.Controls.Add(this.pictureGray);
            this.flyoutPanelLegend.Controls.Add(this.pictureYellow);
            this.flyoutPanelLegend.Controls.Add(this.pictureRed);
            this.flyoutPanelLegend.Controls.Add(this.pictureGreen);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlue);
            this.flyoutPanelLegend.Controls.Add(this.picturePurple);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlack);
            this.flyoutPanelLegend.Controls.Add(this.edSendError);
            this.flyoutPanelLegend.Controls.Add(this.labelGray2);
            this.flyoutPanelLegend.Controls.Add(this.labelYellow2);
            this.flyoutPanelLegend.Controls.Add(this.labelRed2);
            this.flyoutPanelLegend.Controls.Add(this.labelGreen2);
            this.flyoutPanelLegend.Controls.Add(this.labelBlue2);
            this.flyoutPanelLegend.Controls.Add(this.labelPurple2);
            this.flyoutPanelLegend.Controls.Add(this.labelBlack2);
            this.flyoutPanelLegend.Controls.Add(this.pictureGray2);
            this.flyoutPanelLegend.Controls.Add(this.pictureYellow2);
            this.flyoutPanelLegend.Controls.Add(this.pictureRed2);
            this.flyoutPanelLegend.Controls.Add(this.pictureGreen2);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlue2);
            this.flyoutPanelLegend.Controls.Add(this.picturePurple2);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlack2);
            this.flyoutPanelLegend.Controls.Add(this.edSendError2);
            this.flyoutPanelLegend.Controls.Add(this.labelGray3);
            this.flyoutPanelLegend.Controls.Add(this.labelYellow3);
            this.flyoutPanelLegend.Controls.Add(this.labelRed3);
            this.flyoutPanelLegend.Controls.Add(this.labelGreen3);
            this.flyoutPanelLegend.Controls.Add(this.labelBlue3);
            this.flyoutPanelLegend.Controls.Add(this.labelPurple3);
            this.flyoutPanelLegend.Controls.Add(this.labelBlack3);
            this.flyoutPanelLegend.Controls.Add(this.pictureGray3);
            this.flyoutPanelLegend.Controls.Add(this.pictureYellow3);
            this.flyoutPanelLegend.Controls.Add(this.pictureRed3);
            this.flyoutPanelLegend.Controls.Add(this.pictureGreen3);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlue3);
            this.flyoutPanelLegend.Controls.Add(this.picturePurple3);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlack3);
            this.flyoutPanelLegend.Controls.Add(this.edSendError3);
            this.flyoutPanelLegend.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flyoutPanelLegend.FlyoutPanel = this.flyoutLegend;
            this.flyoutPanelLegend.Location = new System.Drawing.Point(0, 0);
            this.flyoutPanelLegend.Name = "flyoutPanelLegend";
            this.flyoutPanelLegend.Size = new System.Drawing.Size(420, 470);
            this.flyoutPanelLegend.TabIndex = 0;
            // 
            // labelControl1
            // 
            this.labelControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 13F, System.Drawing.FontStyle.Bold);
            this.labelControl1.Appearance.Options.UseFont = true;
            this.labelControl1.Appearance.Options.UseTextOptions = true;
            this.labelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            this.labelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.labelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelControl1.Location = new System.Drawing.Point(2, 2);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(416, 25);
            this.labelControl1.TabIndex = 0;
            this.labelControl1.Text = "Legenda";
            // 
            // labelFlag1
            // 
            this.labelFlag1.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic));
            this.labelFlag1.Appearance.Options.UseFont = true;
            this.labelFlag1.Location = new System.Drawing.Point(11, 29);
            this.labelFlag1.Name = "labelFlag1";
            this.labelFlag1.Size = new System.Drawing.Size(120, 13);
            this.labelFlag1.TabIndex = 1;
            this.labelFlag1.Text = "Stato";
            // 
            // pictureGray
            // 
            this.pictureGray.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGray.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGray.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGray.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGray.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGray.Properties.ReadOnly = true;
            this.pictureGray.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGray.Location = new System.Drawing.Point(11, 49);
            this.pictureGray.MenuManager = this.ribbon;
            this.pictureGray.Name = "pictureGray";
            this.pictureGray.Size = new System.Drawing.Size(22, 22);
            this.pictureGray.TabIndex = 2;
            // 
            // labelGray
            // 
            this.labelGray.Location = new System.Drawing.Point(39, 53);
            this.labelGray.Name = "labelGray";
            this.labelGray.Size = new System.Drawing.Size(150, 13);
            this.labelGray.TabIndex = 3;
            this.labelGray.Text = "Grigio";
            // 
            // pictureYellow
            // 
            this.pictureYellow.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureYellow.Margin = new System.Windows.Forms.Padding(0);
            this.pictureYellow.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureYellow.Properties.Appearance.Options.UseBackColor = true;
            this.pictureYellow.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureYellow.Properties.ReadOnly = true;
            this.pictureYellow.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureYellow.Location = new System.Drawing.Point(11, 80);
            this.pictureYellow.MenuManager = this.ribbon;
            this.pictureYellow.Name = "pictureYellow";
            this.pictureYellow.Size = new System.Drawing.Size(22, 22);
            this.pictureYellow.TabIndex = 4;
            // 
            // labelYellow
            // 
            this.labelYellow.Location = new System.Drawing.Point(39, 84);
            this.labelYellow.Name = "labelYellow";
            this.labelYellow.Size = new System.Drawing.Size(150, 13);
            this.labelYellow.TabIndex = 5;
            this.labelYellow.Text = "Giallo";
            // 
            // pictureRed
            // 
            this.pictureRed.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureRed.Margin = new System.Windows.Forms.Padding(0);
            this.pictureRed.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureRed.Properties.Appearance.Options.UseBackColor = true;
            this.pictureRed.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureRed.Properties.ReadOnly = true;
            this.pictureRed.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureRed.Location = new System.Drawing.Point(11, 111);
            this.pictureRed.MenuManager = this.ribbon;
            this.pictureRed.Name = "pictureRed";
            this.pictureRed.Size = new System.Drawing.Size(22, 22);
            this.pictureRed.TabIndex = 6;
            // 
            // labelRed
            // 
            this.labelRed.Location = new System.Drawing.Point(39, 115);
            this.labelRed.Name = "labelRed";
            this.labelRed.Size = new System.Drawing.Size(150, 13);
            this.labelRed.TabIndex = 7;
            this.labelRed.Text = "Rosso";
            // 
            // pictureGreen
            // 
            this.pictureGreen.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGreen.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGreen.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGreen.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGreen.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGreen.Properties.ReadOnly = true;
            this.pictureGreen.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGreen.Location = new System.Drawing.Point(11, 142);
            this.pictureGreen.MenuManager = this.ribbon;
            this.pictureGreen.Name = "pictureGreen";
            this.pictureGreen.Size = new System.Drawing.Size(22, 22);
            this.pictureGreen.TabIndex = 8;
            // 
            // labelGreen
            // 
            this.labelGreen.Location = new System.Drawing.Point(39, 146);
            this.labelGreen.Name = "labelGreen";
            this.labelGreen.Size = new System.Drawing.Size(150, 13);
            this.labelGreen.TabIndex = 9;
            this.labelGreen.Text = "Verde";
            // 
            // pictureBlue
            // 
            this.pictureBlue.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlue.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlue.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlue.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlue.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlue.Properties.ReadOnly = true;
            this.pictureBlue.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlue.Location = new System.Drawing.Point(210, 49);
            this.pictureBlue.MenuManager = this.ribbon;
            this.pictureBlue.Name = "pictureBlue";
            this.pictureBlue.Size = new System.Drawing.Size(22, 22);
            this.pictureBlue.TabIndex = 10;
            // 
            // labelBlue
            // 
            this.labelBlue.Location = new System.Drawing.Point(238, 53);
            this.labelBlue.Name = "labelBlue";
            this.labelBlue.Size = new System.Drawing.Size(150, 13);
            this.labelBlue.TabIndex = 11;
            this.labelBlue.Text = "Blu";
            // 
            // picturePurple
            // 
            this.picturePurple.Cursor = System.Windows.Forms.Cursors.Default;
            this.picturePurple.Margin = new System.Windows.Forms.Padding(0);
            this.picturePurple.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.picturePurple.Properties.Appearance.Options.UseBackColor = true;
            this.picturePurple.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.picturePurple.Properties.ReadOnly = true;
            this.picturePurple.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.picturePurple.Location = new System.Drawing.Point(210, 80);
            this.picturePurple.MenuManager = this.ribbon;
            this.picturePurple.Name = "picturePurple";
            this.picturePurple.Size = new System.Drawing.Size(22, 22);
            this.picturePurple.TabIndex = 12;
            // 
            // labelPurple
            // 
            this.labelPurple.Location = new System.Drawing.Point(238, 84);
            this.labelPurple.Name = "labelPurple";
            this.labelPurple.Size = new System.Drawing.Size(150, 13);
            this.labelPurple.TabIndex = 13;
            this.labelPurple.Text = "Viola";
            // 
            // pictureBlack
            // 
            this.pictureBlack.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlack.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlack.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlack.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlack.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlack.Properties.ReadOnly = true;
            this.pictureBlack.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlack.Location = new System.Drawing.Point(210, 111);
            this.pictureBlack.MenuManager = this.ribbon;
            this.pictureBlack.Name = "pictureBlack";
            this.pictureBlack.Size = new System.Drawing.Size(22, 22);
            this.pictureBlack.TabIndex = 14;
            // 
            // labelBlack
            // 
            this.labelBlack.Location = new System.Drawing.Point(238, 115);
            this.labelBlack.Name = "labelBlack";
            this.labelBlack.Size = new System.Drawing.Size(150, 13);
            this.labelBlack.TabIndex = 15;
            this.labelBlack.Text = "Nero";
            // 
            // edSendError
            // 
            this.edSendError.EditValue = "Errore in fase di invio";
            this.edSendError.Properties.Appearance.BackColor = System.Drawing.Color.OrangeRed;
            this.edSendError.Properties.Appearance.Options.UseBackColor = true;
            this.edSendError.Properties.ReadOnly = true;
            this.edSendError.Location = new System.Drawing.Point(210, 142);
            this.edSendError.MenuManager = this.ribbon;
            this.edSendError.Name = "edSendError";
            this.edSendError.Size = new System.Drawing.Size(135, 20);
            this.edSendError.TabIndex = 16;
            // 
            // labelFlag2
            // 
            this.labelFlag2.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic));
            this.labelFlag2.Appearance.Options.UseFont = true;
            this.labelFlag2.Location = new System.Drawing.Point(11, 179);
            this.labelFlag2.Name = "labelFlag2";
            this.labelFlag2.Size = new System.Drawing.Size(120, 13);
            this.labelFlag2.TabIndex = 17;
            this.labelFlag2.Text = "Stato";
            // 
            // pictureGray2
            // 
            this.pictureGray2.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGray2.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGray2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGray2.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGray2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGray2.Properties.ReadOnly = true;
            this.pictureGray2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGray2.Location = new System.Drawing.Point(11, 199);
            this.pictureGray2.MenuManager = this.ribbon;
            this.pictureGray2.Name = "pictureGray2";
            this.pictureGray2.Size = new System.Drawing.Size(22, 22);
            this.pictureGray2.TabIndex = 18;
            // 
            // labelGray2
            // 
            this.labelGray2.Location = new System.Drawing.Point(39, 203);
            this.labelGray2.Name = "labelGray2";
            this.labelGray2.Size = new System.Drawing.Size(150, 13);
            this.labelGray2.TabIndex = 19;
            this.labelGray2.Text = "Grigio";
            // 
            // pictureYellow2
            // 
            this.pictureYellow2.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureYellow2.Margin = new System.Windows.Forms.Padding(0);
            this.pictureYellow2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureYellow2.Properties.Appearance.Options.UseBackColor = true;
            this.pictureYellow2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureYellow2.Properties.ReadOnly = true;
            this.pictureYellow2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureYellow2.Location = new System.Drawing.Point(11, 230);
            this.pictureYellow2.MenuManager = this.ribbon;
            this.pictureYellow2.Name = "pictureYellow2";
            this.pictureYellow2.Size = new System.Drawing.Size(22, 22);
            this.pictureYellow2.TabIndex = 20;
            // 
            // labelYellow2
            // 
            this.labelYellow2.Location = new System.Drawing.Point(39, 234);
            this.labelYellow2.Name = "labelYellow2";
            this.labelYellow2.Size = new System.Drawing.Size(150, 13);
            this.labelYellow2.TabIndex = 21;
            this.labelYellow2.Text = "Giallo";
            // 
            // pictureRed2
            // 
            this.pictureRed2.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureRed2.Margin = new System.Windows.Forms.Padding(0);
            this.pictureRed2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureRed2.Properties.Appearance.Options.UseBackColor = true;
            this.pictureRed2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureRed2.Properties.ReadOnly = true;
            this.pictureRed2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureRed2.Location = new System.Drawing.Point(11, 261);
            this.pictureRed2.MenuManager = this.ribbon;
            this.pictureRed2.Name = "pictureRed2";
            this.pictureRed2.Size = new System.Drawing.Size(22, 22);
            this.pictureRed2.TabIndex = 22;
            // 
            // labelRed2
            // 
            this.labelRed2.Location = new System.Drawing.Point(39, 265);
            this.labelRed2.Name = "labelRed2";
            this.labelRed2.Size = new System.Drawing.Size(150, 13);
            this.labelRed2.TabIndex = 23;
            this.labelRed2.Text = "Rosso";
            // 
            // pictureGreen2
            // 
            this.pictureGreen2.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGreen2.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGreen2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGreen2.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGreen2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGreen2.Properties.ReadOnly = true;
            this.pictureGreen2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGreen2.Location = new System.Drawing.Point(11, 292);
            this.pictureGreen2.MenuManager = this.ribbon;
            this.pictureGreen2.Name = "pictureGreen2";
            this.pictureGreen2.Size = new System.Drawing.Size(22, 22);
            this.pictureGreen2.TabIndex = 24;
            // 
            // labelGreen2
            // 
            this.labelGreen2.Location = new System.Drawing.Point(39, 296);
            this.labelGreen2.Name = "labelGreen2";
            this.labelGreen2.Size = new System.Drawing.Size(150, 13);
            this.labelGreen2.TabIndex = 25;
            this.labelGreen2.Text = "Verde";
            // 
            // pictureBlue2
            // 
            this.pictureBlue2.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlue2.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlue2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlue2.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlue2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlue2.Properties.ReadOnly = true;
            this.pictureBlue2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlue2.Location = new System.Drawing.Point(210, 199);
            this.pictureBlue2.MenuManager = this.ribbon;
            this.pictureBlue2.Name = "pictureBlue2";
            this.pictureBlue2.Size = new System.Drawing.Size(22, 22);
            this.pictureBlue2.TabIndex = 26;
            // 
            // labelBlue2
            // 
            this.labelBlue2.Location = new System.Drawing.Point(238, 203);
            this.labelBlue2.Name = "labelBlue2";
            this.labelBlue2.Size = new System.Drawing.Size(150, 13);
            this.labelBlue2.TabIndex = 27;
            this.labelBlue2.Text = "Blu";
            // 
            // picturePurple2
            // 
            this.picturePurple2.Cursor = System.Windows.Forms.Cursors.Default;
            this.picturePurple2.Margin = new System.Windows.Forms.Padding(0);
            this.picturePurple2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.picturePurple2.Properties.Appearance.Options.UseBackColor = true;
            this.picturePurple2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.picturePurple2.Properties.ReadOnly = true;
            this.picturePurple2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.picturePurple2.Location = new System.Drawing.Point(210, 230);
            this.picturePurple2.MenuManager = this.ribbon;
            this.picturePurple2.Name = "picturePurple2";
            this.picturePurple2.Size = new System.Drawing.Size(22, 22);
            this.picturePurple2.TabIndex = 28;
            // 
            // labelPurple2
            // 
            this.labelPurple2.Location = new System.Drawing.Point(238, 234);
            this.labelPurple2.Name = "labelPurple2";
            this.labelPurple2.Size = new System.Drawing.Size(150, 13);
            this.labelPurple2.TabIndex = 29;
            this.labelPurple2.Text = "Viola";
            // 
            // pictureBlack2
            // 
            this.pictureBlack2.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlack2.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlack2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlack2.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlack2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlack2.Properties.ReadOnly = true;
            this.pictureBlack2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlack2.Location = new System.Drawing.Point(210, 261);
            this.pictureBlack2.MenuManager = this.ribbon;
            this.pictureBlack2.Name = "pictureBlack2";
            this.pictureBlack2.Size = new System.Drawing.Size(22, 22);
            this.pictureBlack2.TabIndex = 30;
            // 
            // labelBlack2
            // 
            this.labelBlack2.Location = new System.Drawing.Point(238, 265);
            this.labelBlack2.Name = "labelBlack2";
            this.labelBlack2.Size = new System.Drawing.Size(150, 13);
            this.labelBlack2.TabIndex = 31;
            this.labelBlack2.Text = "Nero";
            // 
            // edSendError2
            // 
            this.edSendError2.EditValue = "Errore in fase di invio";
            this.edSendError2.Properties.Appearance.BackColor = System.Drawing.Color.OrangeRed;
            this.edSendError2.Properties.Appearance.Options.UseBackColor = true;
            this.edSendError2.Properties.ReadOnly = true;
            this.edSendError2.Location = new System.Drawing.Point(210, 292);
            this.edSendError2.MenuManager = this.ribbon;
            this.edSendError2.Name = "edSendError2";
            this.edSendError2.Size = new System.Drawing.Size(135, 20);
            this.edSendError2.TabIndex = 32;
            // 
            // labelFlag3
            // 
            this.labelFlag3.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic));
            this.labelFlag3.Appearance.Options.UseFont = true;
            this.labelFlag3.Location = new System.Drawing.Point(11, 329);
            this.labelFlag3.Name = "labelFlag3";
            this.labelFlag3.Size = new System.Drawing.Size(120, 13);
            this.labelFlag3.TabIndex = 33;
            this.labelFlag3.Text = "Stato";
            // 
            // pictureGray3
            // 
            this.pictureGray3.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGray3.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGray3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGray3.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGray3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGray3.Properties.ReadOnly = true;
            this.pictureGray3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGray3.Location = new System.Drawing.Point(11, 349);
            this.pictureGray3.MenuManager = this.ribbon;
            this.pictureGray3.Name = "pictureGray3";
            this.pictureGray3.Size = new System.Drawing.Size(22, 22);
            this.pictureGray3.TabIndex = 34;
            // 
            // labelGray3
            // 
            this.labelGray3.Location = new System.Drawing.Point(39, 353);
            this.labelGray3.Name = "labelGray3";
            this.labelGray3.Size = new System.Drawing.Size(150, 13);
            this.labelGray3.TabIndex = 35;
            this.labelGray3.Text = "Grigio";
            // 
            // pictureYellow3
            // 
            this.pictureYellow3.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureYellow3.Margin = new System.Windows.Forms.Padding(0);
            this.pictureYellow3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureYellow3.Properties.Appearance.Options.UseBackColor = true;
            this.pictureYellow3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureYellow3.Properties.ReadOnly = true;
            this.pictureYellow3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureYellow3.Location = new System.Drawing.Point(11, 380);
            this.pictureYellow3.MenuManager = this.ribbon;
            this.pictureYellow3.Name = "pictureYellow3";
            this.pictureYellow3.Size = new System.Drawing.Size(22, 22);
            this.pictureYellow3.TabIndex = 36;
            // 
            // labelYellow3
            // 
            this.labelYellow3.Location = new System.Drawing.Point(39, 384);
            this.labelYellow3.Name = "labelYellow3";
            this.labelYellow3.Size = new System.Drawing.Size(150, 13);
            this.labelYellow3.TabIndex = 37;
            this.labelYellow3.Text = "Giallo";
            // 
            // pictureRed3
            // 
            this.pictureRed3.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureRed3.Margin = new System.Windows.Forms.Padding(0);
            this.pictureRed3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureRed3.Properties.Appearance.Options.UseBackColor = true;
            this.pictureRed3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureRed3.Properties.ReadOnly = true;
            this.pictureRed3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureRed3.Location = new System.Drawing.Point(11, 411);
            this.pictureRed3.MenuManager = this.ribbon;
            this.pictureRed3.Name = "pictureRed3";
            this.pictureRed3.Size = new System.Drawing.Size(22, 22);
            this.pictureRed3.TabIndex = 38;
            // 
            // labelRed3
            // 
            this.labelRed3.Location = new System.Drawing.Point(39, 415);
            this.labelRed3.Name = "labelRed3";
            this.labelRed3.Size = new System.Drawing.Size(150, 13);
            this.labelRed3.TabIndex = 39;
            this.labelRed3.Text = "Rosso";
            // 
            // pictureGreen3
            // 
            this.pictureGreen3.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGreen3.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGreen3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGreen3.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGreen3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGreen3.Properties.ReadOnly = true;
            this.pictureGreen3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGreen3.Location = new System.Drawing.Point(11, 442);
            this.pictureGreen3.MenuManager = this.ribbon;
            this.pictureGreen3.Name = "pictureGreen3";
            this.pictureGreen3.Size = new System.Drawing.Size(22, 22);
            this.pictureGreen3.TabIndex = 40;
            // 
            // labelGreen3
            // 
            this.labelGreen3.Location = new System.Drawing.Point(39, 446);
            this.labelGreen3.Name = "labelGreen3";
            this.labelGreen3.Size = new System.Drawing.Size(150, 13);
            this.labelGreen3.TabIndex = 41;
            this.labelGreen3.Text = "Verde";
            // 
            // pictureBlue3
            // 
            this.pictureBlue3.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlue3.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlue3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlue3.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlue3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlue3.Properties.ReadOnly = true;
            this.pictureBlue3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlue3.Location = new System.Drawing.Point(210, 349);
            this.pictureBlue3.MenuManager = this.ribbon;
            this.pictureBlue3.Name = "pictureBlue3";
            this.pictureBlue3.Size = new System.Drawing.Size(22, 22);
            this.pictureBlue3.TabIndex = 42;
            // 
            // labelBlue3
            // 
            this.labelBlue3.Location = new System.Drawing.Point(238, 353);
            this.labelBlue3.Name = "labelBlue3";
            this.labelBlue3.Size = new System.Drawing.Size(150, 13);
            this.labelBlue3.TabIndex = 43;
            this.labelBlue3.Text = "Blu";
            // 
            // picturePurple3
            // 
            this.picturePurple3.Cursor = System.Windows.Forms.Cursors.Default;
            this.picturePurple3.Margin = new System.Windows.Forms.Padding(0);
            this.picturePurple3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.picturePurple3.Properties.Appearance.Options.UseBackColor = true;
            this.picturePurple3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.picturePurple3.Properties.ReadOnly = true;
            this.picturePurple3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.picturePurple3.Location = new System.Drawing.Point(210, 380);
            this.picturePurple3.MenuManager = this.ribbon;
            this.picturePurple3.Name = "picturePurple3";
            this.picturePurple3.Size = new System.Drawing.Size(22, 22);
            this.picturePurple3.TabIndex = 44;
            // 
            // labelPurple3
            // 
            this.labelPurple3.Location = new System.Drawing.Point(238, 384);
            this.labelPurple3.Name = "labelPurple3";
            this.labelPurple3.Size = new System.Drawing.Size(150, 13);
            this.labelPurple3.TabIndex = 45;
            this.labelPurple3.Text = "Viola";
            // 
            // pictureBlack3
            // 
            this.pictureBlack3.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlack3.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlack3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlack3.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlack3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlack3.Properties.ReadOnly = true;
            this.pictureBlack3.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlack3.Location = new System.Drawing.Point(210, 411);
            this.pictureBlack3.MenuManager = this.ribbon;
            this.pictureBlack3.Name = "pictureBlack3";
            this.pictureBlack3.Size = new System.Drawing.Size(22, 22);
            this.pictureBlack3.TabIndex = 46;
            // 
            // labelBlack3
            // 
            this.labelBlack3.Location = new System.Drawing.Point(238, 415);
            this.labelBlack3.Name = "labelBlack3";
            this.labelBlack3.Size = new System.Drawing.Size(150, 13);
            this.labelBlack3.TabIndex = 47;
            this.labelBlack3.Text = "Nero";
            // 
            // edSendError3
            // 
            this.edSendError3.EditValue = "Errore in fase di invio";
            this.edSendError3.Properties.Appearance.BackColor = System.Drawing.Color.OrangeRed;
            this.edSendError3.Properties.Appearance.Options.UseBackColor = true;
            this.edSendError3.Properties.ReadOnly = true;
            this.edSendError3.Location = new System.Drawing.Point(210, 442);
            this.edSendError3.MenuManager = this.ribbon;
            this.edSendError3.Name = "edSendError3";
            this.edSendError3.Size = new System.Drawing.Size(135, 20);
            this.edSendError3.TabIndex = 48;
            // 
            // pictureBlueX
            // 
            this.pictureBlueX.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlueX.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlueX.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlueX.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlueX.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlueX.Properties.ReadOnly = true;
            this.pictureBlueX.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlueX.Location = new System.Drawing.Point(330, 49);
            this.pictureBlueX.MenuManager = this.ribbon;
            this.pictureBlueX.Name = "pictureBlueX";
            this.pictureBlueX.Size = new System.Drawing.Size(22, 22);
            this.pictureBlueX.TabIndex = 49;
            // 
            // labelBlueX
            // 
            this.labelBlueX.Location = new System.Drawing.Point(358, 53);
            this.labelBlueX.Name = "labelBlueX";
            this.labelBlueX.Size = new System.Drawing.Size(60, 13);
            this.labelBlueX.TabIndex = 50;
            this.labelBlueX.Text = "Blu";
            // 
            // picturePurpleGreen2
            // 
            this.picturePurpleGreen2.Cursor = System.Windows.Forms.Cursors.Default;
            this.picturePurpleGreen2.Margin = new System.Windows.Forms.Padding(0);
            this.picturePurpleGreen2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.picturePurpleGreen2.Properties.Appearance.Options.UseBackColor = true;
            this.picturePurpleGreen2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.picturePurpleGreen2.Properties.ReadOnly = true;
            this.picturePurpleGreen2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.picturePurpleGreen2.Location = new System.Drawing.Point(330, 199);
            this.picturePurpleGreen2.MenuManager = this.ribbon;
            this.picturePurpleGreen2.Name = "picturePurpleGreen2";
            this.picturePurpleGreen2.Size = new System.Drawing.Size(22, 22);
            this.picturePurpleGreen2.TabIndex = 51;
            // 
            // labelPurpleGreen2
            // 
            this.labelPurpleGreen2.Location = new System.Drawing.Point(358, 203);
            this.labelPurpleGreen2.Name = "labelPurpleGreen2";
            this.labelPurpleGreen2.Size = new System.Drawing.Size(60, 13);
            this.labelPurpleGreen2.TabIndex = 52;
            this.labelPurpleGreen2.Text = "Viola";
            // 
            // tabControlMain
            // 
            this.tabControlMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlMain.Location = new System.Drawing.Point(0, 0);
            this.tabControlMain.Name = "tabControlMain";
            this.tabControlMain.Size = new System.Drawing.Size(1280, 616);
            this.tabControlMain.TabIndex = 0;
            this.tabControlMain.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xTabFirmaFatt,
            this.xTabInviaFatt,
            this.xtraTabFattInviareB2G,
            this.xtraTabNotifiche,
            this.xtraTabFattRicevute,
            this.xtraTabPageDashBoardSummary,
            this.xtraTabOrdNSO,
            this.xtraTabAutoFatture});
            this.tabControlMain.SelectedTabPage = this.xTabFirmaFatt;
            this.tabControlMain.SelectedPageChanged += new DevExpress.XtraTab.TabPageChangedEventHandler(this.tabControlMain_SelectedPageChanged);
            // 
            // xTabFirmaFatt
            // 
            this.xTabFirmaFatt.Controls.Add(this.treeListFirmaFatt);
            this.xTabFirmaFatt.Name = "xTabFirmaFatt";
            this.xTabFirmaFatt.Size = new System.Drawing.Size(1278, 590);
            this.xTabFirmaFatt.Text = "Firma e validazione";
            // 
            // xTabInviaFatt
            // 
            this.xTabInviaFatt.Controls.Add(this.treeListInvioFE);
            this.xTabInviaFatt.Name = "xTabInviaFatt";
            this.xTabInviaFatt.Size = new System.Drawing.Size(1278, 590);
            this.xTabInviaFatt.Text = "Fatture B2B da inviare";
            // 
            // xtraTabFattInviareB2G
            // 
            this.xtraTabFattInviareB2G.Controls.Add(this.treeListFattInvioPA);
            this.xtraTabFattInviareB2G.Name = "xtraTabFattInviareB2G";
            this.xtraTabFattInviareB2G.Size = new System.Drawing.Size(1278, 590);
            this.xtraTabFattInviareB2G.Text = "Fatture PA da inviare";
            // 
            // xtraTabNotifiche
            // 
            this.xtraTabNotifiche.Controls.Add(this.treeListNotifiche);
            this.xtraTabNotifiche.Name = "xtraTabNotifiche";
            this.xtraTabNotifiche.Size = new System.Drawing.Size(1278, 590);
            this.xtraTabNotifiche.Text = "Notifiche SdI";
            // 
            // xtraTabFattRicevute
            // 
            this.xtraTabFattRicevute.Controls.Add(this.treeListFattRicevute);
            this.xtraTabFattRicevute.Name = "xtraTabFattRicevute";
            this.xtraTabFattRicevute.Size = new System.Drawing.Size(1278, 590);
            this.xtraTabFattRicevute.Text = "Fatture ricevute";
            // 
            // xtraTabPageDashBoardSummary
            // 
            this.xtraTabPageDashBoardSummary.Controls.Add(this.layoutControl1);
            this.xtraTabPageDashBoardSummary.Name = "xtraTabPageDashBoardSummary";
            this.xtraTabPageDashBoardSummary.Size = new System.Drawing.Size(1278, 590);
            this.xtraTabPageDashBoardSummary.Text = "Riepilogo";
            // 
            // xtraTabOrdNSO
            // 
            this.xtraTabOrdNSO.Controls.Add(this.treeListOrdNSO);
            this.xtraTabOrdNSO.Name = "xtraTabOrdNSO";
            this.xtraTabOrdNSO.Size = new System.Drawing.Size(1278, 590);
            this.xtraTabOrdNSO.Text = "Ordini NSO";
            // 
            // xtraTabAutoFatture
            // 
            this.xtraTabAutoFatture.Controls.Add(this.treeListAutoFatture);
            this.xtraTabAutoFatture.Name = "xtraTabAutoFatture";
            this.xtraTabAutoFatture.Size = new System.Drawing.Size(1278, 590);
            this.xtraTabAutoFatture.Text = "Autofatture da inviare";
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.layoutControl2);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Size = new System.Drawing.Size(1278, 590);
            this.layoutControl1.TabIndex = 0;
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.layoutControl4);
            this.layoutControl2.Controls.Add(this.layoutControl3);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl2.Location = new System.Drawing.Point(0, 0);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.Size = new System.Drawing.Size(1278, 590);
            this.layoutControl2.TabIndex = 0;
            // 
            // layoutControl3
            // 
            this.layoutControl3.Controls.Add(this.panelControl4);
            this.layoutControl3.Controls.Add(this.panelControl2);
            this.layoutControl3.Dock = System.Windows.Forms.DockStyle.Top;
            this.layoutControl3.Location = new System.Drawing.Point(0, 0);
            this.layoutControl3.Name = "layoutControl3";
            this.layoutControl3.Size = new System.Drawing.Size(1278, 295);
            this.layoutControl3.TabIndex = 0;
            // 
            // layoutControl4
            // 
            this.layoutControl4.Controls.Add(this.panelControl3);
            this.layoutControl4.Controls.Add(this.panelControl5);
            this.layoutControl4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl4.Location = new System.Drawing.Point(0, 0);
            this.layoutControl4.Name = "layoutControl4";
            this.layoutControl4.Size = new System.Drawing.Size(1278, 295);
            this.layoutControl4.TabIndex = 0;
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.chartControlFE1);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelControl2.Location = new System.Drawing.Point(0, 0);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(639, 295);
            this.panelControl2.TabIndex = 0;
            // 
            // panelControl4
            // 
            this.panelControl4.Controls.Add(this.chartControlFE2);
            this.panelControl4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl4.Location = new System.Drawing.Point(0, 0);
            this.panelControl4.Name = "panelControl4";
            this.panelControl4.Size = new System.Drawing.Size(639, 295);
            this.panelControl4.TabIndex = 0;
            // 
            // panelControl5
            // 
            this.panelControl5.Controls.Add(this.chartControlFR1);
            this.panelControl5.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelControl5.Location = new System.Drawing.Point(0, 0);
            this.panelControl5.Name = "panelControl5";
            this.panelControl5.Size = new System.Drawing.Size(639, 295);
            this.panelControl5.TabIndex = 0;
            // 
            // panelControl3
            // 
            this.panelControl3.Controls.Add(this.chartControlFR2);
            this.panelControl3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl3.Location = new System.Drawing.Point(0, 0);
            this.panelControl3.Name = "panelControl3";
            this.panelControl3.Size = new System.Drawing.Size(639, 295);
            this.panelControl3.TabIndex = 0;
            // 
            // chartControlFE1
            // 
            series1.Name = "Documenti emessi";
            series1.View = nestedDoughnutSeriesView1;
            this.chartControlFE1.Series.Add(series1);
            series2.Name = "Fatture";
            series2.View = nestedDoughnutSeriesView2;
            this.chartControlFE1.Series.Add(series2);
            series3.Name = "Fatture PA";
            series3.View = nestedDoughnutSeriesView3;
            this.chartControlFE1.Series.Add(series3);
            this.chartControlFE1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chartControlFE1.Location = new System.Drawing.Point(0, 0);
            this.chartControlFE1.Name = "chartControlFE1";
            this.chartControlFE1.Size = new System.Drawing.Size(637, 293);
            this.chartControlFE1.TabIndex = 0;
            this.chartControlFE1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.chartControlFE1_MouseClick);
            // 
            // chartControlFE2
            // 
            series4.Name = "Stato documenti emessi";
            this.chartControlFE2.Series.Add(series4);
            this.chartControlFE2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chartControlFE2.Location = new System.Drawing.Point(0, 0);
            this.chartControlFE2.Name = "chartControlFE2";
            this.chartControlFE2.Size = new System.Drawing.Size(637, 293);
            this.chartControlFE2.TabIndex = 0;
            this.chartControlFE2.MouseClick += new System.Windows.Forms.MouseEventHandler(this.chartControlFE1_MouseClick);
            this.chartControlFE2.CustomPaint += new DevExpress.XtraCharts.CustomPaintEventHandler(this.chartControlFE2_CustomPaint);
            // 
            // chartControlFR1
            // 
            series5.Name = "Fatture ricevute";
            series5.View = nestedDoughnutSeriesView4;
            this.chartControlFR1.Series.Add(series5);
            series6.Name = "Dettaglio";
            series6.View = nestedDoughnutSeriesView5;
            this.chartControlFR1.Series.Add(series6);
            this.chartControlFR1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chartControlFR1.Location = new System.Drawing.Point(0, 0);
            this.chartControlFR1.Name = "chartControlFR1";
            this.chartControlFR1.Size = new System.Drawing.Size(637, 293);
            this.chartControlFR1.TabIndex = 0;
            this.chartControlFR1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.chartControlFE1_MouseClick);
            // 
            // chartControlFR2
            // 
            series7.Name = "Stato fatture ricevute";
            this.chartControlFR2.Series.Add(series7);
            this.chartControlFR2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chartControlFR2.Location = new System.Drawing.Point(0, 0);
            this.chartControlFR2.Name = "chartControlFR2";
            this.chartControlFR2.Size = new System.Drawing.Size(637, 293);
            this.chartControlFR2.TabIndex = 0;
            this.chartControlFR2.MouseClick += new System.Windows.Forms.MouseEventHandler(this.chartControlFE1_MouseClick);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(18, 18);
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // the status icons (index = status code, letters from 8 on): blank placeholders
            this.imageList1.Images.AddRange(new System.Drawing.Image[] {
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18),
            new System.Drawing.Bitmap(18, 18)});
            // 
            // imageNodeState
            // 
            this.imageNodeState.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageNodeState.ImageSize = new System.Drawing.Size(16, 16);
            this.imageNodeState.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // smtpServer
            // 
            this.smtpServer.Message = this.mailMessage;
            this.smtpServer.OnError += new SolraLix.SMTPServer.OnErrorEventHandler(this.smtpServer_OnError);
            this.smtpServer.OnSendComplete += new SolraLix.SMTPServer.OnSendCompleteEventHandler(this.smtpServer_OnSendComplete);
            this.smtpServer.OnSendError += new SolraLix.SMTPServer.OnSendErrorEventHandler(this.smtpServer_OnSendError);
            // 
            // imapServer
            // 
            this.imapServer.OnDownloadMessage += new SolraLix.IMAPServer.OnDownloadMessageEventHandler(this.imapServer_OnDownloadMessage);
            this.imapServer.OnDownloadComplete += new SolraLix.IMAPServer.OnDownloadCompleteEventHandler(this.imapServer_OnDownloadComplete);
            // 
            // imapServerNSO
            // 
            this.imapServerNSO.OnDownloadMessage += new SolraLix.IMAPServer.OnDownloadMessageEventHandler(this.imapServerNSO_OnDownloadMessage);
            this.imapServerNSO.OnDownloadComplete += new SolraLix.IMAPServer.OnDownloadCompleteEventHandler(this.imapServerNSO_OnDownloadComplete);
            // 
            // alertControl
            // 
            this.alertControl.BeforeFormShow += new DevExpress.XtraBars.Alerter.AlertFormEventHandler(this.alertControl_BeforeFormShow);
            // 
            // repositoryItemTreeListLookUpEdit1TreeList
            // 
            this.repositoryItemTreeListLookUpEdit1TreeList.Location = new System.Drawing.Point(0, 0);
            this.repositoryItemTreeListLookUpEdit1TreeList.Name = "repositoryItemTreeListLookUpEdit1TreeList";
            this.repositoryItemTreeListLookUpEdit1TreeList.OptionsView.ShowIndicator = false;
            this.repositoryItemTreeListLookUpEdit1TreeList.Size = new System.Drawing.Size(400, 200);
            this.repositoryItemTreeListLookUpEdit1TreeList.TabIndex = 0;
            // 
            // repositoryItemTreeListLookUpEdit2TreeList
            // 
            this.repositoryItemTreeListLookUpEdit2TreeList.Location = new System.Drawing.Point(0, 0);
            this.repositoryItemTreeListLookUpEdit2TreeList.Name = "repositoryItemTreeListLookUpEdit2TreeList";
            this.repositoryItemTreeListLookUpEdit2TreeList.OptionsView.ShowIndicator = false;
            this.repositoryItemTreeListLookUpEdit2TreeList.Size = new System.Drawing.Size(400, 200);
            this.repositoryItemTreeListLookUpEdit2TreeList.TabIndex = 0;
            // 
            // MainForm
            // 
            // the code sizes and places the flyouts and the legend in pixels, so the form is not scaled to its font
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(1280, 760);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.ribbonStatusBar);
            this.Controls.Add(this.ribbon);
            this.Name = "MainForm";
            this.Ribbon = this.ribbon;
            this.StatusBar = this.ribbonStatusBar;
            this.Text = "Fattura Elettronica Pro";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.Shown += new System.EventHandler(this.MainForm_Shown);
            this.Resize += new System.EventHandler(this.MainForm_Resize);
            ((System.ComponentModel.ISupportInitialize)(this.ribbon)).EndInit();
            this.ribbon.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelCfgPEC)).EndInit();
            this.panelCfgPEC.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelControl1)).EndInit();
            this.flyoutPanelControl1.ResumeLayout(false);
            this.flyoutPanelControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemImageComboBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit1TreeList)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelInfo)).EndInit();
            this.flyoutPanelInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyPanelInfo)).EndInit();
            this.flyPanelInfo.ResumeLayout(false);
            this.flyPanelInfo.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControlEmail)).EndInit();
            this.tabControlEmail.ResumeLayout(false);
            this.tabMailDitta.ResumeLayout(false);
            this.tabMailDitta.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer1)).EndInit();
            this.groupControlMailServer1.ResumeLayout(false);
            this.groupControlMailServer1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImap1.Properties)).EndInit();
            this.tabMailDedicata.ResumeLayout(false);
            this.tabMailDedicata.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edMailPwd2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMailUser2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailServer2)).EndInit();
            this.groupControlMailServer2.ResumeLayout(false);
            this.groupControlMailServer2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtpPort2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSmtp2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImapPort2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edImap2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlMailSDI)).EndInit();
            this.groupControlMailSDI.ResumeLayout(false);
            this.groupControlMailSDI.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPec1Invio.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSDIPecStd.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDelMsgSrv2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControlMain)).EndInit();
            this.tabControlMain.ResumeLayout(false);
            this.xTabFirmaFatt.ResumeLayout(false);
            this.xTabFirmaFatt.PerformLayout();
            this.xTabInviaFatt.ResumeLayout(false);
            this.xTabInviaFatt.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListFirmaFatt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemBreadCrumbEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTreeListLookUpEdit2TreeList)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repCbStatus)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edMaxNumRecord)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelShowAttachs)).EndInit();
            this.flyoutPanelShowAttachs.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelShowAttach)).EndInit();
            this.flyoutPanelShowAttach.ResumeLayout(false);
            this.flyoutPanelShowAttach.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutSettings)).EndInit();
            this.flyoutSettings.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelControl2)).EndInit();
            this.flyoutPanelControl2.ResumeLayout(false);
            this.flyoutPanelControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemZoomTrackBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbRegIva)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.treeListInvioFE)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit10)).EndInit();
            this.xtraTabNotifiche.ResumeLayout(false);
            this.xtraTabNotifiche.PerformLayout();
            this.xtraTabFattRicevute.ResumeLayout(false);
            this.xtraTabFattRicevute.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListFattRicevute)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit11)).EndInit();
            this.xtraTabFattInviareB2G.ResumeLayout(false);
            this.xtraTabFattInviareB2G.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListFattInvioPA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.treeListNotifiche)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit6.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit7.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit8.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit9.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutLegend)).EndInit();
            this.flyoutLegend.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelLegend)).EndInit();
            this.flyoutPanelLegend.ResumeLayout(false);
            this.flyoutPanelLegend.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray3.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurpleGreen2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemPictureEdit1)).EndInit();
            this.xtraTabPageDashBoardSummary.ResumeLayout(false);
            this.xtraTabPageDashBoardSummary.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit10.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit11.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).EndInit();
            this.layoutControl4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).EndInit();
            this.panelControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl5)).EndInit();
            this.panelControl5.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).EndInit();
            this.layoutControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl4)).EndInit();
            this.panelControl4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemSPPUser)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbUseWinPdfReader.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbStyleSheetKind.Properties)).EndInit();
            this.xtraTabOrdNSO.ResumeLayout(false);
            this.xtraTabOrdNSO.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListOrdNSO)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbNoSaveLastFilter.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbEditChartYear)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlueX.Properties)).EndInit();
            this.xtraTabAutoFatture.ResumeLayout(false);
            this.xtraTabAutoFatture.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeListAutoFatture)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit14)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
