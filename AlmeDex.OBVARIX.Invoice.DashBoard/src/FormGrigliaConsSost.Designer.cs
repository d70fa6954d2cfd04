namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    partial class FormGrigliaConsSost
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormGrigliaConsSost));
            this.ribbon = new DevExpress.XtraBars.Ribbon.RibbonControl();
            this.btViewDocList = new DevExpress.XtraBars.BarButtonItem();
            this.btReinvia = new DevExpress.XtraBars.BarButtonItem();
            this.btAggiornaGriglia = new DevExpress.XtraBars.BarButtonItem();
            this.btApplyFilter = new DevExpress.XtraBars.BarButtonItem();
            this.btRemoveFilter = new DevExpress.XtraBars.BarButtonItem();
            this.barStaticItem2 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem3 = new DevExpress.XtraBars.BarStaticItem();
            this.barStaticItem1 = new DevExpress.XtraBars.BarStaticItem();
            this.dtpFromDate = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit4 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.barStaticItem4 = new DevExpress.XtraBars.BarStaticItem();
            this.dtpToDate = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemDateEdit5 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.btInfo = new DevExpress.XtraBars.BarButtonItem();
            this.btRiceviVH = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.btViewEsito = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.repositoryItemDateEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.repositoryItemDateEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.repositoryItemDateEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.ribbonStatusBar = new DevExpress.XtraBars.Ribbon.RibbonStatusBar();
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.tabPageRiepilogo = new DevExpress.XtraTab.XtraTabPage();
            this.flyoutLegend = new DevExpress.Utils.FlyoutPanel();
            this.flyoutPanelLegend = new DevExpress.Utils.FlyoutPanelControl();
            this.labelFlag1 = new DevExpress.XtraEditors.LabelControl();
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
            this.flyoutPanelInfo = new DevExpress.Utils.FlyoutPanel();
            this.flyPanelInfo = new DevExpress.Utils.FlyoutPanelControl();
            this.pictureEdit1 = new DevExpress.XtraEditors.PictureEdit();
            this.lApplVer = new DevExpress.XtraEditors.LabelControl();
            this.lApplName = new DevExpress.XtraEditors.LabelControl();
            this.tlSummaryData = new DevExpress.XtraTreeList.TreeList();
            this.cVoidRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cStatoRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cTipoReg = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cDataRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cDataInizSelezRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cDataFineSelezRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cIDRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cNumFattRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cNumNotifRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cNumTotRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.cNoteRiep = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.xtraTabPage2 = new DevExpress.XtraTab.XtraTabPage();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ribbon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.xtraTabControl1.SuspendLayout();
            this.tabPageRiepilogo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutLegend)).BeginInit();
            this.flyoutLegend.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelLegend)).BeginInit();
            this.flyoutPanelLegend.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelInfo)).BeginInit();
            this.flyoutPanelInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyPanelInfo)).BeginInit();
            this.flyPanelInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tlSummaryData)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbon
            // 
            this.ribbon.ExpandCollapseItem.Id = 0;
            this.ribbon.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ribbon.ExpandCollapseItem,
            this.btViewDocList,
            this.btReinvia,
            this.btAggiornaGriglia,
            this.btApplyFilter,
            this.btRemoveFilter,
            this.barStaticItem2,
            this.barStaticItem3,
            this.barStaticItem1,
            this.dtpFromDate,
            this.barStaticItem4,
            this.dtpToDate,
            this.btInfo,
            this.btRiceviVH,
            this.barButtonItem1,
            this.btViewEsito});
            this.ribbon.Location = new System.Drawing.Point(0, 0);
            this.ribbon.MaxItemId = 20;
            this.ribbon.Name = "ribbon";
            this.ribbon.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.ribbon.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemDateEdit1,
            this.repositoryItemDateEdit2,
            this.repositoryItemDateEdit3,
            this.repositoryItemDateEdit4,
            this.repositoryItemDateEdit5});
            this.ribbon.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.False;
            this.ribbon.ShowPageHeadersMode = DevExpress.XtraBars.Ribbon.ShowPageHeadersMode.Show;
            this.ribbon.ShowQatLocationSelector = false;
            this.ribbon.ShowToolbarCustomizeItem = false;
            this.ribbon.Size = new System.Drawing.Size(1117, 126);
            this.ribbon.StatusBar = this.ribbonStatusBar;
            this.ribbon.Toolbar.ShowCustomizeItem = false;
            // 
            // btViewDocList
            // 
            this.btViewDocList.Caption = "Visual. lista doc. inviati";
            this.btViewDocList.Id = 1;
            this.btViewDocList.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.view_details;
            this.btViewDocList.Name = "btViewDocList";
            this.btViewDocList.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btViewDocList.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btViewDocList_ItemClick);
            // 
            // btReinvia
            // 
            this.btReinvia.Caption = "Reinvia pacchetto";
            this.btReinvia.Id = 2;
            this.btReinvia.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.restart;
            this.btReinvia.Name = "btReinvia";
            this.btReinvia.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btReinvia.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btReinvia_ItemClick);
            // 
            // btAggiornaGriglia
            // 
            this.btAggiornaGriglia.Caption = "Aggiorna griglia";
            this.btAggiornaGriglia.Id = 3;
            this.btAggiornaGriglia.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.refrefh;
            this.btAggiornaGriglia.Name = "btAggiornaGriglia";
            this.btAggiornaGriglia.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btAggiornaGriglia.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btAggiornaGriglia_ItemClick);
            // 
            // btApplyFilter
            // 
            this.btApplyFilter.Caption = "Applica filtro";
            this.btApplyFilter.Id = 4;
            this.btApplyFilter.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.filter;
            this.btApplyFilter.Name = "btApplyFilter";
            this.btApplyFilter.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btApplyFilter.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btApplyFilter_ItemClick);
            // 
            // btRemoveFilter
            // 
            this.btRemoveFilter.Caption = "Rimuovi filtro";
            this.btRemoveFilter.Id = 5;
            this.btRemoveFilter.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.clear_filters;
            this.btRemoveFilter.Name = "btRemoveFilter";
            this.btRemoveFilter.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRemoveFilter.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRemoveFilter_ItemClick);
            // 
            // barStaticItem2
            // 
            this.barStaticItem2.Caption = "A data";
            this.barStaticItem2.Id = 8;
            this.barStaticItem2.Name = "barStaticItem2";
            // 
            // barStaticItem3
            // 
            this.barStaticItem3.Caption = "A data";
            this.barStaticItem3.Id = 10;
            this.barStaticItem3.Name = "barStaticItem3";
            // 
            // barStaticItem1
            // 
            this.barStaticItem1.Caption = "Da data";
            this.barStaticItem1.Id = 12;
            this.barStaticItem1.Name = "barStaticItem1";
            // 
            // dtpFromDate
            // 
            this.dtpFromDate.Edit = this.repositoryItemDateEdit4;
            this.dtpFromDate.EditWidth = 110;
            this.dtpFromDate.Id = 13;
            this.dtpFromDate.Name = "dtpFromDate";
            // 
            // repositoryItemDateEdit4
            // 
            this.repositoryItemDateEdit4.AutoHeight = false;
            this.repositoryItemDateEdit4.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)});
            this.repositoryItemDateEdit4.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit4.Name = "repositoryItemDateEdit4";
            // 
            // barStaticItem4
            // 
            this.barStaticItem4.Caption = "A data";
            this.barStaticItem4.Id = 14;
            this.barStaticItem4.Name = "barStaticItem4";
            // 
            // dtpToDate
            // 
            this.dtpToDate.Edit = this.repositoryItemDateEdit5;
            this.dtpToDate.EditWidth = 110;
            this.dtpToDate.Id = 15;
            this.dtpToDate.Name = "dtpToDate";
            // 
            // repositoryItemDateEdit5
            // 
            this.repositoryItemDateEdit5.AutoHeight = false;
            this.repositoryItemDateEdit5.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)});
            this.repositoryItemDateEdit5.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit5.Name = "repositoryItemDateEdit5";
            // 
            // btInfo
            // 
            this.btInfo.Caption = "Info";
            this.btInfo.Id = 16;
            this.btInfo.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.info;
            this.btInfo.Name = "btInfo";
            this.btInfo.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btInfo.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btInfo_ItemClick);
            // 
            // btRiceviVH
            // 
            this.btRiceviVH.Caption = "Ricevi esiti da Var Hub";
            this.btRiceviVH.Id = 17;
            this.btRiceviVH.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.import;
            this.btRiceviVH.Name = "btRiceviVH";
            this.btRiceviVH.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btRiceviVH.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btRiceviVH_ItemClick);
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Legenda";
            this.barButtonItem1.Id = 18;
            this.barButtonItem1.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.overview_pages_2;
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // btViewEsito
            // 
            this.btViewEsito.Caption = "Visual. errori validazione VH";
            this.btViewEsito.Id = 19;
            this.btViewEsito.ImageOptions.Image = global::AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources.show_property;
            this.btViewEsito.Name = "btViewEsito";
            this.btViewEsito.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.btViewEsito.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btViewEsito_ItemClick);
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "ribbonPage1";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.btInfo);
            this.ribbonPageGroup1.ItemLinks.Add(this.btViewDocList, true);
            this.ribbonPageGroup1.ItemLinks.Add(this.btViewEsito);
            this.ribbonPageGroup1.ItemLinks.Add(this.btReinvia);
            this.ribbonPageGroup1.ItemLinks.Add(this.btRiceviVH);
            this.ribbonPageGroup1.ItemLinks.Add(this.btAggiornaGriglia);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.ShowCaptionButton = false;
            this.ribbonPageGroup1.Text = "Funzioni";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.btApplyFilter);
            this.ribbonPageGroup2.ItemLinks.Add(this.btRemoveFilter);
            this.ribbonPageGroup2.ItemLinks.Add(this.barStaticItem1, true);
            this.ribbonPageGroup2.ItemLinks.Add(this.barStaticItem4);
            this.ribbonPageGroup2.ItemLinks.Add(this.dtpFromDate, false, "", "", true);
            this.ribbonPageGroup2.ItemLinks.Add(this.dtpToDate, false, "", "", true);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.ShowCaptionButton = false;
            this.ribbonPageGroup2.Text = "Filtri";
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
            // repositoryItemDateEdit3
            // 
            this.repositoryItemDateEdit3.AutoHeight = false;
            this.repositoryItemDateEdit3.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit3.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit3.Name = "repositoryItemDateEdit3";
            // 
            // ribbonStatusBar
            // 
            this.ribbonStatusBar.Enabled = false;
            this.ribbonStatusBar.Location = new System.Drawing.Point(0, 676);
            this.ribbonStatusBar.Name = "ribbonStatusBar";
            this.ribbonStatusBar.Ribbon = this.ribbon;
            this.ribbonStatusBar.Size = new System.Drawing.Size(1117, 23);
            this.ribbonStatusBar.Visible = false;
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtraTabControl1.HeaderButtonsShowMode = DevExpress.XtraTab.TabButtonShowMode.WhenNeeded;
            this.xtraTabControl1.Location = new System.Drawing.Point(0, 126);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.SelectedTabPage = this.tabPageRiepilogo;
            this.xtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False;
            this.xtraTabControl1.Size = new System.Drawing.Size(1117, 550);
            this.xtraTabControl1.TabIndex = 2;
            this.xtraTabControl1.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.tabPageRiepilogo,
            this.xtraTabPage2});
            // 
            // tabPageRiepilogo
            // 
            this.tabPageRiepilogo.Controls.Add(this.flyoutLegend);
            this.tabPageRiepilogo.Controls.Add(this.flyoutPanelInfo);
            this.tabPageRiepilogo.Controls.Add(this.tlSummaryData);
            this.tabPageRiepilogo.Name = "tabPageRiepilogo";
            this.tabPageRiepilogo.Size = new System.Drawing.Size(1115, 548);
            this.tabPageRiepilogo.Text = "xtraTabPage1";
            // 
            // flyoutLegend
            // 
            this.flyoutLegend.Controls.Add(this.flyoutPanelLegend);
            this.flyoutLegend.Location = new System.Drawing.Point(23, 33);
            this.flyoutLegend.Name = "flyoutLegend";
            this.flyoutLegend.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.TopLeft;
            this.flyoutLegend.Options.CloseOnOuterClick = true;
            this.flyoutLegend.OwnerControl = this.xtraTabControl1;
            this.flyoutLegend.Size = new System.Drawing.Size(320, 181);
            this.flyoutLegend.TabIndex = 7;
            // 
            // flyoutPanelLegend
            // 
            this.flyoutPanelLegend.AutoSize = true;
            this.flyoutPanelLegend.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.flyoutPanelLegend.Controls.Add(this.labelFlag1);
            this.flyoutPanelLegend.Controls.Add(this.labelControl1);
            this.flyoutPanelLegend.Controls.Add(this.labelBlack);
            this.flyoutPanelLegend.Controls.Add(this.labelPurple);
            this.flyoutPanelLegend.Controls.Add(this.labelBlue);
            this.flyoutPanelLegend.Controls.Add(this.labelGreen);
            this.flyoutPanelLegend.Controls.Add(this.labelRed);
            this.flyoutPanelLegend.Controls.Add(this.labelYellow);
            this.flyoutPanelLegend.Controls.Add(this.labelGray);
            this.flyoutPanelLegend.Controls.Add(this.edSendError);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlack);
            this.flyoutPanelLegend.Controls.Add(this.picturePurple);
            this.flyoutPanelLegend.Controls.Add(this.pictureBlue);
            this.flyoutPanelLegend.Controls.Add(this.pictureGreen);
            this.flyoutPanelLegend.Controls.Add(this.pictureRed);
            this.flyoutPanelLegend.Controls.Add(this.pictureYellow);
            this.flyoutPanelLegend.Controls.Add(this.pictureGray);
            this.flyoutPanelLegend.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flyoutPanelLegend.FlyoutPanel = this.flyoutLegend;
            this.flyoutPanelLegend.Location = new System.Drawing.Point(0, 0);
            this.flyoutPanelLegend.Name = "flyoutPanelLegend";
            this.flyoutPanelLegend.Size = new System.Drawing.Size(320, 181);
            this.flyoutPanelLegend.TabIndex = 0;
            // 
            // labelFlag1
            // 
            this.labelFlag1.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic));
            this.labelFlag1.Appearance.Options.UseFont = true;
            this.labelFlag1.Location = new System.Drawing.Point(11, 29);
            this.labelFlag1.Name = "labelFlag1";
            this.labelFlag1.Size = new System.Drawing.Size(59, 13);
            this.labelFlag1.TabIndex = 32;
            this.labelFlag1.Text = "labelFlag2";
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
            this.labelControl1.Size = new System.Drawing.Size(316, 21);
            this.labelControl1.TabIndex = 15;
            this.labelControl1.Text = "Legenda";
            // 
            // labelBlack
            // 
            this.labelBlack.Location = new System.Drawing.Point(184, 117);
            this.labelBlack.Name = "labelBlack";
            this.labelBlack.Size = new System.Drawing.Size(63, 13);
            this.labelBlack.TabIndex = 14;
            this.labelBlack.Text = "labelControl3";
            // 
            // labelPurple
            // 
            this.labelPurple.Location = new System.Drawing.Point(184, 85);
            this.labelPurple.Name = "labelPurple";
            this.labelPurple.Size = new System.Drawing.Size(63, 13);
            this.labelPurple.TabIndex = 13;
            this.labelPurple.Text = "labelControl2";
            // 
            // labelBlue
            // 
            this.labelBlue.Location = new System.Drawing.Point(184, 53);
            this.labelBlue.Name = "labelBlue";
            this.labelBlue.Size = new System.Drawing.Size(63, 13);
            this.labelBlue.TabIndex = 12;
            this.labelBlue.Text = "labelControl1";
            // 
            // labelGreen
            // 
            this.labelGreen.Location = new System.Drawing.Point(39, 149);
            this.labelGreen.Name = "labelGreen";
            this.labelGreen.Size = new System.Drawing.Size(63, 13);
            this.labelGreen.TabIndex = 11;
            this.labelGreen.Text = "labelControl2";
            // 
            // labelRed
            // 
            this.labelRed.Location = new System.Drawing.Point(39, 117);
            this.labelRed.Name = "labelRed";
            this.labelRed.Size = new System.Drawing.Size(63, 13);
            this.labelRed.TabIndex = 10;
            this.labelRed.Text = "labelControl2";
            // 
            // labelYellow
            // 
            this.labelYellow.Location = new System.Drawing.Point(39, 85);
            this.labelYellow.Name = "labelYellow";
            this.labelYellow.Size = new System.Drawing.Size(63, 13);
            this.labelYellow.TabIndex = 9;
            this.labelYellow.Text = "labelControl1";
            // 
            // labelGray
            // 
            this.labelGray.Location = new System.Drawing.Point(39, 53);
            this.labelGray.Name = "labelGray";
            this.labelGray.Size = new System.Drawing.Size(63, 13);
            this.labelGray.TabIndex = 8;
            this.labelGray.Text = "labelControl1";
            // 
            // edSendError
            // 
            this.edSendError.EditValue = "Errore in fase di invio ";
            this.edSendError.Location = new System.Drawing.Point(155, 145);
            this.edSendError.MenuManager = this.ribbon;
            this.edSendError.Name = "edSendError";
            this.edSendError.Properties.Appearance.BackColor = System.Drawing.Color.OrangeRed;
            this.edSendError.Properties.Appearance.Options.UseBackColor = true;
            this.edSendError.Properties.ReadOnly = true;
            this.edSendError.Size = new System.Drawing.Size(135, 20);
            this.edSendError.TabIndex = 7;
            // 
            // pictureBlack
            // 
            this.pictureBlack.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureBlack.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlack.EditValue = resources.GetObject("pictureBlack.EditValue");
            this.pictureBlack.Location = new System.Drawing.Point(155, 111);
            this.pictureBlack.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlack.MenuManager = this.ribbon;
            this.pictureBlack.Name = "pictureBlack";
            this.pictureBlack.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlack.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlack.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlack.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlack.Size = new System.Drawing.Size(22, 22);
            this.pictureBlack.TabIndex = 6;
            // 
            // picturePurple
            // 
            this.picturePurple.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.picturePurple.Cursor = System.Windows.Forms.Cursors.Default;
            this.picturePurple.EditValue = resources.GetObject("picturePurple.EditValue");
            this.picturePurple.Location = new System.Drawing.Point(155, 80);
            this.picturePurple.Margin = new System.Windows.Forms.Padding(0);
            this.picturePurple.MenuManager = this.ribbon;
            this.picturePurple.Name = "picturePurple";
            this.picturePurple.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.picturePurple.Properties.Appearance.Options.UseBackColor = true;
            this.picturePurple.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.picturePurple.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.picturePurple.Size = new System.Drawing.Size(22, 22);
            this.picturePurple.TabIndex = 5;
            // 
            // pictureBlue
            // 
            this.pictureBlue.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureBlue.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureBlue.EditValue = resources.GetObject("pictureBlue.EditValue");
            this.pictureBlue.Location = new System.Drawing.Point(155, 49);
            this.pictureBlue.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBlue.MenuManager = this.ribbon;
            this.pictureBlue.Name = "pictureBlue";
            this.pictureBlue.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureBlue.Properties.Appearance.Options.UseBackColor = true;
            this.pictureBlue.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureBlue.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureBlue.Size = new System.Drawing.Size(22, 22);
            this.pictureBlue.TabIndex = 4;
            // 
            // pictureGreen
            // 
            this.pictureGreen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureGreen.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGreen.EditValue = resources.GetObject("pictureGreen.EditValue");
            this.pictureGreen.Location = new System.Drawing.Point(11, 143);
            this.pictureGreen.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGreen.MenuManager = this.ribbon;
            this.pictureGreen.Name = "pictureGreen";
            this.pictureGreen.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGreen.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGreen.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGreen.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGreen.Size = new System.Drawing.Size(22, 22);
            this.pictureGreen.TabIndex = 3;
            // 
            // pictureRed
            // 
            this.pictureRed.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureRed.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureRed.EditValue = resources.GetObject("pictureRed.EditValue");
            this.pictureRed.Location = new System.Drawing.Point(11, 111);
            this.pictureRed.Margin = new System.Windows.Forms.Padding(0);
            this.pictureRed.MenuManager = this.ribbon;
            this.pictureRed.Name = "pictureRed";
            this.pictureRed.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureRed.Properties.Appearance.Options.UseBackColor = true;
            this.pictureRed.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureRed.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureRed.Size = new System.Drawing.Size(22, 22);
            this.pictureRed.TabIndex = 2;
            // 
            // pictureYellow
            // 
            this.pictureYellow.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureYellow.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureYellow.EditValue = resources.GetObject("pictureYellow.EditValue");
            this.pictureYellow.Location = new System.Drawing.Point(11, 80);
            this.pictureYellow.Margin = new System.Windows.Forms.Padding(0);
            this.pictureYellow.MenuManager = this.ribbon;
            this.pictureYellow.Name = "pictureYellow";
            this.pictureYellow.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureYellow.Properties.Appearance.Options.UseBackColor = true;
            this.pictureYellow.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureYellow.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureYellow.Size = new System.Drawing.Size(22, 22);
            this.pictureYellow.TabIndex = 1;
            // 
            // pictureGray
            // 
            this.pictureGray.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pictureGray.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureGray.EditValue = resources.GetObject("pictureGray.EditValue");
            this.pictureGray.Location = new System.Drawing.Point(11, 49);
            this.pictureGray.Margin = new System.Windows.Forms.Padding(0);
            this.pictureGray.MenuManager = this.ribbon;
            this.pictureGray.Name = "pictureGray";
            this.pictureGray.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureGray.Properties.Appearance.Options.UseBackColor = true;
            this.pictureGray.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureGray.Properties.ReadOnly = true;
            this.pictureGray.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureGray.Size = new System.Drawing.Size(22, 22);
            this.pictureGray.TabIndex = 0;
            // 
            // flyoutPanelInfo
            // 
            this.flyoutPanelInfo.Controls.Add(this.flyPanelInfo);
            this.flyoutPanelInfo.Location = new System.Drawing.Point(349, 213);
            this.flyoutPanelInfo.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.flyoutPanelInfo.Name = "flyoutPanelInfo";
            this.flyoutPanelInfo.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.Manual;
            this.flyoutPanelInfo.Options.CloseOnOuterClick = true;
            this.flyoutPanelInfo.Options.Location = new System.Drawing.Point(500, 0);
            this.flyoutPanelInfo.OwnerControl = this.xtraTabControl1;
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
            this.flyPanelInfo.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.flyPanelInfo.Name = "flyPanelInfo";
            this.flyPanelInfo.Size = new System.Drawing.Size(417, 122);
            this.flyPanelInfo.TabIndex = 0;
            // 
            // pictureEdit1
            // 
            this.pictureEdit1.Cursor = System.Windows.Forms.Cursors.Default;
            this.pictureEdit1.EditValue = resources.GetObject("pictureEdit1.EditValue");
            this.pictureEdit1.Location = new System.Drawing.Point(15, 20);
            this.pictureEdit1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.pictureEdit1.MenuManager = this.ribbon;
            this.pictureEdit1.Name = "pictureEdit1";
            this.pictureEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.pictureEdit1.Properties.Appearance.Options.UseBackColor = true;
            this.pictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto;
            this.pictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch;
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
            this.lApplVer.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lApplVer.Name = "lApplVer";
            this.lApplVer.Size = new System.Drawing.Size(320, 17);
            this.lApplVer.TabIndex = 1;
            this.lApplVer.Text = "labelControl2";
            // 
            // lApplName
            // 
            this.lApplName.Appearance.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold);
            this.lApplName.Appearance.FontStyleDelta = System.Drawing.FontStyle.Bold;
            this.lApplName.Appearance.Options.UseFont = true;
            this.lApplName.Appearance.Options.UseTextOptions = true;
            this.lApplName.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            this.lApplName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.lApplName.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.TopCenter;
            this.lApplName.Location = new System.Drawing.Point(94, 29);
            this.lApplName.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.lApplName.Name = "lApplName";
            this.lApplName.Size = new System.Drawing.Size(320, 32);
            this.lApplName.TabIndex = 0;
            this.lApplName.Text = "labelControl1";
            // 
            // tlSummaryData
            // 
            this.tlSummaryData.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.cVoidRiep,
            this.cStatoRiep,
            this.cTipoReg,
            this.cDataRiep,
            this.cDataInizSelezRiep,
            this.cDataFineSelezRiep,
            this.cIDRiep,
            this.cNumFattRiep,
            this.cNumNotifRiep,
            this.cNumTotRiep,
            this.cNoteRiep});
            this.tlSummaryData.Cursor = System.Windows.Forms.Cursors.Default;
            this.tlSummaryData.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tlSummaryData.Location = new System.Drawing.Point(0, 0);
            this.tlSummaryData.Name = "tlSummaryData";
            this.tlSummaryData.OptionsBehavior.Editable = false;
            this.tlSummaryData.OptionsBehavior.ReadOnly = true;
            this.tlSummaryData.OptionsSelection.UseIndicatorForSelection = true;
            this.tlSummaryData.OptionsView.FocusRectStyle = DevExpress.XtraTreeList.DrawFocusRectStyle.RowFocus;
            this.tlSummaryData.OptionsView.ShowButtons = false;
            this.tlSummaryData.OptionsView.ShowCheckBoxes = true;
            this.tlSummaryData.OptionsView.ShowIndicator = false;
            this.tlSummaryData.OptionsView.ShowRoot = false;
            this.tlSummaryData.Size = new System.Drawing.Size(1115, 548);
            this.tlSummaryData.TabIndex = 0;
            this.tlSummaryData.CustomColumnSort += new DevExpress.XtraTreeList.CustomColumnSortEventHandler(this.tlSummaryData_CustomColumnSort);
            this.tlSummaryData.CustomDrawColumnHeader += new DevExpress.XtraTreeList.CustomDrawColumnHeaderEventHandler(this.tlSummaryData_CustomDrawColumnHeader);
            this.tlSummaryData.CustomDrawNodeCell += new DevExpress.XtraTreeList.CustomDrawNodeCellEventHandler(this.tlSummaryData_CustomDrawNodeCell);
            this.tlSummaryData.MouseUp += new System.Windows.Forms.MouseEventHandler(this.tlSummaryData_MouseUp);
            // 
            // cVoidRiep
            // 
            this.cVoidRiep.MinWidth = 16;
            this.cVoidRiep.Name = "cVoidRiep";
            this.cVoidRiep.Visible = true;
            this.cVoidRiep.VisibleIndex = 0;
            this.cVoidRiep.Width = 52;
            // 
            // cStatoRiep
            // 
            this.cStatoRiep.Caption = "Stato";
            this.cStatoRiep.FieldName = "cStatoRiep";
            this.cStatoRiep.Name = "cStatoRiep";
            this.cStatoRiep.Visible = true;
            this.cStatoRiep.VisibleIndex = 1;
            this.cStatoRiep.Width = 119;
            // 
            // cTipoReg
            // 
            this.cTipoReg.Caption = "Tipo";
            this.cTipoReg.FieldName = "cTipoReg";
            this.cTipoReg.Name = "cTipoReg";
            this.cTipoReg.Visible = true;
            this.cTipoReg.VisibleIndex = 2;
            // 
            // cDataRiep
            // 
            this.cDataRiep.Caption = "Data";
            this.cDataRiep.FieldName = "cDataRiep";
            this.cDataRiep.Name = "cDataRiep";
            this.cDataRiep.Visible = true;
            this.cDataRiep.VisibleIndex = 3;
            this.cDataRiep.Width = 119;
            // 
            // cDataInizSelezRiep
            // 
            this.cDataInizSelezRiep.Caption = "Inizio selezione";
            this.cDataInizSelezRiep.FieldName = "cDataInizSelezRiep";
            this.cDataInizSelezRiep.Name = "cDataInizSelezRiep";
            this.cDataInizSelezRiep.Visible = true;
            this.cDataInizSelezRiep.VisibleIndex = 4;
            this.cDataInizSelezRiep.Width = 119;
            // 
            // cDataFineSelezRiep
            // 
            this.cDataFineSelezRiep.Caption = "Fine selezione";
            this.cDataFineSelezRiep.FieldName = "cDataFineSelezRiep";
            this.cDataFineSelezRiep.Name = "cDataFineSelezRiep";
            this.cDataFineSelezRiep.Visible = true;
            this.cDataFineSelezRiep.VisibleIndex = 5;
            this.cDataFineSelezRiep.Width = 119;
            // 
            // cIDRiep
            // 
            this.cIDRiep.Caption = "Identificativo oper.";
            this.cIDRiep.FieldName = "cIDRiep";
            this.cIDRiep.Name = "cIDRiep";
            this.cIDRiep.Visible = true;
            this.cIDRiep.VisibleIndex = 6;
            this.cIDRiep.Width = 119;
            // 
            // cNumFattRiep
            // 
            this.cNumFattRiep.Caption = "Numero documenti";
            this.cNumFattRiep.FieldName = "cNumFattRiep";
            this.cNumFattRiep.Name = "cNumFattRiep";
            this.cNumFattRiep.Visible = true;
            this.cNumFattRiep.VisibleIndex = 7;
            this.cNumFattRiep.Width = 119;
            // 
            // cNumNotifRiep
            // 
            this.cNumNotifRiep.Caption = "Numero notifiche";
            this.cNumNotifRiep.FieldName = "cNumNotifRiep";
            this.cNumNotifRiep.Name = "cNumNotifRiep";
            this.cNumNotifRiep.Visible = true;
            this.cNumNotifRiep.VisibleIndex = 8;
            this.cNumNotifRiep.Width = 119;
            // 
            // cNumTotRiep
            // 
            this.cNumTotRiep.Caption = "Totale";
            this.cNumTotRiep.FieldName = "cNumTotRiep";
            this.cNumTotRiep.Name = "cNumTotRiep";
            this.cNumTotRiep.Visible = true;
            this.cNumTotRiep.VisibleIndex = 9;
            this.cNumTotRiep.Width = 118;
            // 
            // cNoteRiep
            // 
            this.cNoteRiep.Caption = "Note";
            this.cNoteRiep.FieldName = "cNoteRiep";
            this.cNoteRiep.Name = "cNoteRiep";
            this.cNoteRiep.Visible = true;
            this.cNoteRiep.VisibleIndex = 10;
            this.cNoteRiep.Width = 118;
            // 
            // xtraTabPage2
            // 
            this.xtraTabPage2.Name = "xtraTabPage2";
            this.xtraTabPage2.Size = new System.Drawing.Size(1115, 548);
            this.xtraTabPage2.Text = "xtraTabPage2";
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "led_gray_18.png");
            this.imageList1.Images.SetKeyName(1, "led_yellow_18.png");
            this.imageList1.Images.SetKeyName(2, "led_red_18.png");
            this.imageList1.Images.SetKeyName(3, "led_green_18.png");
            this.imageList1.Images.SetKeyName(4, "led_purple_18.png");
            this.imageList1.Images.SetKeyName(5, "led_black_18.png");
            this.imageList1.Images.SetKeyName(6, "led_blue_18.png");
            this.imageList1.Images.SetKeyName(7, "led_purple_checked_18.png");
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // FormGrigliaConsSost
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1117, 699);
            this.Controls.Add(this.xtraTabControl1);
            this.Controls.Add(this.ribbonStatusBar);
            this.Controls.Add(this.ribbon);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FormGrigliaConsSost";
            this.Ribbon = this.ribbon;
            this.StatusBar = this.ribbonStatusBar;
            this.Text = "Fatturazione Elettronica FEP - Riepilogo operazioni messa in conservazione sostitutiva";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormGrigliaConsSost_FormClosing);
            this.Load += new System.EventHandler(this.FormGrigliaConsSost_Load);
            this.ResizeEnd += new System.EventHandler(this.FormGrigliaConsSost_ResizeEnd);
            ((System.ComponentModel.ISupportInitialize)(this.ribbon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.xtraTabControl1.ResumeLayout(false);
            this.tabPageRiepilogo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyoutLegend)).EndInit();
            this.flyoutLegend.ResumeLayout(false);
            this.flyoutLegend.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelLegend)).EndInit();
            this.flyoutPanelLegend.ResumeLayout(false);
            this.flyoutPanelLegend.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edSendError.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlack.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturePurple.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBlue.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGreen.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureRed.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureYellow.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureGray.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.flyoutPanelInfo)).EndInit();
            this.flyoutPanelInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.flyPanelInfo)).EndInit();
            this.flyPanelInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tlSummaryData)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private DevExpress.XtraBars.Ribbon.RibbonControl ribbon;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.Ribbon.RibbonStatusBar ribbonStatusBar;
        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage tabPageRiepilogo;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage2;
        private DevExpress.XtraTreeList.TreeList tlSummaryData;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cStatoRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cDataRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cIDRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cNumFattRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cNumNotifRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cNumTotRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cNoteRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cDataInizSelezRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cDataFineSelezRiep;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cVoidRiep;
        private System.Windows.Forms.ImageList imageList1;
        private DevExpress.XtraBars.BarButtonItem btViewDocList;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private DevExpress.XtraBars.BarButtonItem btReinvia;
        private DevExpress.XtraTreeList.Columns.TreeListColumn cTipoReg;
        private DevExpress.XtraBars.BarButtonItem btAggiornaGriglia;
        private DevExpress.XtraBars.BarButtonItem btApplyFilter;
        private DevExpress.XtraBars.BarButtonItem btRemoveFilter;
        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit1;
        private DevExpress.XtraBars.BarStaticItem barStaticItem2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit2;
        private DevExpress.XtraBars.BarStaticItem barStaticItem3;
        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit3;
        private DevExpress.XtraBars.BarStaticItem barStaticItem1;
        private DevExpress.XtraBars.BarEditItem dtpFromDate;
        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit4;
        private DevExpress.XtraBars.BarStaticItem barStaticItem4;
        private DevExpress.XtraBars.BarEditItem dtpToDate;
        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit5;
        private DevExpress.XtraBars.BarButtonItem btInfo;
        private DevExpress.Utils.FlyoutPanel flyoutPanelInfo;
        private DevExpress.Utils.FlyoutPanelControl flyPanelInfo;
        private DevExpress.XtraEditors.PictureEdit pictureEdit1;
        private DevExpress.XtraEditors.LabelControl lApplVer;
        private DevExpress.XtraEditors.LabelControl lApplName;
        private DevExpress.XtraBars.BarButtonItem btRiceviVH;
        private DevExpress.Utils.FlyoutPanel flyoutLegend;
        private DevExpress.Utils.FlyoutPanelControl flyoutPanelLegend;
        private DevExpress.XtraEditors.LabelControl labelFlag1;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.LabelControl labelBlack;
        private DevExpress.XtraEditors.LabelControl labelPurple;
        private DevExpress.XtraEditors.LabelControl labelBlue;
        private DevExpress.XtraEditors.LabelControl labelGreen;
        private DevExpress.XtraEditors.LabelControl labelRed;
        private DevExpress.XtraEditors.LabelControl labelYellow;
        private DevExpress.XtraEditors.LabelControl labelGray;
        private DevExpress.XtraEditors.TextEdit edSendError;
        private DevExpress.XtraEditors.PictureEdit pictureBlack;
        private DevExpress.XtraEditors.PictureEdit picturePurple;
        private DevExpress.XtraEditors.PictureEdit pictureBlue;
        private DevExpress.XtraEditors.PictureEdit pictureGreen;
        private DevExpress.XtraEditors.PictureEdit pictureRed;
        private DevExpress.XtraEditors.PictureEdit pictureYellow;
        private DevExpress.XtraEditors.PictureEdit pictureGray;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.BarButtonItem btViewEsito;
    }
}
