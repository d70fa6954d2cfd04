/*
 * Shows one invoice's header and the history of its status events in a dialog. The constructor
 * runs the invoice query, and optionally a notes query, storing the results in dataSet and
 * dataSetNote. A null dataSet tells the Shown handler to abort. Shown copies the first row into
 * the header labels and adds one grid node per row. Double-clicking an operation-60 node reads
 * that event's stored XML notice, renders it to PDF with an XSL stylesheet and opens it in a
 * viewer. The notes button shows the last node's Dettaglio text in a flyout, and FormClosing turns
 * any result other than Abort into OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using DevExpress.Utils;
using DevExpress.Utils.Win;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

#nullable disable
namespace AlmeDex.OBVARIX.Invoice.DashBoard;

/// <summary>
/// Dialog listing one invoice's status events. If the invoice query fails or returns no rows, the
/// form closes itself on Shown with DialogResult.Abort.
/// </summary>
public class InvoiceStatusDetailForm : XtraForm
{
    /// <summary>
    /// Assigned only at the end of the constructor, and then read by Shown for status descriptions
    /// and by the double-click handler for the row lookup.
    /// </summary>
    private AlmeDex.OBVARIX.DashBoard.Common.DataModule dModule;
    /// <summary>
    /// Holds the "INVOICE" table from the invoice query, or null when the query failed or found
    /// nothing. Shown checks for null to decide between filling the form and aborting.
    /// </summary>
    private DataSet dataSet;
    /// <summary>
    /// Null when sql2 is empty, the note query failed, or the invoice query found no rows. In those
    /// cases the SdI label falls back to " - ".
    /// </summary>
    private DataSet dataSetNote;
    private IContainer components;
    private PanelControl panelControl1;
    private PanelControl panelControl2;
    private TreeList treeList1;
    private LabelControl lNumfatt;
    private LabelControl labelControl3;
    private LabelControl labelControl2;
    private LabelControl labelControl1;
    private LabelControl lDataFat;
    private LabelControl lStatoFat;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cOperazione;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cDataOra;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cStatoPrec;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cStato;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cNote;
    /// <summary>
    /// Keys void.png and attach_16.png sit at indices 0 and 1, the same indices Shown assigns to
    /// each node's StateImageIndex.
    /// </summary>
    private ImageList imageNodeState;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cIdTestata;
    private DevExpress.XtraTreeList.Columns.TreeListColumn cIdRiga;
    private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
    private LabelControl lidSDI;
    private LabelControl labelControl4;
    private PictureEdit btNotes;
    private FlyoutPanel flyoutPanel1;
    private FlyoutPanelControl flyoutPanelControl1;
    private FlyoutPanelControl flyPanelNotes;
    private LabelControl labelNotes;
    private PictureEdit pictureStatus;
    private ImageList imageList1;
    /// <summary>
    /// Index 0 (void.png) marks a normal status and index 1 (warning_36.png) marks an error-like
    /// status on pictureStatus.
    /// </summary>
    private ImageList imageListSignal;

    /// <summary>
    /// sql must return the invoice rows, the header's columns named HEADER_ and the row's ROW_
    /// (HEADER_NUMFAT, HEADER_DATAFAT as yyyyMMdd, HEADER_STATOFAT). sql2 is optional and supplies
    /// NOTE_IDSDI. dataSet left null means "nothing to show".
    /// </summary>
    public InvoiceStatusDetailForm(AlmeDex.OBVARIX.DashBoard.Common.DataModule dmodule, string sql, string sql2, string skinname)
    {
        // Set before InitializeComponent so the controls created there pick up this default font.
        WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
        // Must run first, because defaultLookAndFeel1 and every label and grid used below are
        // created here.
        this.InitializeComponent();
        // Changes the default skin for the whole process, not only for this form. The next line
        // also applies the skin to this form's own look-and-feel component.
        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(skinname);
        this.defaultLookAndFeel1.LookAndFeel.SkinName = skinname;
        // Filled by reference by ExecuteQuery. Only the branch taken on a 0 return reads from it.
        IDataReader Reader = (IDataReader) null;
        if (dmodule.dbTableRigheXml.ExecuteQuery(sql, ref Reader, true) == 0)
        {
            this.dataSet = new DataSet();
            // The first result set becomes a table named "INVOICE", and the code always reaches it
            // as Tables[0]. With LoadOption.OverwriteChanges, the loaded values count as both
            // original and current values.
            this.dataSet.Load(Reader, LoadOption.OverwriteChanges, new string[1]
            {
                "INVOICE"
            });
            // Closed before the same variable is reused for the note query.
            Reader.Close();
            // A query that succeeds but returns no rows is treated like a failed query: dataSet is
            // nulled so Shown aborts.
            if (this.dataSet.Tables[0].Rows.Count == 0)
            {
                this.dataSet = (DataSet) null;
                // Shown from the constructor, so the user sees this message before the form
                // appears. The form is then closed at once by Shown.
                WinControl.DPErrorMessage("La fattura selezionata non ha corrispondenza nella base dati. Impossibile procedere. ", "Fattura Elettornica Pro");
            }
            else if (!string.IsNullOrEmpty(sql2))
            {
                // A failing note query only loses the SdI id, shown as " - ", and never blocks the
                // form.
                if (dmodule.dbTableNoteXml.ExecuteQuery(sql2, ref Reader, true) == 0)
                {
                    this.dataSetNote = new DataSet();
                    // Lives in a separate DataSet, so reusing the table name "INVOICE" cannot
                    // clash with the invoice data.
                    this.dataSetNote.Load(Reader, LoadOption.OverwriteChanges, new string[1]
                    {
                        "INVOICE"
                    });
                    Reader.Close();
                }
                else
                    this.dataSetNote = (DataSet) null;
            }
        }
        else
        {
            this.dataSet = (DataSet) null;
            // Reached whenever ExecuteQuery returns anything other than 0, for example on a query
            // error.
            WinControl.DPErrorMessage("La fattura selezionata non ha corrispondenza nella base dati. Impossibile procedere. ", "Fattura Elettornica Pro");
        }
        // Set even when dataSet is null. The abort path in Shown does not touch it.
        this.dModule = dmodule;
    }

    /// <summary>
    /// Runs once, when the form first appears. It either fills the header and grid from dataSet, or
    /// closes the dialog as Abort when the constructor left dataSet null.
    /// </summary>
    private void InvoiceStatusDetailForm_Shown(object sender, EventArgs e)
    {
        if (this.dataSet != null)
        {
            // The header fields are all read from the first row. Every row, including that one,
            // becomes a grid event below.
            if (this.dataSet.Tables.Count > 0 && this.dataSet.Tables[0].Rows.Count > 0)
            {
                Convert.ToString(this.dataSet.Tables[0].Rows[0][6]);
                Convert.ToString(this.dataSet.Tables[0].Rows[0][21]);
                // Convert.ToString turns a database NULL (DBNull) into an empty string, so an
                // empty number shows a blank label.
                this.lNumfatt.Text = Convert.ToString(this.dataSet.Tables[0].Rows[0]["HEADER_NUMFAT"]);
                string str2 = Convert.ToString(this.dataSet.Tables[0].Rows[0]["HEADER_DATAFAT"]);
                // Turns yyyyMMdd into dd/MM/yyyy, e.g. "20010203" becomes "03/02/2001". A value
                // shorter than 8 characters makes Substring throw.
                this.lDataFat.Text = str2.Substring(6, 2) + "/" + str2.Substring(4, 2) + "/" + str2.Substring(0, 4);
                // Maps the raw status code to readable text through the configuration held by
                // dModule. The keyword test below depends on this text.
                this.lStatoFat.Text = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.GetStatusDescription(Convert.ToString(this.dataSet.Tables[0].Rows[0]["HEADER_STATOFAT"]), this.dModule.ConfigData);
                // The warning icon and red background are chosen by matching words in the
                // localized status description, not by the status code.
                if (this.lStatoFat.Text.Trim().ToLower().Contains("errore") || this.lStatoFat.Text.Trim().ToLower().Contains("rifiutata") || this.lStatoFat.Text.Trim().ToLower().Contains("scartata"))
                {
                    this.pictureStatus.Image = this.imageListSignal.Images[1];
                    this.lStatoFat.BackColor = Color.Red;
                }
                else
                {
                    // Clears any red background so a normal status shows the blank image on a
                    // transparent label.
                    this.pictureStatus.Image = this.imageListSignal.Images[0];
                    this.lStatoFat.BackColor = Color.Transparent;
                }
                try
                {
                    // An empty note table or a missing NOTE_IDSDI column throws, and the catch
                    // below turns that into " - ".
                    if (this.dataSetNote != null)
                        this.lidSDI.Text = Convert.ToString(this.dataSetNote.Tables[0].Rows[0]["NOTE_IDSDI"]);
                    else
                        this.lidSDI.Text = " - ";
                }
                catch (Exception ex)
                {
                    this.lidSDI.Text = " - ";
                }
                // Rows are added in the order the query returned them. The notes button's "last
                // node" rule depends on that order.
                foreach (DataRow row in this.dataSet.Tables[0].Rows)
                {
                    // Sized to the seven grid columns. Each value is placed by its column's
                    // AbsoluteIndex, so column order in the designer does not matter here.
                    object[] objArray = new object[7];
                    try
                    {
                        // ROW_OPERAZIONE is stored as hex text, so "3C" parses to 60. If parsing
                        // fails, the cell gets 0 instead of a description.
                        objArray[this.treeList1.Columns["Operazione"].AbsoluteIndex] = AlmeDex.OBVARIX.DashBoard.Common.Utility.GetDescrOperation(Convert.ToInt32(Convert.ToString(row["ROW_OPERAZIONE"]).Trim(), 16));
                    }
                    catch (Exception ex)
                    {
                        objArray[this.treeList1.Columns["Operazione"].AbsoluteIndex] = 0;
                    }
                    // Has no try block, so a short or missing ROW_DATA aborts filling the rest of
                    // the grid.
                    string str3 = Convert.ToString(row["ROW_DATA"]);
                    // Same yyyyMMdd to dd/MM/yyyy conversion as the header, followed by the raw
                    // ROW_ORA text.
                    objArray[this.treeList1.Columns["DataOra"].AbsoluteIndex] = str3.Substring(6, 2) + "/" + str3.Substring(4, 2) + "/" + str3.Substring(0, 4) + " " + Convert.ToString(row["ROW_ORA"]);
                    try
                    {
                        // A database NULL arrives as DBNull, whose ToString is empty, so it takes
                        // the empty-string branch rather than a status lookup.
                        if (row["ROW_STATOFAT"] != null && !string.IsNullOrEmpty(row["ROW_STATOFAT"].ToString().Trim()))
                            objArray[this.treeList1.Columns["StatoPrec"].AbsoluteIndex] = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.GetStatusDescription(Convert.ToString(row["ROW_STATOFAT"]), this.dModule.ConfigData);
                        else
                            objArray[this.treeList1.Columns["StatoPrec"].AbsoluteIndex] = "";
                    }
                    catch (Exception ex)
                    {
                        // Any failure in the status lookup leaves the "previous status" cell blank
                        // instead of stopping the loop.
                        objArray[this.treeList1.Columns["StatoPrec"].AbsoluteIndex] = "";
                    }
                    try
                    {
                        if (row["ROW_STATOFAT2"] != null && !string.IsNullOrEmpty(row["ROW_STATOFAT2"].ToString().Trim()))
                            objArray[this.treeList1.Columns["Stato"].AbsoluteIndex] = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.GetStatusDescription(Convert.ToString(row["ROW_STATOFAT2"]), this.dModule.ConfigData);
                        else
                            objArray[this.treeList1.Columns["Stato"].AbsoluteIndex] = "";
                    }
                    catch (Exception ex)
                    {
                        objArray[this.treeList1.Columns["Stato"].AbsoluteIndex] = "";
                    }
                    // Copied as-is, so a NULL annotation stays DBNull in the cell. The notes
                    // button later shows it with ToString.
                    objArray[this.treeList1.Columns["Dettaglio"].AbsoluteIndex] = row["ROW_ANNOTAZIONI"];
                    // IDTESTATA and IDRIGA are hidden columns. The double-click handler uses them
                    // to find this event's record again.
                    objArray[this.treeList1.Columns["IDTESTATA"].AbsoluteIndex] = row["HEADER_IDTESTATA"];
                    objArray[this.treeList1.Columns["IDRIGA"].AbsoluteIndex] = row["ROW_IDRIGA"];
                    // Every node is added at root level, so the grid shows a flat list with no
                    // parent or child rows.
                    TreeListNode node = this.treeList1.Nodes.Add(objArray);
                    // The operation code is parsed a second time, on its own, to choose the node's
                    // state image. A blank code gets index 0.
                    if (row["ROW_OPERAZIONE"] != null && !string.IsNullOrEmpty(row["ROW_OPERAZIONE"].ToString().Trim()))
                    {
                        // Only events whose operation code is 60 get the attachment icon, marking
                        // them as double-clickable for the PDF.
                        if (Convert.ToInt32(Convert.ToString(row["ROW_OPERAZIONE"]).Trim(), 16) == 60)
                            node.StateImageIndex = 1;
                        else
                            node.StateImageIndex = 0;
                    }
                    else
                        node.StateImageIndex = 0;
                }
            }
        }
        else
        {
            // Reached when the constructor left dataSet null. Closing here triggers FormClosing,
            // which keeps DialogResult as Abort.
            this.DialogResult = DialogResult.Abort;
            // Closing from inside Shown means the user never sees an empty dialog.
            this.Close();
        }
    }

    /// <summary>
    /// Opens the rendered notice for an operation-60 event. Clicks on other rows or on empty space
    /// do nothing.
    /// </summary>
    private void treeList1_DoubleClick(object sender, EventArgs e)
    {
        TreeList treeList = sender as TreeList;
        // Translates the screen mouse position to grid coordinates. Node is null when the click
        // lands outside any row.
        TreeListHitInfo treeListHitInfo = treeList.CalcHitInfo(treeList.PointToClient(Control.MousePosition));
        // The row is recognized by its displayed description, so it must match exactly what
        // GetDescrOperation(60) returned when the grid was filled.
        if (treeListHitInfo.Node != null && treeListHitInfo.Node.GetValue(treeList.Columns["Operazione"].AbsoluteIndex).ToString() == AlmeDex.OBVARIX.DashBoard.Common.Utility.GetDescrOperation(60))
        {
            // Relies on IDTESTATA and IDRIGA being the last two columns added to the grid.
            // Reordering them in the designer breaks this lookup.
            CDataCursor Curs = this.dModule.dbTableRigheXml.Select2("IDTESTATA = " + treeListHitInfo.Node.GetValue(treeList.Columns.Count - 2).ToString().Trim() + " AND IDRIGA = " + treeListHitInfo.Node.GetValue(treeList.Columns.Count - 1).ToString().Trim());
            // Eof means no record matches the stored IDTESTATA and IDRIGA pair.
            if (!Curs.Eof)
            {
                // FILEXML holds the notice as UTF-8 bytes.
                string source = Encoding.UTF8.GetString((byte[]) Curs.GetCurrentItem().GetFieldValue("FILEXML", false));
                // The notice's file name. The part after its second '_' selects the stylesheet.
                string str1 = Curs.GetCurrentItem().GetFieldValue("NOMEXML", false).ToString();
                string xsltFileString = "";
                if (!string.IsNullOrEmpty(source))
                {
                    // For example, a name "a_b_c_d" splits into four parts, so strArray[2] is "c"
                    // and the file loaded is Notifica_c.xsl.
                    string[] strArray = str1.Split('_');
                    // The stylesheet is chosen by the third '_'-separated part of NOMEXML. With
                    // fewer than three parts, an empty stylesheet string is passed on.
                    if (((IEnumerable<string>)strArray).Count<string>() > 2)
                    {
                        // Loads Notifica_<part>.xsl from the shared application-data subfolder. A
                        // missing file throws FileNotFoundException here.
                        StreamReader streamReader = File.OpenText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\" + AlmeDex.OBVARIX.DashBoard.Common.DataModule.SubDataFolder + "\\Notifica_" + strArray[2] + ".xsl");
                        // The whole stylesheet is read into memory and passed as text, not as a
                        // path.
                        xsltFileString = streamReader.ReadToEnd();
                        streamReader.Close();
                    }
                    // Passed by reference to the converter. Its content is not shown to the user;
                    // only a generic message appears.
                    string errorString = "";
                    // A null result is the converter's failure signal and leads to the conversion
                    // error message.
                    MemoryStream pdfFromXmlByXsl = XmlReaderClass.GetPdfFromXmlByXsl(xsltFileString, source, ref errorString);
                    if (pdfFromXmlByXsl != null)
                    {
                        // Receives the same skin as this form, so the viewer matches its look.
                        PdfViewer pdfViewer = new PdfViewer(this.defaultLookAndFeel1.LookAndFeel.SkinName, pdfFromXmlByXsl);
                        // The viewer runs modally, so the PDF stream stays open until the viewer
                        // closes and is released after that.
                        pdfViewer.ShowDialog();
                        pdfViewer.Dispose();
                        // Released only after the modal viewer and its owner have been disposed.
                        pdfFromXmlByXsl.Close();
                        pdfFromXmlByXsl.Dispose();
                    }
                    else
                        WinControl.DPErrorMessage("Errore in fase di conversione fatture xml.", "Fattura Elettornica Pro");
                }
                else
                    WinControl.DPErrorMessage("Errore in fase di lettura della fattura xml.", "Fattura Elettornica Pro");
            }
            else
                WinControl.DPErrorMessage("Errore in fase di lettura record della fattura xml.", "Fattura Elettornica Pro");
        }
    }

    /// <summary>
    /// Runs on every close and sets OK, except that the Abort set in Shown is kept.
    /// </summary>
    private void InvoiceStatusDetailForm_FormClosing(object sender, FormClosingEventArgs e)
    {
        // Without this check, closing the form from Shown would overwrite Abort with OK, and the
        // caller could not tell an empty load from a normal close.
        if (this.DialogResult != DialogResult.Abort)
            this.DialogResult = DialogResult.OK;
    }

    /// <summary>
    /// Shows the Dettaglio text of the latest event in the flyout panel anchored to the grid panel.
    /// </summary>
    private void btNotes_Click(object sender, EventArgs e)
    {
        // The grid is empty when Shown did not fill it. Then only the "not available" message
        // appears.
        if (this.treeList1.Nodes.Count > 0)
        {
            // Column 4 is "Dettaglio". The last node holds the most recent event, because nodes
            // are added in the query's row order.
            if (this.treeList1.Nodes[this.treeList1.Nodes.Count - 1].GetValue(4) != null)
            {
                this.labelNotes.Text = this.treeList1.Nodes[this.treeList1.Nodes.Count - 1].GetValue(4).ToString();
                // The flyout was set up with CloseOnOuterClick, so clicking anywhere else hides it
                // again.
                this.flyoutPanel1.ShowPopup();
            }
        }
        else
            WinControl.DPErrorMessage("Dettaglio stato attuale fattuta non disponibile.", "Fattura Elettornica Pro");
    }

    /// <summary>
    /// The controls added to the form are released by base.Dispose. Only the components container
    /// needs explicit disposal here.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        // Releases the image lists and the look-and-feel component registered in components.
        if (disposing && this.components != null)
            this.components.Dispose();
        base.Dispose(disposing);
    }

    /// <summary>
    /// Builds the layout in code. The order of the column AddRange call sets the absolute indices 0
    /// to 6 that Shown, the double-click handler and the notes button depend on. Only the first
    /// five columns are made visible; IDTESTATA and IDRIGA stay hidden.
    /// </summary>
    private void InitializeComponent()
    {
        this.components = (IContainer) new System.ComponentModel.Container();
        ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof (InvoiceStatusDetailForm));
        this.panelControl1 = new PanelControl();
        this.pictureStatus = new PictureEdit();
        this.btNotes = new PictureEdit();
        this.lidSDI = new LabelControl();
        this.labelControl4 = new LabelControl();
        this.lStatoFat = new LabelControl();
        this.lDataFat = new LabelControl();
        this.lNumfatt = new LabelControl();
        this.labelControl3 = new LabelControl();
        this.labelControl2 = new LabelControl();
        this.labelControl1 = new LabelControl();
        this.panelControl2 = new PanelControl();
        this.flyoutPanel1 = new FlyoutPanel();
        this.flyoutPanelControl1 = new FlyoutPanelControl();
        this.flyPanelNotes = new FlyoutPanelControl();
        this.labelNotes = new LabelControl();
        this.treeList1 = new TreeList();
        this.cOperazione = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.cDataOra = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.cStatoPrec = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.cStato = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.cNote = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.cIdTestata = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.cIdRiga = new DevExpress.XtraTreeList.Columns.TreeListColumn();
        this.imageNodeState = new ImageList(this.components);
        this.defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(this.components);
        this.imageList1 = new ImageList(this.components);
        this.imageListSignal = new ImageList(this.components);
        this.panelControl1.BeginInit();
        this.panelControl1.SuspendLayout();
        this.pictureStatus.Properties.BeginInit();
        this.btNotes.Properties.BeginInit();
        this.panelControl2.BeginInit();
        this.panelControl2.SuspendLayout();
        this.flyoutPanel1.BeginInit();
        this.flyoutPanel1.SuspendLayout();
        this.flyoutPanelControl1.BeginInit();
        this.flyoutPanelControl1.SuspendLayout();
        this.flyPanelNotes.BeginInit();
        this.flyPanelNotes.SuspendLayout();
        this.treeList1.BeginInit();
        this.SuspendLayout();
        this.panelControl1.Controls.Add((Control) this.pictureStatus);
        this.panelControl1.Controls.Add((Control) this.btNotes);
        this.panelControl1.Controls.Add((Control) this.lidSDI);
        this.panelControl1.Controls.Add((Control) this.labelControl4);
        this.panelControl1.Controls.Add((Control) this.lStatoFat);
        this.panelControl1.Controls.Add((Control) this.lDataFat);
        this.panelControl1.Controls.Add((Control) this.lNumfatt);
        this.panelControl1.Controls.Add((Control) this.labelControl3);
        this.panelControl1.Controls.Add((Control) this.labelControl2);
        this.panelControl1.Controls.Add((Control) this.labelControl1);
        this.panelControl1.Dock = DockStyle.Top;
        this.panelControl1.Location = new Point(0, 0);
        this.panelControl1.Margin = new Padding(3, 4, 3, 4);
        this.panelControl1.Name = "panelControl1";
        this.panelControl1.Size = new Size(920, 84);
        this.panelControl1.TabIndex = 0;
        this.pictureStatus.Location = new Point(3, 15);
        this.pictureStatus.Name = "pictureStatus";
        this.pictureStatus.Properties.Appearance.BackColor = Color.Transparent;
        this.pictureStatus.Properties.Appearance.Options.UseBackColor = true;
        this.pictureStatus.Properties.BorderStyle = BorderStyles.NoBorder;
        this.pictureStatus.Properties.ShowCameraMenuItem = CameraMenuItemVisibility.Auto;
        this.pictureStatus.Size = new Size(44, 44);
        this.pictureStatus.TabIndex = 9;
        this.btNotes.EditValue = Properties.Resources.note_24;
        this.btNotes.Location = new Point(683, 5);
        this.btNotes.Name = "btNotes";
        this.btNotes.Properties.Appearance.BackColor = Color.Transparent;
        this.btNotes.Properties.Appearance.Options.UseBackColor = true;
        this.btNotes.Properties.BorderStyle = BorderStyles.NoBorder;
        this.btNotes.Properties.ShowCameraMenuItem = CameraMenuItemVisibility.Auto;
        this.btNotes.Size = new Size(30, 30);
        this.btNotes.TabIndex = 8;
        this.btNotes.ToolTip = "Visualizzazione dettaglio stato attuale fattura ";
        this.btNotes.Click += new EventHandler(this.btNotes_Click);
        this.lidSDI.Location = new Point(310, 43);
        this.lidSDI.Margin = new Padding(3, 4, 3, 4);
        this.lidSDI.Name = "lidSDI";
        this.lidSDI.Size = new Size(75, 16);
        this.lidSDI.TabIndex = 7;
        this.lidSDI.Text = "labelControl4";
        this.labelControl4.Appearance.Font = new Font("Tahoma", 8.25f, FontStyle.Bold);
        this.labelControl4.Appearance.Options.UseFont = true;
        this.labelControl4.Location = new Point(310, 15);
        this.labelControl4.Margin = new Padding(3, 4, 3, 4);
        this.labelControl4.Name = "labelControl4";
        this.labelControl4.Size = new Size(49, 17);
        this.labelControl4.TabIndex = 6;
        this.labelControl4.Text = "Id. SdI";
        this.lStatoFat.Location = new Point(587, 43);
        this.lStatoFat.Margin = new Padding(3, 4, 3, 4);
        this.lStatoFat.Name = "lStatoFat";
        this.lStatoFat.Size = new Size(75, 16);
        this.lStatoFat.TabIndex = 5;
        this.lStatoFat.Text = "labelControl4";
        this.lDataFat.Location = new Point(184, 43);
        this.lDataFat.Margin = new Padding(3, 4, 3, 4);
        this.lDataFat.Name = "lDataFat";
        this.lDataFat.Size = new Size(75, 16);
        this.lDataFat.TabIndex = 4;
        this.lDataFat.Text = "labelControl4";
        this.lNumfatt.Location = new Point(51, 43);
        this.lNumfatt.Margin = new Padding(3, 4, 3, 4);
        this.lNumfatt.Name = "lNumfatt";
        this.lNumfatt.Size = new Size(75, 16);
        this.lNumfatt.TabIndex = 3;
        this.lNumfatt.Text = "labelControl4";
        this.labelControl3.Appearance.Font = new Font("Tahoma", 8.25f, FontStyle.Bold);
        this.labelControl3.Appearance.Options.UseFont = true;
        this.labelControl3.Location = new Point(587, 15);
        this.labelControl3.Margin = new Padding(3, 4, 3, 4);
        this.labelControl3.Name = "labelControl3";
        this.labelControl3.Size = new Size(90, 17);
        this.labelControl3.TabIndex = 2;
        this.labelControl3.Text = "Stato fattura";
        this.labelControl2.Appearance.Font = new Font("Tahoma", 8.25f, FontStyle.Bold);
        this.labelControl2.Appearance.Options.UseFont = true;
        this.labelControl2.Location = new Point(184, 15);
        this.labelControl2.Margin = new Padding(3, 4, 3, 4);
        this.labelControl2.Name = "labelControl2";
        this.labelControl2.Size = new Size(84, 17);
        this.labelControl2.TabIndex = 1;
        this.labelControl2.Text = "Data fattura";
        this.labelControl1.Appearance.Font = new Font("Tahoma", 8.25f, FontStyle.Bold);
        this.labelControl1.Appearance.Options.UseFont = true;
        this.labelControl1.Location = new Point(51, 15);
        this.labelControl1.Margin = new Padding(3, 4, 3, 4);
        this.labelControl1.Name = "labelControl1";
        this.labelControl1.Size = new Size(108, 17);
        this.labelControl1.TabIndex = 0;
        this.labelControl1.Text = "Numero fattura";
        this.panelControl2.Controls.Add((Control) this.flyoutPanel1);
        this.panelControl2.Controls.Add((Control) this.treeList1);
        this.panelControl2.Dock = DockStyle.Fill;
        this.panelControl2.Location = new Point(0, 84);
        this.panelControl2.Margin = new Padding(3, 4, 3, 4);
        this.panelControl2.Name = "panelControl2";
        this.panelControl2.Size = new Size(920, 369);
        this.panelControl2.TabIndex = 1;
        this.flyoutPanel1.Controls.Add((Control) this.flyoutPanelControl1);
        this.flyoutPanel1.Location = new Point(628, 5);
        this.flyoutPanel1.Name = "flyoutPanel1";
        this.flyoutPanel1.Options.AnchorType = PopupToolWindowAnchor.Top;
        this.flyoutPanel1.Options.CloseOnOuterClick = true;
        this.flyoutPanel1.OwnerControl = (Control) this.panelControl2;
        this.flyoutPanel1.Size = new Size(287, 188);
        this.flyoutPanel1.TabIndex = 1;
        this.flyoutPanelControl1.Controls.Add((Control) this.flyPanelNotes);
        this.flyoutPanelControl1.Dock = DockStyle.Fill;
        this.flyoutPanelControl1.FlyoutPanel = this.flyoutPanel1;
        this.flyoutPanelControl1.Location = new Point(0, 0);
        this.flyoutPanelControl1.Name = "flyoutPanelControl1";
        this.flyoutPanelControl1.Size = new Size(287, 188);
        this.flyoutPanelControl1.TabIndex = 0;
        this.flyPanelNotes.Controls.Add((Control) this.labelNotes);
        this.flyPanelNotes.Dock = DockStyle.Fill;
        this.flyPanelNotes.FlyoutPanel = (FlyoutPanel) null;
        this.flyPanelNotes.Location = new Point(2, 2);
        this.flyPanelNotes.Margin = new Padding(3, 2, 3, 2);
        this.flyPanelNotes.Name = "flyPanelNotes";
        this.flyPanelNotes.Size = new Size(283, 184);
        this.flyPanelNotes.TabIndex = 2;
        this.labelNotes.Appearance.Font = new Font("Tahoma", 10f);
        this.labelNotes.Appearance.Options.UseFont = true;
        this.labelNotes.Appearance.Options.UseTextOptions = true;
        this.labelNotes.Appearance.TextOptions.HAlignment = HorzAlignment.Center;
        this.labelNotes.Appearance.TextOptions.VAlignment = VertAlignment.Center;
        this.labelNotes.AutoSizeMode = LabelAutoSizeMode.None;
        this.labelNotes.Dock = DockStyle.Fill;
        this.labelNotes.Location = new Point(2, 2);
        this.labelNotes.Margin = new Padding(3, 2, 3, 2);
        this.labelNotes.Name = "labelNotes";
        this.labelNotes.Size = new Size(279, 180);
        this.labelNotes.TabIndex = 1;
        this.labelNotes.Text = "labelControl2";
        this.treeList1.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[7]
        {
            this.cOperazione,
            this.cDataOra,
            this.cStatoPrec,
            this.cStato,
            this.cNote,
            this.cIdTestata,
            this.cIdRiga
        });
        this.treeList1.Cursor = Cursors.Default;
        this.treeList1.Dock = DockStyle.Fill;
        this.treeList1.Location = new Point(2, 2);
        this.treeList1.Margin = new Padding(3, 4, 3, 4);
        this.treeList1.MinWidth = 23;
        this.treeList1.Name = "treeList1";
        this.treeList1.OptionsBehavior.Editable = false;
        this.treeList1.OptionsCustomization.AllowBandMoving = false;
        this.treeList1.OptionsCustomization.AllowBandResizing = false;
        this.treeList1.OptionsLayout.AddNewColumns = false;
        this.treeList1.OptionsView.ShowIndicator = false;
        this.treeList1.Size = new Size(916, 365);
        this.treeList1.TabIndex = 0;
        this.treeList1.TreeLevelWidth = 21;
        this.treeList1.DoubleClick += new EventHandler(this.treeList1_DoubleClick);
        this.cOperazione.Caption = "Operazione";
        this.cOperazione.FieldName = "Operazione";
        this.cOperazione.MinWidth = 23;
        this.cOperazione.Name = "cOperazione";
        this.cOperazione.Visible = true;
        this.cOperazione.VisibleIndex = 0;
        this.cOperazione.Width = 169;
        this.cDataOra.Caption = "Data e Ora";
        this.cDataOra.FieldName = "DataOra";
        this.cDataOra.MinWidth = 23;
        this.cDataOra.Name = "cDataOra";
        this.cDataOra.Visible = true;
        this.cDataOra.VisibleIndex = 1;
        this.cDataOra.Width = 167;
        this.cStatoPrec.Caption = "Stato prec.";
        this.cStatoPrec.FieldName = "StatoPrec";
        this.cStatoPrec.MinWidth = 23;
        this.cStatoPrec.Name = "cStatoPrec";
        this.cStatoPrec.Visible = true;
        this.cStatoPrec.VisibleIndex = 2;
        this.cStatoPrec.Width = 194;
        this.cStato.Caption = "Stato";
        this.cStato.FieldName = "Stato";
        this.cStato.MinWidth = 23;
        this.cStato.Name = "cStato";
        this.cStato.Visible = true;
        this.cStato.VisibleIndex = 3;
        this.cStato.Width = 193;
        this.cNote.Caption = "Dettaglio";
        this.cNote.FieldName = "Dettaglio";
        this.cNote.MinWidth = 23;
        this.cNote.Name = "cNote";
        this.cNote.Visible = true;
        this.cNote.VisibleIndex = 4;
        this.cNote.Width = 191;
        this.cIdTestata.Caption = "IDTESTATA";
        this.cIdTestata.FieldName = "IDTESTATA";
        this.cIdTestata.MinWidth = 23;
        this.cIdTestata.Name = "cIdTestata";
        this.cIdTestata.Width = 87;
        this.cIdRiga.Caption = "IDRIGA";
        this.cIdRiga.FieldName = "IDRIGA";
        this.cIdRiga.MinWidth = 23;
        this.cIdRiga.Name = "cIdRiga";
        this.cIdRiga.Width = 87;
        this.imageNodeState.ImageStream = (ImageListStreamer) componentResourceManager.GetObject("imageNodeState.ImageStream");
        this.imageNodeState.TransparentColor = Color.Transparent;
        this.imageNodeState.Images.SetKeyName(0, "void.png");
        this.imageNodeState.Images.SetKeyName(1, "attach_16.png");
        this.defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
        this.imageList1.ImageStream = (ImageListStreamer) componentResourceManager.GetObject("imageList1.ImageStream");
        this.imageList1.TransparentColor = Color.Transparent;
        this.imageList1.Images.SetKeyName(0, "led_gray_18.png");
        this.imageList1.Images.SetKeyName(1, "led_yellow_18.png");
        this.imageList1.Images.SetKeyName(2, "led_red_18.png");
        this.imageList1.Images.SetKeyName(3, "led_green_18.png");
        this.imageList1.Images.SetKeyName(4, "led_purple_18.png");
        this.imageList1.Images.SetKeyName(5, "led_black_18.png");
        this.imageList1.Images.SetKeyName(6, "led_blue_18.png");
        this.imageList1.Images.SetKeyName(7, "led_purple_checked_18.png");
        this.imageList1.Images.SetKeyName(8, "led_blue_X_18.png");
        this.imageListSignal.ImageStream = (ImageListStreamer) componentResourceManager.GetObject("imageListSignal.ImageStream");
        this.imageListSignal.TransparentColor = Color.Transparent;
        this.imageListSignal.Images.SetKeyName(0, "void.png");
        this.imageListSignal.Images.SetKeyName(1, "warning_36.png");
        this.AutoScaleDimensions = new SizeF(7f, 16f);
        this.AutoScaleMode = AutoScaleMode.Font;
        this.ClientSize = new Size(920, 453);
        this.Controls.Add((Control) this.panelControl2);
        this.Controls.Add((Control) this.panelControl1);
        this.Icon = (Icon) componentResourceManager.GetObject("$this.Icon");
        this.Margin = new Padding(3, 4, 3, 4);
        this.MinimizeBox = false;
        this.Name = nameof (InvoiceStatusDetailForm);
        this.Text = "Fattura Elettronica Pro - Visualizzazione stato fattura";
        this.FormClosing += new FormClosingEventHandler(this.InvoiceStatusDetailForm_FormClosing);
        this.Shown += new EventHandler(this.InvoiceStatusDetailForm_Shown);
        this.panelControl1.EndInit();
        this.panelControl1.ResumeLayout(false);
        this.panelControl1.PerformLayout();
        this.pictureStatus.Properties.EndInit();
        this.btNotes.Properties.EndInit();
        this.panelControl2.EndInit();
        this.panelControl2.ResumeLayout(false);
        this.flyoutPanel1.EndInit();
        this.flyoutPanel1.ResumeLayout(false);
        this.flyoutPanelControl1.EndInit();
        this.flyoutPanelControl1.ResumeLayout(false);
        this.flyPanelNotes.EndInit();
        this.flyPanelNotes.ResumeLayout(false);
        this.treeList1.EndInit();
        this.ResumeLayout(false);
    }
}
