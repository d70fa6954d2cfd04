/*
 * Declares the state of a DevExpress ribbon window: a data module, a culture, a set of message
 * strings, working lists and dictionaries, a flag and value pair, screen measurements, and the
 * designer-created controls. Those controls include tree lists on tab pages, ribbon filter
 * editors, chart and layout controls, printing links, and SolraLix SMTP, IMAP and mail-message
 * components. Because MainForm is partial, every declaration of the class shares these fields, and
 * the designer container owns the controls for disposal. The platform imports bring in user32
 * calls to find windows, bring one to the front and re-parent it, and a gdi32 call to read device
 * capabilities.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using System.Data.SqlClient;

using Ionic.Zip;

using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;

using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Columns;

using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraBars.Docking2010.Customization;
using DevExpress.XtraTreeList.Data;

using DevExpress.XtraEditors.Repository;

using AlmeDex.OBVARIX.DashBoard.Common;
using System.Timers;
using AlmeDex.OBVARIX.Database;
using System.Security.Policy;
using SolraLix;
using DevExpress.XtraCharts;
using DevExpress.Office.Layout;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
	public partial class MainForm : RibbonForm
	{
		#region Global Variables

		/// <summary>
		/// This is held as a field so that every handler of the form reaches the same DataModule
		/// instance. It has no initializer, so it is null until assigned and any member access
		/// before then throws NullReferenceException.
		/// </summary>
		private DataModule dmodule;

		/// <summary>
		/// None of these message strings has an initializer, so each is null until assigned.
		/// Keeping them as fields lets the text be set in one place and read by any handler of the
		/// form.
		/// </summary>
		private string DBConnectionErrorMsg;
		private string FieldsNotSet;
		private string TableInsertError;
		private string TableInsertOK;
		private string ADataNotValid;

		/// <summary>
		/// Like the group above, these start as null. C# string concatenation treats null as empty,
		/// so a message built as one of these plus other text yields only the other text while the
		/// field is unset.
		/// </summary>
		private string MoreItemCheckedContinueQuestion;
		private string NoAttachFound;
		private string ErrorReadingXML;
		private string ErrorOpeningXML;
		private string ErrorGettingAttach;
		private string NoNodeSelected;

		private string InvoiceNotFound;
		private string MultipleInvoiceFound;

		/// <summary>
		/// A CultureInfo decides how numbers and dates are formatted and parsed when it is passed
		/// to ToString or Parse. While this field is null, passing it to those IFormatProvider
		/// overloads falls back to the current thread culture.
		/// </summary>
		private System.Globalization.CultureInfo cul;

		/// <summary>
		/// These lists are created elsewhere, and each stays null until it is assigned.
		/// </summary>
		private List<String> AttachedFiles;
		/// <summary>
		/// This field is declared among the form's own fields rather than with the designer
		/// controls, so it is null until code creates it. A RepositoryItemCheckEdit describes a
		/// check box editor that one or many cells can share.
		/// </summary>
		private RepositoryItemCheckEdit checkEditSelectAll;

		/// <summary>
		/// This field is public and starts at 0, so code outside the form can read or set it.
		/// </summary>
		public int MenuId = 0;

		/// <summary>
		/// A List keeps insertion order and accepts duplicate DBTableObj entries, and this one is
		/// null until assigned.
		/// </summary>
		private List<DBTableObj> regIVAlist;
		/// <summary>
		/// MailAttachName and MailReport are both null until assigned, so code that reads one of
		/// them has to run after the assignment.
		/// </summary>
		private string MailAttachName;
		private SendMailReport MailReport;
		/// <summary>
		/// These fields have no access modifier, so they are private, which is the C# default for
		/// class members.
		/// </summary>
		CFilterValue filterValue;
		CSignTools signTools;

		/// <summary>
		/// A List keeps duplicates, so calling Remove with a name that was added twice drops only
		/// its first occurrence.
		/// </summary>
		List<string> tmpFileName;

		/// <summary>
		/// Because this is a field rather than a local, the same progress window can be reached
		/// from more than one handler, for example to update it in one place and close it in
		/// another.
		/// </summary>
		ProgressForm progressForm;

		/// <summary>
		/// This handle is stored as uint, while the window imports take IntPtr. Any use with them
		/// needs an explicit conversion.
		/// </summary>
		public uint ParentHandle;

		/// <summary>
		/// These dictionaries are created elsewhere. They stay null until assigned, so any use
		/// before that throws.
		/// </summary>
		private Dictionary<string, object> SearchReturnValue;

		/// <summary>
		/// A Dictionary holds one value per key. Add with a key that is already present throws
		/// ArgumentException, while assigning through the indexer replaces the stored value.
		/// </summary>
		private Dictionary<string, string> RenamedFiles;

		/// <summary>
		/// This flag and StatusValueBySummary act as a pair. The status value is meaningful only
		/// while the flag is true, and it starts empty with the flag false.
		/// </summary>
		private bool IsStatusSetBySummary = false;
		/// <summary>
		/// This is initialized to an empty string rather than null, so reading it while the flag is
		/// false yields empty text instead of a null reference.
		/// </summary>
		private string StatusValueBySummary = "";

		/// <summary>
		/// These screen fields are kept together as one set of display measurements. Each value is
		/// meaningful only after it has been filled in from the same screen.
		/// </summary>
		bool OpenOnSecondaryScreen;
		/// <summary>
		/// These are dots per inch on each axis. For example, at 144 DPI a one-inch span is 144
		/// pixels, which is 1.5 times the Windows default of 96.
		/// </summary>
		float dpiX;
		float dpiY;
		/// <summary>
		/// When both heights come from the same screen, their ratio is its scaling factor. For
		/// example, a logical height of 720 and a physical height of 1080 give 1080 / 720 = 1.5.
		/// Both are ints with no initializer, so each reads as 0 until filled, and dividing by an
		/// unfilled logical height would throw DivideByZeroException in integer arithmetic.
		/// </summary>
		int LogicalScreenHeight;
		int PhysicalScreenHeight;

		/// <summary>
		/// This is an int with no initializer, so it reads as 0 until it is assigned.
		/// </summary>
		int ActionChangeStatusContabOnRedInvioce;
		#endregion

		#region Designer Controls

		/// <summary>
		/// The designer container holds the components created against it, and disposing it
		/// releases them. This field must therefore stay the one passed to those components.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// The RibbonControl hosts the ribbon pages, page groups and bar items declared in this
		/// region. A RibbonForm draws the ribbon merged into its title area when its Ribbon
		/// property refers to one.
		/// </summary>
		private DevExpress.XtraBars.Ribbon.RibbonControl ribbon;
		private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageFncSelect;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupSetup;
		private DevExpress.XtraBars.Ribbon.RibbonStatusBar ribbonStatusBar;
		private DevExpress.XtraBars.BarButtonItem barBTconfigPEC;
		private DevExpress.XtraEditors.PanelControl panelControl1;
		/// <summary>
		/// A FlyoutPanel is a popup panel that is shown and hidden on demand over its owner. Its
		/// content is hosted in a FlyoutPanelControl child, which is why each FlyoutPanel field
		/// here is followed by one.
		/// </summary>
		private DevExpress.Utils.FlyoutPanel panelCfgPEC;
		private DevExpress.Utils.FlyoutPanelControl flyoutPanelControl1;
		private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox repositoryItemImageComboBox1;
		/// <summary>
		/// A tree list look-up editor carries its own TreeList that draws its drop-down. That is
		/// why a TreeList field follows each such repository item, here and again at
		/// repositoryItemTreeListLookUpEdit2.
		/// </summary>
		private DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit repositoryItemTreeListLookUpEdit1;
		private DevExpress.XtraTreeList.TreeList repositoryItemTreeListLookUpEdit1TreeList;
		/// <summary>
		/// A BarCheckItem toggles its Checked state on its own. Two of them become mutually
		/// exclusive only through a shared GroupIndex or through handler code.
		/// </summary>
		private DevExpress.XtraBars.BarCheckItem cbItalian;
		private DevExpress.XtraBars.BarCheckItem cbEng;
		/// <summary>
		/// The gallery lists the available DevExpress skins. Picking one restyles every control
		/// that follows the default look-and-feel, which defaultLookAndFeel1 further down also
		/// governs.
		/// </summary>
		private DevExpress.XtraBars.SkinRibbonGalleryBarItem skinRibbonGalleryBarItem1;
		private DevExpress.XtraBars.BarButtonItem btInfo;
		private DevExpress.Utils.FlyoutPanel flyoutPanelInfo;
		private DevExpress.Utils.FlyoutPanelControl flyPanelInfo;
		private DevExpress.XtraEditors.LabelControl lApplVer;
		private DevExpress.XtraEditors.LabelControl lApplName;
		private DevExpress.XtraEditors.PictureEdit pictureEdit1;
		/// <summary>
		/// The two tab pages hold parallel sets of editors marked with suffixes 1 and 2. Each set
		/// has its own user, password, SMTP and IMAP host and port fields, so the two sets of mail
		/// settings can be edited independently.
		/// </summary>
		private DevExpress.XtraTab.XtraTabControl tabControlEmail;
		private DevExpress.XtraTab.XtraTabPage tabMailDitta;
		private DevExpress.XtraEditors.LabelControl lPwdMail1;
		/// <summary>
		/// A TextEdit shows its text in clear unless its properties set a password character or ask
		/// for the system one.
		/// </summary>
		private DevExpress.XtraEditors.TextEdit edMailPwd1;
		private DevExpress.XtraEditors.LabelControl lUserMail1;
		private DevExpress.XtraEditors.TextEdit edMailUser1;
		private DevExpress.XtraEditors.GroupControl groupControlMailServer1;
		/// <summary>
		/// A SpinEdit holds its value as decimal, so using it as a port number needs a conversion
		/// to int. TCP ports range from 0 to 65535.
		/// </summary>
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
		private DevExpress.XtraEditors.SpinEdit edSmtpPort2;
		private DevExpress.XtraEditors.LabelControl lPortSmtp2;
		private DevExpress.XtraEditors.LabelControl lSmtp2;
		private DevExpress.XtraEditors.TextEdit edSmtp2;
		private DevExpress.XtraEditors.SpinEdit edImapPort2;
		private DevExpress.XtraEditors.LabelControl lPortImap2;
		private DevExpress.XtraEditors.LabelControl lImap2;
		private DevExpress.XtraEditors.TextEdit edImap2;
		private DevExpress.XtraEditors.GroupControl groupControlMailSDI;
		private DevExpress.XtraEditors.LabelControl lSDIPrimoInvio;
		private DevExpress.XtraEditors.TextEdit edSDIPec1Invio;
		private DevExpress.XtraEditors.LabelControl lSDIStandard;
		private DevExpress.XtraEditors.TextEdit edSDIPecStd;
		/// <summary>
		/// Each mail settings page has one of these check editors, matching the 1 and 2 suffixes of
		/// the editors above.
		/// </summary>
		private DevExpress.XtraEditors.CheckEdit cbDelMsgSrv1;
		private DevExpress.XtraEditors.CheckEdit cbDelMsgSrv2;
		/// <summary>
		/// The tab pages and tree lists in this region are declared with matching names, such as
		/// xtraTabFattRicevute with treeListFattRicevute and xtraTabNotifiche with
		/// treeListNotifiche.
		/// </summary>
		private DevExpress.XtraTab.XtraTabControl tabControlMain;
		private DevExpress.XtraTab.XtraTabPage xTabFirmaFatt;
		private DevExpress.XtraTab.XtraTabPage xTabInviaFatt;
		/// <summary>
		/// A TreeList shows its rows as nodes with columns. A TreeListColumn appears in a tree list
		/// only once it is in that list's Columns collection and is visible.
		/// </summary>
		private DevExpress.XtraTreeList.TreeList treeListFirmaFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colValidata;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFirmata;
		private DevExpress.XtraBars.BarButtonItem btCheckXML;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageFirma;
		private DevExpress.XtraBars.BarButtonItem barButtonFirma;
		private DevExpress.XtraBars.BarButtonItem barButtonViewFIle;
		private DevExpress.XtraBars.BarButtonItem barButtonViewAttach;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colData;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumero;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colCessComm;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTotale;
		/// <summary>
		/// An ImageList serves images by index, so anything that picks an icon by number depends on
		/// the order of images in it. Inserting an image shifts every later index by one.
		/// </summary>
		private System.Windows.Forms.ImageList imageList1;
		private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageSelectionFilter;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
		private DevExpress.XtraBars.BarButtonItem btApplyFilter;
		/// <summary>
		/// A BarEditItem keeps its value in EditValue as an object, shaped by the repository item
		/// declared next to it. While a date editor is unset its EditValue is null, so reading it
		/// as a DateTime needs a null check first.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem edDaData;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit1;
		private DevExpress.XtraBars.BarEditItem edAData;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit2;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit1;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit2;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit3;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit4;
		private DevExpress.XtraEditors.Repository.RepositoryItemBreadCrumbEdit repositoryItemBreadCrumbEdit1;
		private DevExpress.XtraBars.BarStaticItem lAData;
		private DevExpress.XtraBars.BarStaticItem lDaData;
		/// <summary>
		/// Its EditValue is whatever text was typed, so turning it into a number needs parsing. An
		/// empty string makes int.Parse throw, while int.TryParse returns false instead.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem edDaNumero;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit5;
		private DevExpress.XtraBars.BarEditItem edANumero;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit6;
		private DevExpress.XtraBars.BarStaticItem lDaNumero;
		private DevExpress.XtraBars.BarStaticItem lANumero;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
		private DevExpress.XtraBars.BarButtonItem btClearFilter;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup4;
		private DevExpress.XtraEditors.Repository.RepositoryItemTreeListLookUpEdit repositoryItemTreeListLookUpEdit2;
		private DevExpress.XtraTreeList.TreeList repositoryItemTreeListLookUpEdit2TreeList;
		private DevExpress.XtraBars.BarCheckItem cbRedStatus;
		private DevExpress.XtraBars.BarCheckItem cbGreenStatus;
		private DevExpress.XtraBars.BarStaticItem lStatus;
		private DevExpress.XtraBars.BarStaticItem lRagSoc;
		/// <summary>
		/// A RepositoryItemComboBox accepts free text unless its TextEditStyle is
		/// DisableTextEditor, so the value read back need not be one of the listed items.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem cbStatus;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repCbStatus;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit7;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup5;
		private DevExpress.XtraBars.BarStaticItem lMaxNumRec;
		private DevExpress.XtraBars.BarEditItem barEditItem1;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit8;
		/// <summary>
		/// As with the port editors, the spin value comes back as decimal. MinValue and MaxValue
		/// bound what can be entered, and when the two are equal the editor applies no limit.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem barEditMaxNumRecord;
		private DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit edMaxNumRecord;
		/// <summary>
		/// A button editor raises ButtonClick for its side buttons separately from text changes, so
		/// an action can start from the button without the text being altered.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem edRagSoc;
		private DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit repositoryItemButtonEdit1;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit9;
		/// <summary>
		/// This is a second ImageList, kept apart from imageList1, so its indexes count from zero
		/// independently of that list.
		/// </summary>
		private System.Windows.Forms.ImageList imageNodeState;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colVoid;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIDN_FATT;
		private DevExpress.Utils.FlyoutPanel flyoutPanelShowAttachs;
		private DevExpress.Utils.FlyoutPanelControl flyoutPanelShowAttach;
		private DevExpress.XtraBars.BarButtonItem btSettings;
		private DevExpress.Utils.FlyoutPanel flyoutSettings;
		private DevExpress.Utils.FlyoutPanelControl flyoutPanelControl2;
		/// <summary>
		/// This item is typed as a print-preview static item but derives from BarStaticItem, so it
		/// takes a Caption like the other status bar labels.
		/// </summary>
		private DevExpress.XtraPrinting.Preview.PrintPreviewStaticItem lStatusBarFilter;
		private DevExpress.XtraEditors.Repository.RepositoryItemProgressBar repositoryItemProgressBar1;
		private DevExpress.XtraEditors.Repository.RepositoryItemZoomTrackBar repositoryItemZoomTrackBar1;
		private DevExpress.XtraBars.BarButtonItem btInvoiceDatails;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGestione;
		private AttachsFormCtrl attachsFormCtrl1;
		private SolraLix.SMTPServer smtpServer;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colRegIva;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTipo;
		private DevExpress.XtraBars.BarStaticItem barStaticItem2;
		/// <summary>
		/// Two combo box repository items are declared next to this editor, but a BarEditItem uses
		/// only the one set in its Edit property at any time.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem barEditRegIva;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox1;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox cbRegIva;
		/// <summary>
		/// Columns with generic names such as treeListColumn1 show data according to their
		/// FieldName. Their display order can change when the user moves columns, so finding a
		/// column by its position is not stable.
		/// </summary>
		private DevExpress.XtraTreeList.TreeList treeListInvioFE;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn1;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFirmata2;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colInviata;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn4;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn5;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn6;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn7;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn8;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn9;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn2;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn10;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit10;
		private DevExpress.XtraBars.BarButtonItem btSendEmail;
		private DevExpress.XtraTab.XtraTabPage xtraTabNotifiche;
		private DevExpress.XtraTab.XtraTabPage xtraTabFattRicevute;
		private DevExpress.XtraTreeList.TreeList treeListFattRicevute;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn3;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colStatoDaContFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colStatoContFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDtFatFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumFatFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colRegIvaFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTipoFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFornFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTotFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumProtFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn20;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit11;
		private DevExpress.XtraTab.XtraTabPage xtraTabFattInviareB2G;
		private DevExpress.XtraBars.BarButtonItem btContabilizza;
		private DevExpress.XtraBars.BarButtonItem btRiattiva;
		private DevExpress.XtraTreeList.TreeList treeListFattInvioPA;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn11;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn22;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn23;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn24;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn25;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn26;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn27;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn28;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn29;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn30;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn31;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit12;
		private SolraLix.IMAPServer imapServer;
		private DevExpress.XtraBars.BarButtonItem btRiceviEmail;
		private DevExpress.XtraBars.BarButtonItem btRevisioneDoc;
		private DevExpress.XtraBars.BarButtonItem btRevisionePNIVA;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDtProtFR;
		private DevExpress.XtraTreeList.TreeList treeListNotifiche;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNull;
		private DevExpress.XtraTreeList.Columns.TreeListColumn cDataNotifica;
		private DevExpress.XtraTreeList.Columns.TreeListColumn cTipoNotifica;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumFat;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataFatNotif;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colRegIvaNotif;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIDNotif;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit13;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colStatusNotif;
		private DevExpress.XtraBars.BarStaticItem lnotused;
		private DevExpress.XtraBars.BarEditItem barEditItem2;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit3;
		private DevExpress.XtraBars.BarStaticItem barStaticItem4;
		private DevExpress.XtraBars.BarEditItem barEditItem3;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit4;
		private DevExpress.XtraBars.BarStaticItem lnotused2;
		private DevExpress.XtraBars.BarEditItem barEditItem4;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit5;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup6;
		private DevExpress.XtraBars.BarButtonItem barButtonItem1;
		private DevExpress.XtraBars.BarStaticItem barStaticItem3;
		/// <summary>
		/// A BarButtonGroup lays out the items linked into it side by side within a ribbon group,
		/// so a label and an editor can share one row.
		/// </summary>
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup1;
		/// <summary>
		/// This is a second pair of date bounds with its own editors. Its values are separate from
		/// edDaData and edAData, so each range has to be read from its own items.
		/// </summary>
		private DevExpress.XtraBars.BarStaticItem lDaDataRicez;
		private DevExpress.XtraBars.BarEditItem edDaDataRicez;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit6;
		private DevExpress.XtraBars.BarStaticItem lADataRicez;
		private DevExpress.XtraBars.BarEditItem edADataRicez;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit7;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupDataRicez;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup2;
		private DevExpress.XtraBars.BarStaticItem barStaticItem7;
		private DevExpress.XtraBars.BarStaticItem barStaticItem8;
		private DevExpress.XtraBars.BarEditItem barEditItem7;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit8;
		private DevExpress.XtraBars.BarEditItem barEditItem8;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit9;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIntestNotif;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTotaleNotif;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNomeXmlNotif;
		private DevExpress.XtraBars.BarButtonItem btElaboraNotifica;
		private DevExpress.XtraBars.BarButtonItem btVisualizzaNotifica;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataRicSDINotif;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataConsegnaSDINotif;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataMessaADisposizioneNotif;
		private DevExpress.XtraBars.BarButtonItem btLegenda;
		private DevExpress.Utils.FlyoutPanel flyoutLegend;
		private DevExpress.Utils.FlyoutPanelControl flyoutPanelLegend;
		/// <summary>
		/// The legend holds three parallel sets of colour labels and PictureEdits, with no suffix,
		/// suffix 2 and suffix 3, plus one TextEdit per set. labelPurpleGreen2 and labelBlueX with
		/// their pictures exist in a single set only.
		/// </summary>
		private DevExpress.XtraEditors.LabelControl labelFlag1;
		private DevExpress.XtraEditors.LabelControl labelFlag2;
		private DevExpress.XtraEditors.LabelControl labelBlack2;
		private DevExpress.XtraEditors.LabelControl labelPurple2;
		private DevExpress.XtraEditors.LabelControl labelBlue2;
		private DevExpress.XtraEditors.LabelControl labelGreen2;
		private DevExpress.XtraEditors.LabelControl labelRed2;
		private DevExpress.XtraEditors.LabelControl labelYellow2;
		private DevExpress.XtraEditors.LabelControl labelGray2;
		private DevExpress.XtraEditors.TextEdit edSendError2;
		private DevExpress.XtraEditors.PictureEdit pictureBlack2;
		private DevExpress.XtraEditors.PictureEdit picturePurple2;
		private DevExpress.XtraEditors.PictureEdit pictureBlue2;
		private DevExpress.XtraEditors.PictureEdit pictureGreen2;
		private DevExpress.XtraEditors.PictureEdit pictureRed2;
		private DevExpress.XtraEditors.PictureEdit pictureYellow2;
		private DevExpress.XtraEditors.PictureEdit pictureGray2;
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
		private DevExpress.XtraBars.BarButtonItem btCheckAsOK;
		private DevExpress.XtraBars.BarButtonItem btContabChangeStatus;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup7;
		/// <summary>
		/// A check editor in a bar item reports its state through EditValue, which stays null until
		/// the item is first set.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem barSoloPA;
		private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFEUPDCOUNT;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFEPAUPDCOUNT;
		private DevExpress.XtraBars.BarButtonItem btResetSendStatus;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFEPAEsito;
		private DevExpress.XtraEditors.LabelControl labelFlag3;
		private DevExpress.XtraEditors.LabelControl labelBlack3;
		private DevExpress.XtraEditors.LabelControl labelPurple3;
		private DevExpress.XtraEditors.LabelControl labelBlue3;
		private DevExpress.XtraEditors.LabelControl labelGreen3;
		private DevExpress.XtraEditors.LabelControl labelRed3;
		private DevExpress.XtraEditors.LabelControl labelYellow3;
		private DevExpress.XtraEditors.LabelControl labelGray3;
		private DevExpress.XtraEditors.TextEdit edSendError3;
		private DevExpress.XtraEditors.PictureEdit pictureBlack3;
		private DevExpress.XtraEditors.PictureEdit picturePurple3;
		private DevExpress.XtraEditors.PictureEdit pictureBlue3;
		private DevExpress.XtraEditors.PictureEdit pictureGreen3;
		private DevExpress.XtraEditors.PictureEdit pictureRed3;
		private DevExpress.XtraEditors.PictureEdit pictureYellow3;
		private DevExpress.XtraEditors.PictureEdit pictureGray3;
		private DevExpress.XtraBars.BarButtonItem btExportXML;
		/// <summary>
		/// SelectedPath is meaningful only after ShowDialog returns DialogResult.OK, and a
		/// cancelled dialog leaves no new choice.
		/// </summary>
		private DevExpress.XtraEditors.XtraFolderBrowserDialog xtraFolderBrowserDialog1;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDtRicFR;
		private DevExpress.XtraBars.BarButtonItem btRefreshGrid;
		private DevExpress.XtraBars.BarButtonItem btShowLogImportFE;
		private DevExpress.XtraBars.BarButtonItem btSaveGrid2;
		/// <summary>
		/// A PopupMenu shows its linked items only when ShowPopup is called with a screen point, or
		/// when it is attached as a control's context menu.
		/// </summary>
		private DevExpress.XtraBars.PopupMenu popupMenu1;
		private DevExpress.XtraBars.BarStaticItem barStaticItem5;
		private DevExpress.XtraBars.BarStaticItem barStaticItem6;
		private DevExpress.XtraBars.BarStaticItem barStaticItem9;
		/// <summary>
		/// As with the folder dialog, FileName holds the chosen path only after ShowDialog returns
		/// DialogResult.OK.
		/// </summary>
		private DevExpress.XtraEditors.XtraSaveFileDialog xtraSaveFileDialog1;
		private DevExpress.XtraEditors.LabelControl labelPurpleGreen2;
		private DevExpress.XtraEditors.PictureEdit picturePurpleGreen2;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup3;
		private DevExpress.XtraBars.BarButtonItem barButtonItem2;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup4;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup5;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup6;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup7;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup8;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup9;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup10;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup11;
		private DevExpress.XtraBars.BarButtonGroup barButtonGroup12;
		private DevExpress.XtraBars.BarButtonItem barButtonItem3;
		private DevExpress.XtraBars.BarStaticItem barStaticItem1;
		/// <summary>
		/// These static items are status bar captions. A BarStaticItem shows only its Caption text,
		/// so a count has to be turned into a string first, for example 42 becomes "42".
		/// </summary>
		private DevExpress.XtraBars.BarStaticItem lStatusBarTOTFE;
		private DevExpress.XtraBars.BarStaticItem lStatusBarFETOSEND;
		private DevExpress.XtraBars.BarEditItem barEditItem5;
		private DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit repositoryItemPictureEdit1;
		private DevExpress.XtraBars.BarButtonItem barButtonItem4;
		private DevExpress.XtraBars.BarButtonItem barButtonItem5;
		private DevExpress.XtraBars.BarStaticItem lStatusBarTOTFR;
		private DevExpress.XtraBars.BarButtonItem barButtonItem6;
		private DevExpress.XtraBars.BarStaticItem lStatusBarFRdaContab;
		private DevExpress.XtraBars.BarButtonItem barButtonItem7;
		private DevExpress.XtraBars.BarStaticItem lStatusBarFattInGriglia;
		/// <summary>
		/// DefaultLookAndFeel sets the skin for every DevExpress control that uses the default
		/// look-and-feel in the application, not only those on this form.
		/// </summary>
		private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
		private DevExpress.XtraTab.XtraTabPage xtraTabPageDashBoardSummary;
		/// <summary>
		/// The summary page uses LayoutControls instead of a tree list. Each LayoutControlItem
		/// wraps one control, and each SimpleSeparator draws a line between items of a
		/// LayoutControlGroup.
		/// </summary>
		private DevExpress.XtraLayout.LayoutControl layoutControl1;
		private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
		private DevExpress.XtraBars.BarButtonItem btRefreshChart;
		private DevExpress.XtraBars.BarButtonItem btFilterOffChart;
		/// <summary>
		/// This is a third pair of date bounds, read separately from the list filter editors above.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem edDaDataChart;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit10;
		private DevExpress.XtraBars.BarEditItem edADataChart;
		private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit11;
		private DevExpress.XtraBars.BarStaticItem lDadataChart;
		private DevExpress.XtraBars.BarStaticItem lAdataChart;
		private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageChart;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup8;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup9;
		private DevExpress.XtraBars.BarButtonItem btPrintChart;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup10;
		private DevExpress.XtraPrinting.PrintingSystem printingSystem1;
		/// <summary>
		/// A PrintableComponentLink turns the printable control set as its Component into pages of
		/// the PrintingSystem it belongs to. CreateDocument rebuilds those pages, so a change made
		/// to the control after the last build shows only once it runs again.
		/// </summary>
		private DevExpress.XtraPrinting.PrintableComponentLink printableComponentLink1;
		private DevExpress.XtraLayout.LayoutControl layoutControl2;
		private DevExpress.XtraLayout.LayoutControl layoutControl4;
		private DevExpress.XtraEditors.PanelControl panelControl3;
		/// <summary>
		/// The four ChartControls each have a PanelControl declared beside them, and their names
		/// pair as FR1, FR2, FE1 and FE2.
		/// </summary>
		private DevExpress.XtraCharts.ChartControl chartControlFR2;
		private DevExpress.XtraEditors.PanelControl panelControl5;
		private DevExpress.XtraCharts.ChartControl chartControlFR1;
		private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup3;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
		private DevExpress.XtraLayout.SimpleSeparator simpleSeparator6;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
		private DevExpress.XtraLayout.LayoutControl layoutControl3;
		private DevExpress.XtraEditors.PanelControl panelControl4;
		private DevExpress.XtraCharts.ChartControl chartControlFE2;
		private DevExpress.XtraEditors.PanelControl panelControl2;
		private DevExpress.XtraCharts.ChartControl chartControlFE1;
		/// <summary>
		/// Root is the top group of a LayoutControl, and every item of that layout is nested
		/// somewhere beneath it.
		/// </summary>
		private DevExpress.XtraLayout.LayoutControlGroup Root;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
		private DevExpress.XtraLayout.SimpleSeparator simpleSeparator5;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
		private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
		private DevExpress.XtraLayout.SimpleSeparator simpleSeparator4;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
		/// <summary>
		/// A second link lets two printable components each be turned into their own document.
		/// </summary>
		private DevExpress.XtraPrinting.PrintableComponentLink printableComponentLink2;
		/// <summary>
		/// This mail component is declared alongside the SMTP and IMAP server components. It is a
		/// designer-held field like the controls above, not a local.
		/// </summary>
		private SolraLix.MailMessage mailMessage;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupKindSelection;
		/// <summary>
		/// A radio group's EditValue is the Value of the chosen item, not its index, so reading
		/// code has to compare against those item values. It is null while no item is chosen.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem rgSelectType;
		private DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup repositoryItemRadioGroup1;
		private DevExpress.XtraBars.BarStaticItem barStaticItem10;
		private DevExpress.XtraBars.BarStaticItem barStaticItem11;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox2;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup11;
		private DevExpress.XtraBars.BarEditItem cbSPPUser;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemSPPUser;
		private DevExpress.XtraBars.BarButtonItem btAssignFRUser;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colUserFR;
		/// <summary>
		/// A CheckEdit exposes Checked as a bool and raises CheckedChanged on every change, whether
		/// that change comes from a click or from code.
		/// </summary>
		private DevExpress.XtraEditors.CheckEdit cbUseWinPdfReader;
		private DevExpress.XtraEditors.LabelControl labelControl2;
		private DevExpress.XtraEditors.LabelControl labelControl3;
		/// <summary>
		/// A ComboBoxEdit reports SelectedIndex as -1 when no item is chosen or when the typed text
		/// matches none of its items.
		/// </summary>
		private DevExpress.XtraEditors.ComboBoxEdit cbStyleSheetKind;
		private DevExpress.XtraBars.BarStaticItem barStaticItem12;
		private DevExpress.XtraBars.PopupMenu popupVisualizza;
		private DevExpress.XtraTab.XtraTabPage xtraTabOrdNSO;
		private DevExpress.XtraTreeList.TreeList treeListOrdNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn12;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colStatoNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataOrdNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumOrdNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTipoOrdNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataRicNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDtStartSelling;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDtEndSelling;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colEndPointNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colEndPDescrNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colEndPointContactNSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIDTESTATANSO;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumProtSPP;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataProtSPP;
		/// <summary>
		/// This is a second IMAP component, separate from imapServer. Each can be configured with
		/// its own server and credentials.
		/// </summary>
		private SolraLix.IMAPServer imapServerNSO;
		private DevExpress.XtraBars.BarStaticItem barStaticItem13;
		private DevExpress.XtraBars.BarStaticItem barStaticItem14;
		/// <summary>
		/// A BarListItem shows its Strings collection as menu entries and reports the clicked entry
		/// through DataIndex. With an empty collection there is nothing to choose.
		/// </summary>
		private DevExpress.XtraBars.BarListItem mYear;
		private DevExpress.XtraBars.BarStaticItem lbarStaticItemTotNSO;
		private DevExpress.XtraBars.BarButtonItem barButtonItem8;
		private DevExpress.XtraBars.BarButtonItem barButtonItem9;
		private DevExpress.XtraEditors.CheckEdit cbNoSaveLastFilter;
		/// <summary>
		/// Values put into this combo as strings come back as strings, so a year typed as text
		/// needs parsing before it can be used as a number.
		/// </summary>
		private DevExpress.XtraBars.BarEditItem cbChartYear;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox cbEditChartYear;
		private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox4;
		private DevExpress.XtraBars.BarCheckItem CheckItemVoidControlChart;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIdSdIFR;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIdSdiFE;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIdSdiFEB2G;
		private DevExpress.XtraBars.BarButtonItem btCicloPasssivo;
		private DevExpress.XtraBars.BarButtonItem btNsoToOBVARIX;
		private DevExpress.XtraEditors.LabelControl labelBlueX;
		private DevExpress.XtraEditors.PictureEdit pictureBlueX;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNSOriford;
		private DevExpress.XtraTab.XtraTabPage xtraTabAutoFatture;
		private DevExpress.XtraTreeList.TreeList treeListAutoFatture;
		private DevExpress.XtraTreeList.Columns.TreeListColumn treeListColumn13;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFirmataAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colInviataAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colDataAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colNumeroAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colRegIVAAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTipoAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colCommittenteAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colTotaleAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colPECAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIdSdiAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colFepUpdCountAutoFatt;
		private DevExpress.XtraTreeList.Columns.TreeListColumn colIDFATTAutoFatt;
		private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit14;
		/// <summary>
		/// Its Checked state can be read at any time, and CheckedChanged fires on every change,
		/// including those made by code.
		/// </summary>
		private DevExpress.XtraBars.BarCheckItem barCheckItemAutoFatture;
		#endregion

		#region API Imports
		/// <summary>
		/// SetLastError = true makes the runtime keep the Win32 error code, so a zero handle can be
		/// followed by Marshal.GetLastWin32Error to tell why the lookup failed.
		/// </summary>
		[DllImport("user32.dll", SetLastError = true)]
		private static extern IntPtr FindWindow(string lpClassName, String lpWindowName);

		/// <summary>
		/// This second import binds to the same user32 FindWindow entry point but types the
		/// class-name argument as IntPtr. That lets callers pass IntPtr.Zero for the class and
		/// match on the window caption alone, which a string parameter cannot express.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
		static extern IntPtr FindWindowByCaption(IntPtr ZeroOnly, string lpWindowName);

		/// <summary>
		/// CharSet.Unicode marshals the class and title strings as UTF-16 and selects the
		/// wide-character variant. Callers can pass IntPtr.Zero as the parent to search top-level
		/// windows, and IntPtr.Zero as childAfter to start from the first child.
		/// </summary>
		[DllImport("user32.dll", CharSet = CharSet.Unicode)]
		static extern IntPtr FindWindowEx(IntPtr parentHandle, IntPtr childAfter, string lclassName, string windowTitle);

		/// <summary>
		/// The window handle is typed as int here, unlike the IntPtr handles of the other imports.
		/// Passing an IntPtr through ToInt32 throws OverflowException on a 64-bit value that does
		/// not fit. The return value is non-zero when the window was brought to the foreground and
		/// zero when it was not.
		/// </summary>
		[DllImport("User32.dll")]
		public static extern Int32 SetForegroundWindow(int hWnd);

		/// <summary>
		/// nIndex is a GDI device-capability index, and the return value depends on the device
		/// context passed in. The context has to be valid for the whole call and released by
		/// whoever obtained it.
		/// </summary>
		[DllImport("gdi32.dll")]
		static extern int GetDeviceCaps(IntPtr hdc, int nIndex);

		/// <summary>
		/// SetParent moves an existing window under a new parent window and returns the previous
		/// parent, or IntPtr.Zero on failure. This import does not set SetLastError, so the failure
		/// cause is not kept for Marshal.GetLastWin32Error.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("user32.dll")]
		public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);
		#endregion

	}
}
