using System;
using System.Drawing;
using System.Windows.Forms;
using System.Security.Permissions;
using DevExpress.XtraBars;
using Viewer;

namespace ScanIns
{ 

    public class ScanMainForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Variabile di progettazione necessaria.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Pulire le risorse in uso.
        /// </summary>
        /// <param name="disposing">ha valore true se le risorse gestite devono essere eliminate, false in caso contrario.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Codice generato da Progettazione Windows Form

        /// <summary>
        /// Metodo necessario per il supporto della finestra di progettazione. Non modificare
        /// il contenuto del metodo con l'editor di codice.
        /// </summary>

        #region Import Win32 functions
        //
        // Declared in WinUser.h as 
        //
        // BOOL UpdateWindow(HWND hWnd);
        //

        [System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint = "UpdateWindow")]
            static extern bool UpdateWindow(System.IntPtr hWnd);
        #endregion

        private  void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraBars.Ribbon.GalleryItemGroup galleryItemGroup1 = new DevExpress.XtraBars.Ribbon.GalleryItemGroup();
            DevExpress.XtraBars.Ribbon.GalleryItemGroup galleryItemGroup2 = new DevExpress.XtraBars.Ribbon.GalleryItemGroup();
            DevExpress.XtraBars.Ribbon.GalleryItemGroup galleryItemGroup3 = new DevExpress.XtraBars.Ribbon.GalleryItemGroup();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScanIns.ScanMainForm));
            this.ribbonControl1 = new DevExpress.XtraBars.Ribbon.RibbonControl();
            this.rgbiSkin = new DevExpress.XtraBars.RibbonGalleryBarItem();
            this.barButtonSelScanner = new DevExpress.XtraBars.BarButtonItem();
            this.btScan = new DevExpress.XtraBars.BarButtonItem();
            this.rgNumColors = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemComboBox4 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.edDPI = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemTextEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.cbNotInterface = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.RadioGroupPagine = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemRadioGroup1 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.btSalvaCfg = new DevExpress.XtraBars.BarButtonItem();
            this.btClearCfg = new DevExpress.XtraBars.BarButtonItem();
            this.cbSaveAsPdf = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.barButtonItemInfo = new DevExpress.XtraBars.BarButtonItem();
            this.barSubItem2 = new DevExpress.XtraBars.BarSubItem();
            this.barCheckItem1 = new DevExpress.XtraBars.BarCheckItem();
            this.barEditItem2 = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemComboBox7 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.barPDFPage = new DevExpress.XtraBars.BarEditItem();
            this.cbPDFPage = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup4 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPage2 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup6 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup3 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup5 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.repositoryItemRadioGroup2 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.repositoryItemComboBox1 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemRadioGroup3 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.repositoryItemPopupContainerEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.repositoryItemCheckedComboBoxEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit();
            this.repositoryItemCheckedComboBoxEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit();
            this.repositoryItemRadioGroup4 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.repositoryItemComboBox2 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemComboBox3 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemRadioGroup5 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.repositoryItemRadioGroup6 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.repositoryItemSpinEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit();
            this.repositoryItemComboBox5 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemTextEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemRadioGroup7 = new DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup();
            this.repositoryItemComboBox6 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemCheckedComboBoxEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit();
            this.repositoryItemCheckEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.repositoryItemTextEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemComboBox8 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemTextEdit4 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.repositoryItemComboBox9 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
            this.barEditItem1 = new DevExpress.XtraBars.BarEditItem();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.axScanner1 = new AxSCANNERLib.AxScanner();
            this.panelControl4 = new DevExpress.XtraEditors.PanelControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.edImageName = new DevExpress.XtraEditors.TextEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.barEditItem4 = new DevExpress.XtraBars.BarEditItem();
            this.edDPIO = new DevExpress.XtraBars.BarEditItem();
            this.barStaticItem2 = new DevExpress.XtraBars.BarStaticItem();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPDFPage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemPopupContainerEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemSpinEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.axScanner1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl4)).BeginInit();
            this.panelControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edImageName.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.ApplicationIcon = null;
            this.ribbonControl1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.rgbiSkin,
            this.barButtonSelScanner,
            this.btScan,
            this.rgNumColors,
            this.edDPI,
            this.cbNotInterface,
            this.RadioGroupPagine,
            this.btSalvaCfg,
            this.btClearCfg,
            this.cbSaveAsPdf,
            this.barButtonItemInfo,
            this.barSubItem2,
            this.barCheckItem1,
            this.barEditItem2,
            this.barPDFPage});
            this.ribbonControl1.Location = new System.Drawing.Point(0, 0);
            this.ribbonControl1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.ribbonControl1.MaxItemId = 87;
            this.ribbonControl1.Name = "ribbonControl1";
            this.ribbonControl1.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1,
            this.ribbonPage2});
            this.ribbonControl1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemRadioGroup1,
            this.repositoryItemRadioGroup2,
            this.repositoryItemComboBox1,
            this.repositoryItemRadioGroup3,
            this.repositoryItemPopupContainerEdit1,
            this.repositoryItemCheckedComboBoxEdit1,
            this.repositoryItemCheckedComboBoxEdit2,
            this.repositoryItemRadioGroup4,
            this.repositoryItemComboBox2,
            this.repositoryItemComboBox3,
            this.repositoryItemRadioGroup5,
            this.repositoryItemComboBox4,
            this.repositoryItemRadioGroup6,
            this.repositoryItemSpinEdit1,
            this.repositoryItemComboBox5,
            this.repositoryItemTextEdit1,
            this.repositoryItemTextEdit2,
            this.repositoryItemCheckEdit1,
            this.repositoryItemRadioGroup7,
            this.repositoryItemCheckEdit2,
            this.repositoryItemComboBox6,
            this.repositoryItemCheckedComboBoxEdit3,
            this.repositoryItemCheckEdit3,
            this.repositoryItemComboBox7,
            this.repositoryItemTextEdit3,
            this.repositoryItemComboBox8,
            this.repositoryItemTextEdit4,
            this.repositoryItemComboBox9,
            this.cbPDFPage});
            this.ribbonControl1.SelectedPage = this.ribbonPage2;
            this.ribbonControl1.ShowPageHeadersMode = DevExpress.XtraBars.Ribbon.ShowPageHeadersMode.ShowOnMultiplePages;
            this.ribbonControl1.ShowToolbarCustomizeItem = false;
            this.ribbonControl1.Size = new System.Drawing.Size(939, 116);
            this.ribbonControl1.Toolbar.ShowCustomizeItem = false;
            this.ribbonControl1.ToolbarLocation = DevExpress.XtraBars.Ribbon.RibbonQuickAccessToolbarLocation.Hidden;
            // 
            // rgbiSkin
            // 
            this.rgbiSkin.Caption = "rgbiSkin";
            // 
            // 
            // 
            this.rgbiSkin.Gallery.Appearance.ItemCaption.Options.UseFont = true;
            this.rgbiSkin.Gallery.Appearance.ItemCaption.Options.UseTextOptions = true;
            this.rgbiSkin.Gallery.Appearance.ItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            this.rgbiSkin.Gallery.ColumnCount = 4;
            this.rgbiSkin.Gallery.DrawImageBackground = false;
            this.rgbiSkin.Gallery.FixedHoverImageSize = false;
            galleryItemGroup1.Caption = "Main Skin";
            galleryItemGroup2.Caption = "Office Skin";
            galleryItemGroup3.Caption = "Bonus Skin";
            this.rgbiSkin.Gallery.Groups.AddRange(new DevExpress.XtraBars.Ribbon.GalleryItemGroup[] {
            galleryItemGroup1,
            galleryItemGroup2,
            galleryItemGroup3});
            this.rgbiSkin.Gallery.ImageSize = new System.Drawing.Size(32, 17);
            this.rgbiSkin.Gallery.InitDropDownGallery += new DevExpress.XtraBars.Ribbon.InplaceGalleryEventHandler(this.rgbiSkin_Gallery_InitDropDownGallery);
            this.rgbiSkin.Gallery.ItemClick += new DevExpress.XtraBars.Ribbon.GalleryItemClickEventHandler(this.rgbiSkin_Gallery_ItemClick);
            this.rgbiSkin.Id = 0;
            this.rgbiSkin.Name = "rgbiSkin";
            // 
            // barButtonSelScanner
            // 
            this.barButtonSelScanner.Caption = "Seleziona";
            this.barButtonSelScanner.Glyph = global::ScanIns.Properties.Resources.scanselect2;
            this.barButtonSelScanner.Id = 1;
            this.barButtonSelScanner.Name = "barButtonSelScanner";
            this.barButtonSelScanner.RibbonStyle = ((DevExpress.XtraBars.Ribbon.RibbonItemStyles)(DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large));
            this.barButtonSelScanner.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonSelScanner_ItemClick);
            // 
            // btScan
            // 
            this.btScan.Caption = "Acquisisci";
            this.btScan.Glyph = global::ScanIns.Properties.Resources.scanner2;
            this.btScan.Id = 3;
            this.btScan.Name = "btScan";
            this.btScan.RibbonStyle = ((DevExpress.XtraBars.Ribbon.RibbonItemStyles)(DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large));
            this.btScan.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btScan_ItemClick);
            // 
            // rgNumColors
            // 
            this.rgNumColors.Caption = "Numero colori ";
            this.rgNumColors.Edit = this.repositoryItemComboBox4;
            this.rgNumColors.EditValue = "Massimo numero colori";
            this.rgNumColors.Id = 36;
            this.rgNumColors.Name = "rgNumColors";
            this.rgNumColors.Width = 170;
            // 
            // repositoryItemComboBox4
            // 
            this.repositoryItemComboBox4.AutoHeight = false;
            this.repositoryItemComboBox4.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox4.Items.AddRange(new object[] {
            "Bianco e nero",
            "Toni di grigio ",
            "Massimo numero colori"});
            this.repositoryItemComboBox4.Name = "repositoryItemComboBox4";
            this.repositoryItemComboBox4.SelectedIndexChanged += new System.EventHandler(this.repositoryItemComboBox4_SelectedIndexChanged);
            // 
            // edDPI
            // 
            this.edDPI.Caption = "Risoluzione DPI    ";
            this.edDPI.Edit = this.repositoryItemTextEdit2;
            this.edDPI.EditValue = 200;
            this.edDPI.Id = 48;
            this.edDPI.Name = "edDPI";
            // 
            // repositoryItemTextEdit2
            // 
            this.repositoryItemTextEdit2.AutoHeight = false;
            this.repositoryItemTextEdit2.DisplayFormat.FormatString = "n0";
            this.repositoryItemTextEdit2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.repositoryItemTextEdit2.EditFormat.FormatString = "n0";
            this.repositoryItemTextEdit2.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.repositoryItemTextEdit2.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.None;
            this.repositoryItemTextEdit2.Mask.BeepOnError = true;
            this.repositoryItemTextEdit2.Mask.EditMask = "n0";
            this.repositoryItemTextEdit2.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
            this.repositoryItemTextEdit2.Name = "repositoryItemTextEdit2";
            // 
            // cbNotInterface
            // 
            this.cbNotInterface.Caption = "Non mostrare interf. scan.";
            this.cbNotInterface.Edit = this.repositoryItemCheckEdit1;
            this.cbNotInterface.EditValue = false;
            this.cbNotInterface.Id = 51;
            this.cbNotInterface.Name = "cbNotInterface";
            this.cbNotInterface.Width = 30;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.Appearance.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.Appearance.Options.UseBackColor = true;
            this.repositoryItemCheckEdit1.AppearanceDisabled.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.AppearanceDisabled.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.AppearanceDisabled.Options.UseBackColor = true;
            this.repositoryItemCheckEdit1.AppearanceFocused.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.AppearanceFocused.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.AppearanceFocused.Options.UseBackColor = true;
            this.repositoryItemCheckEdit1.AppearanceReadOnly.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.AppearanceReadOnly.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit1.AppearanceReadOnly.Options.UseBackColor = true;
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // RadioGroupPagine
            // 
            this.RadioGroupPagine.Edit = this.repositoryItemRadioGroup1;
            this.RadioGroupPagine.EditHeight = 65;
            this.RadioGroupPagine.EditValue = 0;
            this.RadioGroupPagine.Id = 2;
            this.RadioGroupPagine.Name = "RadioGroupPagine";
            this.RadioGroupPagine.RibbonStyle = ((DevExpress.XtraBars.Ribbon.RibbonItemStyles)(DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large));
            this.RadioGroupPagine.Width = 215;
            // 
            // repositoryItemRadioGroup1
            // 
            this.repositoryItemRadioGroup1.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemRadioGroup1.Appearance.Options.UseBackColor = true;
            this.repositoryItemRadioGroup1.AppearanceFocused.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemRadioGroup1.AppearanceFocused.Options.UseBackColor = true;
            this.repositoryItemRadioGroup1.Columns = 1;
            this.repositoryItemRadioGroup1.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Pagina singola"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Doc. multipagina"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(2, "Doc. multip. da cassetto"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(3, "Doc. multip. da cassetto (fronte/retro)")});
            this.repositoryItemRadioGroup1.Name = "repositoryItemRadioGroup1";
            // 
            // btSalvaCfg
            // 
            this.btSalvaCfg.Caption = "Salva conf. ";
            this.btSalvaCfg.Glyph = global::ScanIns.Properties.Resources.Save;
            this.btSalvaCfg.Id = 53;
            this.btSalvaCfg.Name = "btSalvaCfg";
            this.btSalvaCfg.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // btClearCfg
            // 
            this.btClearCfg.Caption = "Elimina conf.";
            this.btClearCfg.Glyph = global::ScanIns.Properties.Resources.Delete_Blue;
            this.btClearCfg.Id = 54;
            this.btClearCfg.Name = "btClearCfg";
            this.btClearCfg.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btClearCfg_ItemClick);
            // 
            // cbSaveAsPdf
            // 
            this.cbSaveAsPdf.Caption = "Salva come Pdf";
            this.cbSaveAsPdf.Edit = this.repositoryItemCheckEdit2;
            this.cbSaveAsPdf.EditValue = false;
            this.cbSaveAsPdf.Id = 58;
            this.cbSaveAsPdf.Name = "cbSaveAsPdf";
            this.cbSaveAsPdf.Width = 38;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.Appearance.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.Appearance.Options.UseBackColor = true;
            this.repositoryItemCheckEdit2.AppearanceDisabled.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.AppearanceDisabled.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.AppearanceDisabled.Options.UseBackColor = true;
            this.repositoryItemCheckEdit2.AppearanceFocused.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.AppearanceFocused.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.AppearanceFocused.Options.UseBackColor = true;
            this.repositoryItemCheckEdit2.AppearanceReadOnly.BackColor = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.AppearanceReadOnly.BackColor2 = System.Drawing.Color.Transparent;
            this.repositoryItemCheckEdit2.AppearanceReadOnly.Options.UseBackColor = true;
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // barButtonItemInfo
            // 
            this.barButtonItemInfo.Caption = "Info";
            this.barButtonItemInfo.Id = 59;
            this.barButtonItemInfo.LargeGlyph = global::ScanIns.Properties.Resources.info1p;
            this.barButtonItemInfo.Name = "barButtonItemInfo";
            this.barButtonItemInfo.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemInfo_ItemClick);
            // 
            // barSubItem2
            // 
            this.barSubItem2.Caption = "Prova";
            this.barSubItem2.Enabled = false;
            this.barSubItem2.Id = 63;
            this.barSubItem2.Name = "barSubItem2";
            // 
            // barCheckItem1
            // 
            this.barCheckItem1.Caption = "barCheckItem1";
            this.barCheckItem1.Id = 68;
            this.barCheckItem1.Name = "barCheckItem1";
            // 
            // barEditItem2
            // 
            this.barEditItem2.Caption = "Compressione";
            this.barEditItem2.Edit = this.repositoryItemComboBox7;
            this.barEditItem2.EditValue = "Nessuna";
            this.barEditItem2.Id = 73;
            this.barEditItem2.Name = "barEditItem2";
            this.barEditItem2.Width = 170;
            // 
            // repositoryItemComboBox7
            // 
            this.repositoryItemComboBox7.AutoHeight = false;
            this.repositoryItemComboBox7.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox7.Items.AddRange(new object[] {
            "Nessuna",
            "LZW",
            "CCITT3",
            "CCITT4",
            "Rle"});
            this.repositoryItemComboBox7.Name = "repositoryItemComboBox7";
            this.repositoryItemComboBox7.SelectedIndexChanged += new System.EventHandler(this.repositoryItemComboBox7_SelectedIndexChanged);
            // 
            // barPDFPage
            // 
            this.barPDFPage.Caption = "Formato pag. Pdf";
            this.barPDFPage.Edit = this.cbPDFPage;
            this.barPDFPage.Enabled = false;
            this.barPDFPage.Id = 86;
            this.barPDFPage.Name = "barPDFPage";
            this.barPDFPage.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing;
            // 
            // cbPDFPage
            // 
            this.cbPDFPage.AutoHeight = false;
            this.cbPDFPage.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbPDFPage.Items.AddRange(new object[] {
            "A0",
            "A1",
            "A2",
            "A3",
            "A4",
            "A5",
            "A6",
            "A7",
            "A8",
            "A9 ",
            "A10",
            "B0",
            "B1",
            "B2",
            "B3",
            "B4",
            "B5",
            "B6",
            "B7",
            "B8",
            "B9 ",
            "B10",
            "LEDGER",
            "TABLOID",
            "A",
            "B",
            "C",
            "D",
            "E",
            "F",
            "G",
            "H",
            "J",
            "K",
            "2A0",
            "4A0",
            "2A",
            "4A ",
            "JISB0",
            "JISB1",
            "JISB2",
            "JISB3",
            "JISB4",
            "JISB5",
            "JISB6",
            "JISB7",
            "JISB8",
            "JISB9",
            "JISB10 ",
            "C0",
            "C1",
            "C2",
            "C3",
            "C4",
            "C5",
            "C6",
            "C7",
            "C8",
            "C9 ",
            "C10",
            "RA0",
            "RA1",
            "RA2",
            "SRA0",
            "SRA1",
            "SRA2",
            "SRA3",
            "SRA4",
            "A3EXTRA",
            "A4EXTRA",
            "STATEMENT",
            "FOLIO",
            "QUARTO"});
            this.cbPDFPage.Name = "cbPDFPage";
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup2,
            this.ribbonPageGroup1,
            this.ribbonPageGroup4});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Generali";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.AllowMinimize = false;
            this.ribbonPageGroup2.ItemLinks.Add(this.barButtonSelScanner);
            this.ribbonPageGroup2.ItemLinks.Add(this.btScan);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.ShowCaptionButton = false;
            this.ribbonPageGroup2.Text = "Scanner";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.AllowMinimize = false;
            this.ribbonPageGroup1.ItemLinks.Add(this.rgbiSkin);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.ShowCaptionButton = false;
            this.ribbonPageGroup1.Text = "Skins";
            this.ribbonPageGroup1.Visible = false;
            // 
            // ribbonPageGroup4
            // 
            this.ribbonPageGroup4.AllowMinimize = false;
            this.ribbonPageGroup4.AllowTextClipping = false;
            this.ribbonPageGroup4.ItemLinks.Add(this.barButtonItemInfo);
            this.ribbonPageGroup4.Name = "ribbonPageGroup4";
            this.ribbonPageGroup4.ShowCaptionButton = false;
            this.ribbonPageGroup4.Text = "Info";
            // 
            // ribbonPage2
            // 
            this.ribbonPage2.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup6,
            this.ribbonPageGroup3,
            this.ribbonPageGroup5});
            this.ribbonPage2.Name = "ribbonPage2";
            this.ribbonPage2.Text = "Setup";
            // 
            // ribbonPageGroup6
            // 
            this.ribbonPageGroup6.ItemLinks.Add(this.RadioGroupPagine);
            this.ribbonPageGroup6.Name = "ribbonPageGroup6";
            this.ribbonPageGroup6.ShowCaptionButton = false;
            this.ribbonPageGroup6.Text = "Sel. sorgente";
            // 
            // ribbonPageGroup3
            // 
            this.ribbonPageGroup3.AllowMinimize = false;
            this.ribbonPageGroup3.ItemLinks.Add(this.rgNumColors);
            this.ribbonPageGroup3.ItemLinks.Add(this.barEditItem2);
            this.ribbonPageGroup3.ItemLinks.Add(this.cbNotInterface);
            this.ribbonPageGroup3.ItemLinks.Add(this.edDPI);
            this.ribbonPageGroup3.ItemLinks.Add(this.barPDFPage);
            this.ribbonPageGroup3.ItemLinks.Add(this.cbSaveAsPdf);
            this.ribbonPageGroup3.Name = "ribbonPageGroup3";
            this.ribbonPageGroup3.ShowCaptionButton = false;
            this.ribbonPageGroup3.Text = "Impostazioni documento";
            // 
            // ribbonPageGroup5
            // 
            this.ribbonPageGroup5.ItemLinks.Add(this.btSalvaCfg);
            this.ribbonPageGroup5.ItemLinks.Add(this.btClearCfg);
            this.ribbonPageGroup5.Name = "ribbonPageGroup5";
            this.ribbonPageGroup5.ShowCaptionButton = false;
            this.ribbonPageGroup5.Text = "File";
            // 
            // repositoryItemRadioGroup2
            // 
            this.repositoryItemRadioGroup2.Name = "repositoryItemRadioGroup2";
            // 
            // repositoryItemComboBox1
            // 
            this.repositoryItemComboBox1.Name = "repositoryItemComboBox1";
            // 
            // repositoryItemRadioGroup3
            // 
            this.repositoryItemRadioGroup3.Name = "repositoryItemRadioGroup3";
            // 
            // repositoryItemPopupContainerEdit1
            // 
            this.repositoryItemPopupContainerEdit1.AutoHeight = false;
            this.repositoryItemPopupContainerEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemPopupContainerEdit1.Name = "repositoryItemPopupContainerEdit1";
            // 
            // repositoryItemCheckedComboBoxEdit1
            // 
            this.repositoryItemCheckedComboBoxEdit1.AutoHeight = false;
            this.repositoryItemCheckedComboBoxEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemCheckedComboBoxEdit1.Items.AddRange(new DevExpress.XtraEditors.Controls.CheckedListBoxItem[] {
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem("0", "Nessuna", System.Windows.Forms.CheckState.Unchecked),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem("1", "Jpeg", System.Windows.Forms.CheckState.Unchecked),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem("2", "PackBits", System.Windows.Forms.CheckState.Unchecked),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem("3", "Zlib", System.Windows.Forms.CheckState.Checked)});
            this.repositoryItemCheckedComboBoxEdit1.Name = "repositoryItemCheckedComboBoxEdit1";
            this.repositoryItemCheckedComboBoxEdit1.ShowAllItemVisible = false;
            this.repositoryItemCheckedComboBoxEdit1.ShowButtons = false;
            this.repositoryItemCheckedComboBoxEdit1.ShowPopupCloseButton = false;
            // 
            // repositoryItemCheckedComboBoxEdit2
            // 
            this.repositoryItemCheckedComboBoxEdit2.Name = "repositoryItemCheckedComboBoxEdit2";
            // 
            // repositoryItemRadioGroup4
            // 
            this.repositoryItemRadioGroup4.Name = "repositoryItemRadioGroup4";
            this.repositoryItemRadioGroup4.SelectedIndexChanged += new System.EventHandler(this.repositoryItemComboBox4_SelectedIndexChanged);
            // 
            // repositoryItemComboBox2
            // 
            this.repositoryItemComboBox2.Name = "repositoryItemComboBox2";
            // 
            // repositoryItemComboBox3
            // 
            this.repositoryItemComboBox3.Name = "repositoryItemComboBox3";
            // 
            // repositoryItemRadioGroup5
            // 
            this.repositoryItemRadioGroup5.Name = "repositoryItemRadioGroup5";
            // 
            // repositoryItemRadioGroup6
            // 
            this.repositoryItemRadioGroup6.Columns = 3;
            this.repositoryItemRadioGroup6.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Nessuna"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Jpeg"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(2, "PackBits"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(3, "Zlib"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(4, "MH", false),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(5, "MR", false),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(6, "MMR", false)});
            this.repositoryItemRadioGroup6.Name = "repositoryItemRadioGroup6";
            // 
            // repositoryItemSpinEdit1
            // 
            this.repositoryItemSpinEdit1.AutoHeight = false;
            this.repositoryItemSpinEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.repositoryItemSpinEdit1.Name = "repositoryItemSpinEdit1";
            // 
            // repositoryItemComboBox5
            // 
            this.repositoryItemComboBox5.AutoHeight = false;
            this.repositoryItemComboBox5.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox5.Name = "repositoryItemComboBox5";
            // 
            // repositoryItemTextEdit1
            // 
            this.repositoryItemTextEdit1.AutoHeight = false;
            this.repositoryItemTextEdit1.DisplayFormat.FormatString = "n0";
            this.repositoryItemTextEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.repositoryItemTextEdit1.EditFormat.FormatString = "n0";
            this.repositoryItemTextEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.repositoryItemTextEdit1.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.None;
            this.repositoryItemTextEdit1.Mask.EditMask = "n0";
            this.repositoryItemTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
            this.repositoryItemTextEdit1.Name = "repositoryItemTextEdit1";
            // 
            // repositoryItemRadioGroup7
            // 
            this.repositoryItemRadioGroup7.Name = "repositoryItemRadioGroup7";
            // 
            // repositoryItemComboBox6
            // 
            this.repositoryItemComboBox6.AutoHeight = false;
            this.repositoryItemComboBox6.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox6.Items.AddRange(new object[] {
            "Nessuna"});
            this.repositoryItemComboBox6.Name = "repositoryItemComboBox6";
            // 
            // repositoryItemCheckedComboBoxEdit3
            // 
            this.repositoryItemCheckedComboBoxEdit3.AutoHeight = false;
            this.repositoryItemCheckedComboBoxEdit3.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemCheckedComboBoxEdit3.Items.AddRange(new DevExpress.XtraEditors.Controls.CheckedListBoxItem[] {
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem("Nessuna", "Nessuna", System.Windows.Forms.CheckState.Unchecked)});
            this.repositoryItemCheckedComboBoxEdit3.Name = "repositoryItemCheckedComboBoxEdit3";
            this.repositoryItemCheckedComboBoxEdit3.ShowButtons = false;
            this.repositoryItemCheckedComboBoxEdit3.ShowPopupCloseButton = false;
            // 
            // repositoryItemCheckEdit3
            // 
            this.repositoryItemCheckEdit3.AutoHeight = false;
            this.repositoryItemCheckEdit3.Name = "repositoryItemCheckEdit3";
            // 
            // repositoryItemTextEdit3
            // 
            this.repositoryItemTextEdit3.AutoHeight = false;
            this.repositoryItemTextEdit3.Name = "repositoryItemTextEdit3";
            // 
            // repositoryItemComboBox8
            // 
            this.repositoryItemComboBox8.AutoHeight = false;
            this.repositoryItemComboBox8.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox8.Items.AddRange(new object[] {
            "A3",
            "A4",
            "A5"});
            this.repositoryItemComboBox8.Name = "repositoryItemComboBox8";
            // 
            // repositoryItemTextEdit4
            // 
            this.repositoryItemTextEdit4.AutoHeight = false;
            this.repositoryItemTextEdit4.Name = "repositoryItemTextEdit4";
            // 
            // repositoryItemComboBox9
            // 
            this.repositoryItemComboBox9.AutoHeight = false;
            this.repositoryItemComboBox9.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox9.Items.AddRange(new object[] {
            "Alta (bassa compressione)",
            "Media (media compressione)",
            "Bassa (alta compressione)"});
            this.repositoryItemComboBox9.Name = "repositoryItemComboBox9";
            // 
            // defaultLookAndFeel1
            // 
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "The Asphalt World";
            // 
            // barEditItem1
            // 
            this.barEditItem1.Caption = "Risoluzione orizzontale (DPI)";
            this.barEditItem1.Edit = this.repositoryItemTextEdit1;
            this.barEditItem1.EditValue = 200;
            this.barEditItem1.Id = 47;
            this.barEditItem1.Name = "barEditItem1";
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.panelControl2);
            this.panelControl1.Controls.Add(this.panelControl4);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 116);
            this.panelControl1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(939, 459);
            this.panelControl1.TabIndex = 11;
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.axScanner1);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl2.Location = new System.Drawing.Point(2, 57);
            this.panelControl2.Margin = new System.Windows.Forms.Padding(0);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(935, 400);
            this.panelControl2.TabIndex = 10;
            // 
            // axScanner1
            // 
            this.axScanner1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.axScanner1.Enabled = true;
            this.axScanner1.Location = new System.Drawing.Point(2, 2);
            this.axScanner1.Name = "axScanner1";
            this.axScanner1.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axScanner1.OcxState")));
            this.axScanner1.Size = new System.Drawing.Size(931, 396);
            this.axScanner1.TabIndex = 0;
            this.axScanner1.EndScan += new System.EventHandler(this.axScanner1_EndScan);
            this.axScanner1.ScanningError += new System.EventHandler(this.axScanner1_ScanningError);
            this.axScanner1.EndAllScan += new System.EventHandler(this.axScanner1_EndAllScan);
            // 
            // panelControl4
            // 
            this.panelControl4.Controls.Add(this.labelControl2);
            this.panelControl4.Controls.Add(this.edImageName);
            this.panelControl4.Controls.Add(this.labelControl1);
            this.panelControl4.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl4.Location = new System.Drawing.Point(2, 2);
            this.panelControl4.Margin = new System.Windows.Forms.Padding(0);
            this.panelControl4.Name = "panelControl4";
            this.panelControl4.Size = new System.Drawing.Size(935, 55);
            this.panelControl4.TabIndex = 11;
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(9, 12);
            this.labelControl2.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(91, 13);
            this.labelControl2.TabIndex = 8;
            this.labelControl2.Text = "Nome file immagine";
            // 
            // edImageName
            // 
            this.edImageName.Location = new System.Drawing.Point(135, 7);
            this.edImageName.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.edImageName.Name = "edImageName";
            this.edImageName.Properties.ReadOnly = true;
            this.edImageName.Size = new System.Drawing.Size(649, 20);
            this.edImageName.TabIndex = 7;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(9, 37);
            this.labelControl1.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(145, 13);
            this.labelControl1.TabIndex = 6;
            this.labelControl1.Text = "Ultima immagine scannerizzata";
            // 
            // barEditItem4
            // 
            this.barEditItem4.Caption = "Formato Pdf";
            this.barEditItem4.Edit = this.repositoryItemComboBox8;
            this.barEditItem4.Id = 76;
            this.barEditItem4.Name = "barEditItem4";
            // 
            // edDPIO
            // 
            this.edDPIO.Caption = "                    ";
            this.edDPIO.Edit = this.repositoryItemTextEdit1;
            this.edDPIO.EditValue = 200;
            this.edDPIO.Id = 47;
            this.edDPIO.Name = "edDPIO";
            // 
            // barStaticItem2
            // 
            this.barStaticItem2.Caption = "Risoluzione verticale (DPI)   ";
            this.barStaticItem2.Id = 56;
            this.barStaticItem2.Name = "barStaticItem2";
            this.barStaticItem2.TextAlignment = System.Drawing.StringAlignment.Near;
            // 
            // ScanMainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(939, 575);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.ribbonControl1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
            this.Name = "ScanMainForm";
            this.Text = "ScanMainForm";
            this.Shown += new System.EventHandler(this.ScanMainForm_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ScanMainForm_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPDFPage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemPopupContainerEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemSpinEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemRadioGroup7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.axScanner1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl4)).EndInit();
            this.panelControl4.ResumeLayout(false);
            this.panelControl4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.edImageName.Properties)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonControl ribbonControl1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private DevExpress.XtraBars.RibbonGalleryBarItem rgbiSkin;
        private DevExpress.XtraBars.BarButtonItem barButtonSelScanner;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup1;
        private DevExpress.XtraBars.BarButtonItem btScan;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup2;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox1;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup3;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit repositoryItemCheckedComboBoxEdit1;
        private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit repositoryItemPopupContainerEdit1;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit repositoryItemCheckedComboBoxEdit2;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup4;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox2;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox3;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup5;
        private DevExpress.XtraBars.BarEditItem rgNumColors;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox4;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup6;
        private DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit repositoryItemSpinEdit1;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox5;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage2;
        private DevExpress.XtraBars.BarEditItem barEditItem1;
        private DevExpress.XtraBars.BarEditItem edDPI;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
        private DevExpress.XtraBars.BarEditItem cbNotInterface;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraBars.BarEditItem RadioGroupPagine;
        private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup7;
        private DevExpress.XtraBars.BarButtonItem btSalvaCfg;
        private DevExpress.XtraBars.BarButtonItem btClearCfg;
        private DevExpress.XtraBars.BarEditItem cbSaveAsPdf;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraBars.BarButtonItem barButtonItemInfo;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup4;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox6;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit repositoryItemCheckedComboBoxEdit3;
        private DevExpress.XtraBars.BarSubItem barSubItem2;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private DevExpress.XtraBars.BarCheckItem barCheckItem1;
        private DevExpress.XtraBars.BarEditItem barEditItem2;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox7;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private DevExpress.XtraEditors.PanelControl panelControl4;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.TextEdit edImageName;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox8;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit3;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit4;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox9;
        private AxSCANNERLib.AxScanner axScanner1;
        private DevExpress.XtraBars.BarEditItem barEditItem4;
        private DevExpress.XtraBars.BarEditItem edDPIO;
        private DevExpress.XtraBars.BarStaticItem barStaticItem2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup6;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup5;
        private DevExpress.XtraBars.BarEditItem barPDFPage;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox cbPDFPage;
        private bool MultipageEnded;

        //Miei
        private string FileToAcquire = "";
        private int thePage = 0;
        private int lvRet = 0;
        private bool isError = false;
        private bool isMultiPageCase2 = false;
        private bool isMultiPage = false;
        private bool IsLocalConfig = false;
        private CDPConfig ConfigAppl = new CDPConfig();

        //Scalatura immagini
        public static System.Drawing.Image ScaleImage(System.Drawing.Image image, int maxWidth, int maxHeight)       
        {            
            System.Drawing.Bitmap newImage = new System.Drawing.Bitmap(maxWidth, maxHeight);             
            System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(newImage);             
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;             
            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality;             
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High;             
            System.Drawing.Rectangle rect = new System.Drawing.Rectangle(0, 0, maxWidth, maxHeight);             
            g.DrawImage(image, rect, 0, 0, image.Width, image.Height, System.Drawing.GraphicsUnit.Pixel);             
            return newImage;       
        }   


        public ScanMainForm(string[] args)
        {
            InitializeComponent();

            //Init Skins
            DevExpress.UserSkins.BonusSkins.Register();
            DevExpress.UserSkins.OfficeSkins.Register();
            DevExpress.Skins.SkinManager.EnableFormSkins();
            this.defaultLookAndFeel1.LookAndFeel.SkinName = "The Asphalt World";


            //Setto le stringe globali
            ribbonPageGroup6.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSelSorgente);
            ribbonPageGroup3.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSettaggioDocum);
            ribbonPageGroup5.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnFile);
            ribbonPage1.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnGenerali);
            ribbonPage2.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSetup);

            barButtonSelScanner.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSelScanner);
            btScan.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnAcquisisci);

            ribbonPageGroup2.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnScanner);
            ribbonPageGroup1.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSkins);

            repositoryItemRadioGroup1.Items[0].Description = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSingPg);
            repositoryItemRadioGroup1.Items[1].Description = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMultiPg);
            repositoryItemRadioGroup1.Items[2].Description = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMultiPgSourc);
            repositoryItemRadioGroup1.Items[3].Description = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMultiPgSourcDup);
            repositoryItemComboBox4.Items[0] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnBianco);
            repositoryItemComboBox4.Items[1] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnToniGrigi);
            repositoryItemComboBox4.Items[2] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMaxColori);
            rgNumColors.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnNumeroColori);
            this.repositoryItemComboBox7.Items[0] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnNessunaComp);
            this.repositoryItemComboBox7.Items[1] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCompLZW);
            this.repositoryItemComboBox7.Items[2] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCCITT3);
            this.repositoryItemComboBox7.Items[3] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCCITT4);
            this.repositoryItemComboBox7.Items[4] = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCompRLE);
            this.barEditItem2.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCompressione);
            this.barStaticItem2.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnResoVerticale);
            this.cbNotInterface.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnNoDialog);
            this.cbSaveAsPdf.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSaveAsPdf);
            this.btSalvaCfg.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSalvaConf);
            this.btClearCfg.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnResetConf);
            this.labelControl2.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnProgrScan);
            this.labelControl1.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnUltImgAcq);
            ribbonPageGroup4.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnInfo);
            this.barButtonItemInfo.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnInfo);
            this.barPDFPage.Caption = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnFormatoPgPdf);

            this.barPDFPage.EditValue = "A4";

            //Inizializzo il file di configurazione

            IsLocalConfig = true;

            //Se esiste la directory personale
            string sPath_TEMP = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\\ZalsaLin\\ScanIns";
            if (System.IO.Directory.Exists(sPath_TEMP) == false)
            {
                //Creo la directory Personale
                System.IO.Directory.CreateDirectory(sPath_TEMP);
                //mi posiziono sulla directory comune
                sPath_TEMP = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\ZalsaLin\\ScanIns";
            }
            else
            //Se la directory esiste devo vedere se il file di configurazione è presente
            //in quel caso la utilizzo altrimenti mi posiziono sulla dir. comune
            {
                if (System.IO.File.Exists(sPath_TEMP + "\\ScanIns.cfg") == false) sPath_TEMP = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\ZalsaLin\\ScanIns";
            }
            //carico la configurazione
            if (System.IO.Directory.Exists(sPath_TEMP) == true)
                if (System.IO.File.Exists(sPath_TEMP + "\\ScanIns.cfg") == true)
                {
                    IsLocalConfig = sPath_TEMP.ToLower().StartsWith(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData).ToLower());
                    ConfigAppl.DeSerialize(sPath_TEMP + "\\ScanIns.cfg");
                    this.defaultLookAndFeel1.LookAndFeel.SkinName = ConfigAppl.GeneralCfg.SkinName;
                    if (ConfigAppl.GeneralCfg.ApplVer < 4300)
                    {
                        if ( ( ConfigAppl.ScanCfg.NumColori.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.BiancoNero)) ) || ( ConfigAppl.ScanCfg.NumColori.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.TintaUnita)) ) )  
                        this.rgNumColors.EditValue = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnToniGrigi);
                        else if ((ConfigAppl.ScanCfg.NumColori.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.TonigGrigi))) || (ConfigAppl.ScanCfg.NumColori.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.ToniDiGrigio))))
                            this.rgNumColors.EditValue = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMaxColori);
                        if ( (ConfigAppl.ScanCfg.TipoCompressione.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.NessunaCompressione))) || (ConfigAppl.ScanCfg.TipoCompressione.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.Lzw_Compression))) || 
                            (ConfigAppl.ScanCfg.TipoCompressione.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.ccitt3Compression))) || (ConfigAppl.ScanCfg.TipoCompressione.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.ccitt4Compression))) || 
                            (ConfigAppl.ScanCfg.TipoCompressione.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rleCompression))) || (ConfigAppl.ScanCfg.TipoCompressione.Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.lzwCompression))))
                            this.barEditItem2.EditValue = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCompLZW);
                        int Ris = ( ( ConfigAppl.ScanCfg.RisOrizzontale) >= (ConfigAppl.ScanCfg.RisVerticale) ? ConfigAppl.ScanCfg.RisOrizzontale : ConfigAppl.ScanCfg.RisVerticale);
                        switch (Ris)
                        {
                            case 96:
                            case 200:
                            case 300:
                            case 600:
                                this.edDPI.EditValue = Ris;
                                break;
                            default:
                                this.edDPI.EditValue = 200;
                                break;
                        }

                    }
                    else
                    {
                        this.rgNumColors.EditValue = ConfigAppl.ScanCfg.NumColori;
                        this.barEditItem2.EditValue = ConfigAppl.ScanCfg.TipoCompressione;
                        this.edDPI.EditValue = ConfigAppl.ScanCfg.DPI;
                        this.barPDFPage.EditValue = ConfigAppl.ScanCfg.PagePdf;
                    }
                    this.RadioGroupPagine.EditValue = ConfigAppl.ScanCfg.TipoScansione;
                    this.cbNotInterface.EditValue = ConfigAppl.ScanCfg.NonMostrareInterfaccia;
                    this.cbSaveAsPdf.EditValue = ConfigAppl.ScanCfg.SalvaInPdf;
                }
                else IsLocalConfig = true;
            else
                IsLocalConfig = true;

            //Se è presente il parametro lo devo assegnare alla variabile FileToAcquire
            if (args.Length == 1)
            {
                if(!System.IO.Path.GetExtension(args[0].ToString()).ToUpper().Equals(".TIF"))
                    FileToAcquire = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(args[0].ToString()), System.IO.Path.GetFileNameWithoutExtension(args[0].ToString()).ToUpper() + ".TIF");
                else 
                    FileToAcquire = args[0].ToString();
                System.Diagnostics.Trace.WriteLine("File to acquire : " + FileToAcquire);     
            }
            else
            {
                FileToAcquire = System.IO.Path.GetTempPath() + "__DPTEMP.TIF";
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtWarning, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnProbF) + FileToAcquire, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
            }

            //Assegno il nome file al control che visualizza l'ultima immagine
            this.edImageName.Text = FileToAcquire;
            //Assegno la stringa che precede il file di configurazione
            this.Text = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnAppTitle);
        }

        private void InitSkinGallery() {
            DevExpress.XtraEditors.SimpleButton skinPaletteDrowDownButton = new DevExpress.XtraEditors.SimpleButton();
            this.rgbiSkin.BeginUpdate();
            foreach (DevExpress.Skins.SkinContainer cnt in DevExpress.Skins.SkinManager.Default.Skins) {
                skinPaletteDrowDownButton.LookAndFeel.SetSkinStyle(cnt.SkinName);
                DevExpress.XtraBars.Ribbon.GalleryItem gi = new DevExpress.XtraBars.Ribbon.GalleryItem();
                int i = 0;
                if (cnt.SkinName.IndexOf("Office") > -1) i = 1;
                else if (!cnt.IsEmbedded) i = 2;
                this.rgbiSkin.Gallery.Groups[i].Items.Add(gi);
                gi.Caption = cnt.SkinName;
                gi.Image = GetSkinImage(skinPaletteDrowDownButton, 32, 17, 2);
                gi.HoverImage = GetSkinImage(skinPaletteDrowDownButton, 70, 36, 5);
                gi.Caption = cnt.SkinName;
                gi.Hint = cnt.SkinName;
                this.rgbiSkin.Gallery.Groups[1].Visible = false;
            }
            this.rgbiSkin.EndUpdate();
        }
        private Bitmap GetSkinImage(DevExpress.XtraEditors.SimpleButton button, int width, int height, int indent) {
            Bitmap bmp = new Bitmap(width, height);
            using (Graphics g = Graphics.FromImage(bmp)) {
                DevExpress.Utils.Drawing.StyleObjectInfoArgs info = new DevExpress.Utils.Drawing.StyleObjectInfoArgs(new DevExpress.Utils.Drawing.GraphicsCache(g));
                info.Bounds = new Rectangle(0, 0, width, height);
                button.LookAndFeel.Painter.GroupPanel.DrawObject(info);
                button.LookAndFeel.Painter.Border.DrawObject(info);
                info.Bounds = new Rectangle(indent, indent, width - indent * 2, height - indent * 2);
                button.LookAndFeel.Painter.Button.DrawObject(info);
            }
            return bmp;
        }
        private void rgbiSkin_Gallery_InitDropDownGallery(object sender, DevExpress.XtraBars.Ribbon.InplaceGalleryEventArgs e) {
            e.PopupGallery.CreateFrom(rgbiSkin.Gallery);
            e.PopupGallery.AllowFilter = false;
            e.PopupGallery.ShowItemText = true;
            e.PopupGallery.ShowGroupCaption = true;
            e.PopupGallery.AllowHoverImages = false;
            foreach (DevExpress.XtraBars.Ribbon.GalleryItemGroup egi in e.PopupGallery.Groups)
                foreach (DevExpress.XtraBars.Ribbon.GalleryItem ei in egi.Items)
                    ei.Image = ei.HoverImage;
            e.PopupGallery.ColumnCount = 2;
            e.PopupGallery.ImageSize = new Size(70, 36);
        }
        private void rgbiSkin_Gallery_ItemClick(object sender, DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs e)
        {
            this.defaultLookAndFeel1.LookAndFeel.SkinName = e.Item.Caption.ToString();
            string sPath_TEMP_ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\ZalsaLin\\ScanIns";
            if (System.IO.Directory.Exists(sPath_TEMP_) == false)
            {
                System.IO.Directory.CreateDirectory(sPath_TEMP_);
            }
            ConfigAppl.GeneralCfg.SkinName = this.defaultLookAndFeel1.LookAndFeel.SkinName;
            ConfigAppl.Serialize(sPath_TEMP_+"\\ScanIns.cfg");
        }

        //Miei Utilities
        private uint ColorToUInt(System.Drawing.Color color)
        {
            return (uint)((color.A << 24) | (color.R << 16) | (color.G << 8) | (color.B << 0));
        }

        private void ScanMainForm_Shown(object sender, System.EventArgs e)
        {
            //Carico la skins
            this.ribbonControl1.SuspendLayout();
            this.InitSkinGallery();
            this.ribbonControl1.ResumeLayout();
            this.ribbonControl1.SelectedPage = ribbonPage1;
            axScanner1.SetBackgroundColor(ColorToUInt(System.Drawing.Color.White));
            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : start application");
        }

        private void ScanMainForm_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
        }

        private void barButtonSelScanner_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            bool Error = false;

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Inizio selezione scanner");

            //Prova selezione dello scanner per libreria TWAIN
            try { lvRet = System.Convert.ToInt32(axScanner1.SelectImageSource()); }
            catch (System.Exception Ex) { System.Windows.Forms.MessageBox.Show(Ex.Message); }

            if (lvRet != 1)
            {
                if (Error == true)
                {
                    new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtInformation, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnOpInt), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);
                    System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : ERRORE : operazione terminata dall'utente");
                }
                else
                {
                    new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.ErrSelScan), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);
                    System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : ERRORE : Durante la selezione dello scanner si e' verificato un errore");
                }
            }
            else
            {
                System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Operazione di selezione scanner effettuata con successo");
            }
            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Fine selezione scanner");
        }

        private System.Drawing.Imaging.ImageCodecInfo GetEncoder(System.Drawing.Imaging.ImageFormat format)
        {
            System.Drawing.Imaging.ImageCodecInfo[] codecs = System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders();

            foreach (System.Drawing.Imaging.ImageCodecInfo codec in codecs)
            {
                if (codec.FormatID == format.Guid)
                {
                    return codec;
                }
            }
            return null;
        }

        private void btScan_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            bool error = false;
            isMultiPage = ((int)RadioGroupPagine.EditValue == 1);
            isMultiPageCase2 = ((int)RadioGroupPagine.EditValue == 2 || (int)RadioGroupPagine.EditValue == 3);

            if (isMultiPage) System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Acquisizione multipagina");
            else if (isMultiPageCase2) System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Acquisizione multipagina da cassetto multi-pagina");
            else System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Acquisizione pagina singola");

            thePage = 1;
            //Eventuali mapping temporanei
            if (this.rgNumColors.EditValue != null)
            {
                if (((string)this.rgNumColors.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnBianco))) axScanner1.PixelType = (short)DPUtil.ePixelType.GrayScale;    //tipo 1
                else if (((string)this.rgNumColors.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnToniGrigi)))    axScanner1.PixelType = (short)DPUtil.ePixelType.Black_White;    //Tipo 0
                else if (((string)this.rgNumColors.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMaxColori)))    axScanner1.PixelType = (short)DPUtil.ePixelType.Color;    //tipol 2
            }

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : numero di colori settato = " + axScanner1.PixelType.ToString());

            if (this.barEditItem2.EditValue != null)
            {
                if (((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnNessunaComp)))
                    axScanner1.TIFCompression = (short)DPUtil.eTiffCompression.ccitt4; //tipo 4 -> ccitt4 
                else if (((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCompLZW)))
                    axScanner1.TIFCompression = (short)DPUtil.eTiffCompression.nocompression; //tipo 0 -> nocompression
                else if (((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCCITT3)))
                    axScanner1.TIFCompression = (short)DPUtil.eTiffCompression.lzwCompression; //tipo 1 -> lzwCompression
                else if (((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCCITT4)))
                    axScanner1.TIFCompression = (short)DPUtil.eTiffCompression.ccitt3; //tipo 2 -> ccitt3
                else if (((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnCompRLE)))
                    axScanner1.TIFCompression = (short)DPUtil.eTiffCompression.rleCompression; //tipo 3 -> rleCompression
            }

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : tipo di compressione settata = " + axScanner1.TIFCompression.ToString());

            //Setto i DPI richiesti
            if (System.Convert.ToInt32(this.edDPI.EditValue) > 0)
                axScanner1.DPI = System.Convert.ToInt16(this.edDPI.EditValue);
            else
                axScanner1.DPI = 200;

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : risoluzione " + axScanner1.DPI.ToString() + " DPI");


            //Setto la Visualizzazione o meno dell'interfaccia utente
            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : mostra interfaccia utente = " + ((!((bool)this.cbNotInterface.EditValue)).ToString()));
            axScanner1.ShowTwainUI = !(bool)this.cbNotInterface.EditValue;

            //Se richiesto pdf devo operare mapping
            if ((bool)cbSaveAsPdf.EditValue == true)
                FileToAcquire = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(FileToAcquire), System.IO.Path.GetFileNameWithoutExtension(FileToAcquire).ToUpper() + ".PDF");

            //Se già ripulisco tutto
            axScanner1.DeleteAllPages();

            if (isMultiPageCase2)
            {
                axScanner1.FeederEnabled = true;

                //Fronte Retro attivo/disattivo
                if ((int)RadioGroupPagine.EditValue == 3)
                    axScanner1.DuplexEnabled = true;
                else
                    axScanner1.DuplexEnabled = false;
                
                axScanner1.Scan();
            }
            else if (axScanner1.Scan() != 1)
            {
                isError = true;
                System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : ERRORE : Durante il salvataggio dell'immagine si è verificato un errore");
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrMultipg), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
            }
        }

        private void repositoryItemComboBox4_SelectedIndexChanged(object sender, EventArgs e)
        {
            DevExpress.XtraEditors.ComboBoxEdit cb = sender as DevExpress.XtraEditors.ComboBoxEdit;
            if (cb == null) return;
            if(((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnNessunaComp)) || ((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnLZW)) || ((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnRLE))) 
            { }
            else if(((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnJpeg)) || ((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnPackBits)) || ((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnZlib)))
            {
                if (cb.SelectedIndex != 0)
                {
                    new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrComb), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
                }
            }
            else if(((string)this.barEditItem2.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.NessunaCompressione)))
            {
                if ((cb.SelectedIndex != 2) && (cb.SelectedIndex != 5))
                {
                    new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrComb), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
                }
            }
        }

        private void barButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                string sPath_TEMP_;
                if (this.IsLocalConfig == true)
                    sPath_TEMP_ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\\ZalsaLin\\ScanIns";
                else
                    sPath_TEMP_ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\ZalsaLin\\ScanIns";
                if (System.IO.Directory.Exists(sPath_TEMP_) == false)
                {
                    System.IO.Directory.CreateDirectory(sPath_TEMP_);
                }
                ConfigAppl.GeneralCfg.SkinName = this.defaultLookAndFeel1.LookAndFeel.SkinName;
                ConfigAppl.ScanCfg.TipoScansione = (int)this.RadioGroupPagine.EditValue;
                ConfigAppl.ScanCfg.NumColori = (string)this.rgNumColors.EditValue;
                ConfigAppl.ScanCfg.TipoCompressione = (string)this.barEditItem2.EditValue;

                ConfigAppl.ScanCfg.DPI = System.Convert.ToInt32(this.edDPI.EditValue);
                ConfigAppl.ScanCfg.NonMostrareInterfaccia = (bool)this.cbNotInterface.EditValue;
                ConfigAppl.ScanCfg.SalvaInPdf = (bool)this.cbSaveAsPdf.EditValue;
                ConfigAppl.ScanCfg.PagePdf = this.barPDFPage.EditValue.ToString();
                ConfigAppl.Serialize(sPath_TEMP_ + "\\ScanIns.cfg");
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtInformation, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSalvaConfOk), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
            }
            catch (System.Exception Ex)
            {
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnSalvaConfErr), "", Ex.Message, this.defaultLookAndFeel1.LookAndFeel.SkinName);        
            }
        }

        private void btClearCfg_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                string sPath_TEMP_ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\\ZalsaLin\\ScanIns";
                if (System.IO.Directory.Exists(sPath_TEMP_) == true)
                {
                    if (System.IO.File.Exists(sPath_TEMP_ + "\\ScanIns.cfg") == true)
                        System.IO.File.Delete(sPath_TEMP_ + "\\ScanIns.cfg");
                }
                string sPath_LOCAL_ = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\\ZalsaLin\\ScanIns";
                if (System.IO.File.Exists(sPath_LOCAL_ + "\\ScanIns.cfg") == true)
                    System.IO.File.Delete(sPath_LOCAL_ + "\\ScanIns.cfg");
                this.RadioGroupPagine.EditValue = 0;
                this.rgNumColors.EditValue = Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMaxColori);
                this.barEditItem2.EditValue = Utilities.DPMsgRead((int)DPMsg_ScanIns.ccitt3Compression);
                this.edDPIO.EditValue = 200;
                this.edDPI.EditValue = 200;
                this.cbNotInterface.EditValue = false;
                this.cbSaveAsPdf.EditValue = false;
                this.barEditItem4.EditValue = "A4";
                this.barPDFPage.EditValue = Utilities.DPMsgRead((int)DPMsg_ScanIns.Pg_A4);
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtInformation, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnEliminaConf), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
            }
            catch (System.Exception Ex)
            {
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnEliminaConfErr), "", Ex.Message, this.defaultLookAndFeel1.LookAndFeel.SkinName);        
            }
        }

        private void barButtonItemInfo_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            InfoF FormInfo = new InfoF(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnAppTitle), this.defaultLookAndFeel1.LookAndFeel.SkinName);
            FormInfo.ShowDialog();
            FormInfo.Dispose();
            FormInfo = null;
        }

        private void repositoryItemComboBox7_SelectedIndexChanged(object sender, EventArgs e)
        {
            DevExpress.XtraEditors.ComboBoxEdit cb = sender as DevExpress.XtraEditors.ComboBoxEdit;
            if (cb == null) return;
            switch (cb.SelectedIndex)
            {
                case 4:
                case 5:
                case 6:
                    if( !((string)this.rgNumColors.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnBianco)) )
                        new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrComb), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
                    break;
                case 0://sender = Nessuna
                    break;
                case 2:
                case 3:
                    break;
                case 1:
                    if (!((string)this.rgNumColors.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.TintaUnita))&& !((string)this.rgNumColors.EditValue).Equals(Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMaxColori)))
                        new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrComb), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);        
                    break;
                default:
                    break;
            }
        }

        private void axScanner1_EndScan(object sender, EventArgs e)
        {

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : Salvataggio immagine effettuato con successo pg." + axScanner1.TotalPage.ToString());
            isError = false;

            if (isMultiPage)
            {
                axScanner1.SetActivePageNo(axScanner1.TotalPage);
                axScanner1.Redraw();
                if (new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtConfirmation, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnMultiPgChk), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName).DialogResult == System.Windows.Forms.DialogResult.Yes)
                {
                    MultipageEnded = false;
                    if (axScanner1.Scan() != 1)
                    {
                        isError = true;
                        System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : ERRORE : Durante il salvataggio dell'immagine si è verificato un errore");
                        new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrMultipg), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);                
                    }
                }
                else
                    MultipageEnded = true;
            }
        }

        void SaveFile()
        {
            bool lvResult = false;
            axScanner1.View = (short)DPUtil.eViewType.VIEW_ACTUALSIZE;
            try
            {
                if (System.IO.Path.GetExtension(FileToAcquire).ToLower().Equals(".pdf"))
                { lvResult = axScanner1.SaveAllPage2PDF(FileToAcquire, true, (short)DPUtil.ePageView.PageViewStandard); }
                else if (System.IO.Path.GetExtension(FileToAcquire).ToLower().Equals(".tif"))
                {
                    lvResult = axScanner1.SaveAllPage2TIF(FileToAcquire, true, (short)DPUtil.ePageView.PageViewStandard);
                }
                if (lvResult)
                {
                    if (MultipageEnded == true || isMultiPage == false)
                    {
                        System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff]") + " ScanIns.exe : salvataggio file " + FileToAcquire + " eseguito correttamente.");
                        Application.Exit();
                    }
                }
                else
                {
                    System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff]") + " ScanIns.exe : salvataggio file " + FileToAcquire + " fallito.");
                    new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrCreaDoc) + Environment.NewLine + FileToAcquire + Environment.NewLine + Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnDtap), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);
                }
            }
            catch (Exception ex)
            {
                if (MultipageEnded == true || isMultiPage == false)
                {
                    System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff]") + " ScanIns.exe : salvataggio file " + FileToAcquire + " fallito. " + ex.Message);
                    new DPSExceptDlgEx( DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrCreaDoc) + Environment.NewLine + FileToAcquire + Environment.NewLine + Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnDtap), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), ex.Message, this.defaultLookAndFeel1.LookAndFeel.SkinName);
                }
            }
        }

            private void axScanner1_EndAllScan(object sender, EventArgs e)
            {
                 if (!this.isMultiPage || this.MultipageEnded == true) SaveFile();
            }

            private void axScanner1_ScanningError(object sender, EventArgs e)
            {
                isError = true;
                System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("[dd/MM/yyyy HH:mm:ss.fff] ") + "ScanIns.exe : ERRORE : Durante il salvataggio dell'immagine si è verificato un errore");
                new DPSExceptDlgEx(DPSExceptDlgEx.DPSDlgType.dtError, Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnErrMultipg), Utilities.DPMsgRead((int)DPMsg_ScanIns.rgbtnTitle), "", this.defaultLookAndFeel1.LookAndFeel.SkinName);
            }

    }
}
