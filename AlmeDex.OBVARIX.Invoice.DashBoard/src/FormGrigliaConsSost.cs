/*
 * Loads a summary of storage-submission packages for an optional date range into a checkbox tree
 * list, with a status icon drawn in each row's status cell. The ribbon actions work on exactly one
 * checked row: open its PDF report, resend a package that is in error, or show the validation
 * errors stored for it. The receive action moves XML result files from two configured folders into
 * temporary folders. Each file is then parsed and, in one transaction per file, the package row
 * and header rows are updated and a log row is inserted. An HTML report is shown and the grid is
 * reloaded. Load closes the form at once when hub sending is configured.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;

using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraEditors.ViewInfo;
using DevExpress.XtraRichEdit;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.ViewInfo;

using Ionic.Zip;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.FEP;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using static AlmeDex.OBVARIX.Invoice.DashBoard.CheckBoxDrawing;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class FormGrigliaConsSost : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        /// <summary>
        /// Supplies the configuration, the summary and list queries, and the table objects
        /// dbTableConserVH, dbTableTestaXml and dbTableRigheXml, whose field buffers each update
        /// fills in turn.
        /// </summary>
        DataModule dmodule;
        /// <summary>
        /// Check editor used only as a template to paint the select-all box in the first column
        /// header. It is not bound to any column.
        /// </summary>
        RepositoryItemCheckEdit checkEditSelectAll;
        /// <summary>
        /// Italian culture, set as the UI culture in the constructor and passed when reading the
        /// version string resource in btInfo_ItemClick.
        /// </summary>
        private CultureInfo cul;
        /// <summary>
        /// Handle of a host window, or 0 when none was given. btViewDocList_ItemClick uses it as
        /// the owner of the PDF viewer and falls back to this form's handle when it is 0.
        /// </summary>
        uint ParentHandle;


        /// <summary>
        /// Win32 lookup of a top-level window by class name and caption.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true)]
        static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        /// <summary>
        /// Same FindWindow entry point declared with an IntPtr class-name parameter, so a zero
        /// pointer can be passed to search by caption alone.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "FindWindow", SetLastError = true)]
        static extern IntPtr FindWindowByCaption(IntPtr ZeroOnly, string lpWindowName);

        /// <summary>
        /// Win32 search among the child windows of a parent, starting after a given child, with
        /// Unicode marshalling of both strings.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        static extern IntPtr FindWindowEx(IntPtr parentHandle, IntPtr childAfter, string lclassName, string windowTitle);

        /// <summary>
        /// The default editor font is set before InitializeComponent so that the controls it
        /// creates pick up Tahoma 8.25.
        /// </summary>
        public FormGrigliaConsSost(DataModule dataModule, uint parentHandle = 0)
        {
            DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = new System.Drawing.Font("Tahoma", 8.25F);
            InitializeComponent();
            
            this.dmodule = dataModule;
            this.checkEditSelectAll = new RepositoryItemCheckEdit();
            // Replaces the instance created on the line above with one registered in the tree
            // list's own repository, which the header painting then uses.
            this.checkEditSelectAll = (RepositoryItemCheckEdit)this.tlSummaryData.RepositoryItems.Add("CheckEdit");
            this.cul = CultureInfo.CreateSpecificCulture("it");
            // Affects only the thread that runs the constructor, which is the UI thread that later
            // handles the form's events.
            Thread.CurrentThread.CurrentUICulture = cul;
            this.ParentHandle = parentHandle;
        }

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted SQL literal, for example
        /// l'anno becomes l''anno. A null value gives an empty string.
        /// </summary>
        private static string SqlQuote(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        /// <summary>
        /// Passes this form's handle to MainDll.CloseWindowsForm on every close, including the
        /// close that Load triggers in hub mode.
        /// </summary>
        private void FormGrigliaConsSost_FormClosing(object sender, FormClosingEventArgs e)
        {
            MainDll.CloseWindowsForm(this.Handle);
        }

        /// <summary>
        /// Rebuilds the whole grid from the database. It clears the nodes first so that repeated
        /// calls from the filter, refresh, resend and receive actions never duplicate rows.
        /// </summary>
        private void ApplayFilter()
        {
            CDataCursor cursor = new CDataCursor();
            this.tlSummaryData.Nodes.Clear();

            // An empty date editor gives an empty bound. A set date is formatted as yyyyMMdd,
            // which is the same digit layout the date fields are split from below.
            string fromDate = dtpFromDate.EditValue == null ? "" : ((DateTime)dtpFromDate.EditValue).ToString("yyyyMMdd");
            string toDate = dtpToDate.EditValue == null ? "" : ((DateTime)dtpToDate.EditValue).ToString("yyyyMMdd");

            // Rows are added only when the query returns 0. Any other return leaves the grid
            // empty, but the column widths are still recalculated.
            if (dmodule.GetSummaryStoreToVHsql(ref cursor, fromDate, toDate) == 0)
            {
                foreach (DBTableObj fel in cursor.retList)
                {
                    // One slot for each of the 11 designer columns. Each value is placed at its
                    // column's AbsoluteIndex, looked up by field name, so reordering the designer
                    // columns does not misplace values. Slot 0 belongs to the unbound checkbox
                    // column.
                    object[] row = new object[11];

                    row[0] = null;
                    row[this.tlSummaryData.Columns["cTipoReg"].AbsoluteIndex] = fel.GetFieldValue("TIPOREG", false) != null ? fel.GetFieldValue("TIPOREG", false).ToString().Trim() : "";
                    // A missing STATOCONS becomes "0". The status cell later uses this value as an
                    // image index, so "0" draws the first image in the list.
                    row[this.tlSummaryData.Columns["cStatoRiep"].AbsoluteIndex] = fel.GetFieldValue("STATOCONS", false) != null ? fel.GetFieldValue("STATOCONS", false).ToString().Trim() : "0";
                    try
                    {
                        // DTCREAZ is read as eight digits in yyyyMMdd order and rewritten as
                        // dd/MM/yyyy: characters 6–7 become the day, 4–5 the month and 0–3 the
                        // year. A null or shorter value throws, and the catch leaves the cell
                        // empty.
                        row[this.tlSummaryData.Columns["cDataRiep"].AbsoluteIndex] = fel.GetFieldValue("DTCREAZ", false).ToString().Substring(6, 2) + @"/" + fel.GetFieldValue("DTCREAZ", false).ToString().Substring(4, 2) + @"/" + fel.GetFieldValue("DTCREAZ", false).ToString().Substring(0, 4);
                    }
                    catch (Exception ex)
                    {
                        row[this.tlSummaryData.Columns["cDataRiep"].AbsoluteIndex] = "";
                    }
                    try
                    {
                        // The start of the selection range is rewritten the same way. The resend
                        // action later parses it back with the dd/MM/yyyy pattern.
                        row[this.tlSummaryData.Columns["cDataInizSelezRiep"].AbsoluteIndex] = fel.GetFieldValue("DATAINIZSELEZ", false).ToString().Substring(6, 2) + @"/" + fel.GetFieldValue("DATAINIZSELEZ", false).ToString().Substring(4, 2) + @"/" + fel.GetFieldValue("DATAINIZSELEZ", false).ToString().Substring(0, 4);
                    }
                    catch (Exception ex)
                    {
                        row[this.tlSummaryData.Columns["cDataInizSelezRiep"].AbsoluteIndex] = "";
                    }
                    try
                    {
                        row[this.tlSummaryData.Columns["cDataFineSelezRiep"].AbsoluteIndex] = fel.GetFieldValue("DATAFINESELEZ", false).ToString().Substring(6, 2) + @"/" + fel.GetFieldValue("DATAFINESELEZ", false).ToString().Substring(4, 2) + @"/" + fel.GetFieldValue("DATAFINESELEZ", false).ToString().Substring(0, 4);
                    }
                    catch (Exception ex)
                    {
                        row[this.tlSummaryData.Columns["cDataFineSelezRiep"].AbsoluteIndex] = "";
                    }
                    // The package id lands in column 6. The view, report and esito actions read it
                    // back by that fixed index through GetDisplayText(6).
                    row[this.tlSummaryData.Columns["cIDRiep"].AbsoluteIndex] = fel.GetFieldValue("IDCONSOST", false) != null ? fel.GetFieldValue("IDCONSOST", false).ToString().Trim() : "";
                    row[this.tlSummaryData.Columns["cNumFattRiep"].AbsoluteIndex] = fel.GetFieldValue("NUMTOTFAT", false) != null ? fel.GetFieldValue("NUMTOTFAT", false).ToString().Trim() : "0";
                    try
                    {
                        // The notification count is the total minus the invoice count. For
                        // example, NUMTOT 12 and NUMTOTFAT 9 give "3". A null or non-numeric value
                        // makes the conversion throw, and the cell shows "0".
                        row[this.tlSummaryData.Columns["cNumNotifRiep"].AbsoluteIndex] = (Convert.ToInt32((fel.GetFieldValue("NUMTOT", false))) - Convert.ToInt32((fel.GetFieldValue("NUMTOTFAT", false)))).ToString().Trim();
                    }
                    catch (Exception ex)
                    {
                        row[this.tlSummaryData.Columns["cNumNotifRiep"].AbsoluteIndex] = "0";
                    }
                    row[this.tlSummaryData.Columns["cNumTotRiep"].AbsoluteIndex] = fel.GetFieldValue("NUMTOT", false) != null ? fel.GetFieldValue("NUMTOT", false).ToString().Trim() : "0";
                    // The ESITO text written by HandleReportFile is shown in the notes column.
                    row[this.tlSummaryData.Columns["cNoteRiep"].AbsoluteIndex] = fel.GetFieldValue("ESITO", false) != null ? fel.GetFieldValue("ESITO", false).ToString().Trim() : "";
                    this.tlSummaryData.Nodes.Add(row);
                }
            }
            AdjustColumnsFirmaFatt();
        }

        /// <summary>
        /// Column 0 is fixed at 15 pixels. The other ten columns get fixed shares of the client
        /// width minus a vertical scrollbar width. For a width of 1000, the status column gets 50,
        /// type 40, the three date columns 90 each, id 120, the two count columns 100 each, total
        /// 60 and notes 290.
        /// </summary>
        private void AdjustColumnsFirmaFatt()
        {
            TreeList tlRef = null;
            // The designer selects tabPageRiepilogo and hides the tab headers, so this is the page
            // normally shown.
            if (xtraTabControl1.SelectedTabPage == tabPageRiepilogo)
            {
                tlRef = tlSummaryData;
            }

            int tlWidth = tlRef.ClientRectangle.Width - SystemInformation.VerticalScrollBarWidth;

            tlRef.Columns[0].OptionsColumn.FixedWidth = true;
            tlRef.Columns[0].Width = 15;

            if (this.xtraTabControl1.SelectedTabPage == tabPageRiepilogo)
            {
                tlRef.Columns[1].Width = Convert.ToInt32(Math.Round(tlWidth * 0.05));
                tlRef.Columns[2].Width = Convert.ToInt32(Math.Round(tlWidth * 0.04));
                tlRef.Columns[3].Width = Convert.ToInt32(Math.Round(tlWidth * 0.09));
                tlRef.Columns[4].Width = Convert.ToInt32(Math.Round(tlWidth * 0.09));
                tlRef.Columns[5].Width = Convert.ToInt32(Math.Round(tlWidth * 0.09));
                tlRef.Columns[6].Width = Convert.ToInt32(Math.Round(tlWidth * 0.12));
                tlRef.Columns[7].Width = Convert.ToInt32(Math.Round(tlWidth * 0.1));
                tlRef.Columns[8].Width = Convert.ToInt32(Math.Round(tlWidth * 0.1));
                tlRef.Columns[9].Width = Convert.ToInt32(Math.Round(tlWidth * 0.06));
                tlRef.Columns[10].Width = Convert.ToInt32(Math.Round(tlWidth * 0.29));
            }
        }

        /// <summary>
        /// When hub sending is enabled, the form shows the message and closes before any data is
        /// read. Otherwise the first fill uses empty date bounds.
        /// </summary>
        private void FormGrigliaConsSost_Load(object sender, EventArgs e)
        {
            if (dmodule.ConfigData.UseHUB())
            {
                WinControl.DPErrorMessage("Funzione di invio/ricezione tramite Var Hub o Hub generico abilitata: conservazione sostitutiva non disponibile.", "Fattura Elettronica Pro");
                this.Close();
                return;
            }
            ApplayFilter();
        }

        private void tlSummaryData_CustomDrawColumnHeader(object sender, CustomDrawColumnHeaderEventArgs e)
        {
            // Only the checkbox column's header gets custom painting.
            if (e.Column != null && e.Column.VisibleIndex == 0)
            {
                // A 12×12 box whose right edge sits at the header's horizontal centre and which is
                // vertically centred. tlSummaryData_MouseUp rebuilds the same rectangle for hit
                // testing, so the two calculations must change together.
                Rectangle r = new Rectangle(e.Bounds.Left + e.Bounds.Width / 2 - 12, e.Bounds.Top + e.Bounds.Height / 2 - 6, 12, 12);
                var info = (ColumnInfo)e.ObjectArgs;
                // A caption starting within 30 pixels of the left edge is pushed 15 pixels right,
                // so it does not overlap the box.
                if (info.CaptionRect.Left < 30)
                {
                    info.CaptionRect = new Rectangle(new Point(info.CaptionRect.Left + 15, info.CaptionRect.Top), info.CaptionRect.Size);
                }
                // The standard header is drawn first and the box on top of it. Setting Handled
                // stops the grid from painting the header again over the box.
                e.Painter.DrawObject(info);
                DrawCheckBox(e.Graphics, this.checkEditSelectAll, r, IsAllSelected(sender as TreeList));
                e.Handled = true;
            }

        }

        /// <summary>
        /// An empty tree reports false, so the header box shows unchecked when there are no rows.
        /// Otherwise the method compares the checked-node count with the total node count.
        /// </summary>
        private bool IsAllSelected(TreeList tree)
        {
            if (tree.AllNodesCount == 0)
                return false;
            return tree.GetAllCheckedNodes().Count == tree.AllNodesCount;
        }

        private void tlSummaryData_CustomDrawNodeCell(object sender, CustomDrawNodeCellEventArgs e)
        {
            // Column 1 holds the status code, which is drawn as an image instead of text.
            if (e.Column.AbsoluteIndex == 1 && this.xtraTabControl1.SelectedTabPage == tabPageRiepilogo)
            {
                // A null status cell is left to the default painting.
                if (e.CellValue == null) return;

                Color back = e.Appearance.BackColor;
                Rectangle r = e.Bounds;
                // Builds a square icon area: the height is the cell height minus 3, the width is
                // set equal to that height, and it starts 1 pixel down and at the offset that
                // centres an image of the list's image width.
                r.Height = r.Height - 3;
                r.X = r.X + (r.Width - imageList1.ImageSize.Width) / 2;
                r.Y = r.Y + 1;
                r.Width = r.Height;
                // The editor view info is recalculated first with bounds narrowed by one cell
                // height, then with the original bounds restored.
                Rectangle temp = e.EditViewInfo.Bounds;
                Rectangle tempOrig = e.EditViewInfo.Bounds;
                temp.Width = temp.Width - e.Bounds.Height;
                e.EditViewInfo.Bounds = temp;
                e.EditViewInfo.CalcViewInfo(e.Graphics);
                e.EditViewInfo.Bounds = tempOrig;
                e.EditViewInfo.CalcViewInfo(e.Graphics);


                e.EditViewInfo.Appearance.BackColor = back;
                if (e.CellValue != null)
                {
                    SolidBrush brush = new SolidBrush(back);
                    e.Graphics.FillRectangle(brush, e.Bounds);
                    // The cell value must be an integer index into imageList1. By the designer
                    // keys, 2 is the red image, 3 green and 6 blue; these are the codes
                    // HandleReportFile writes. Setting Handled keeps the numeric code from also
                    // being drawn as text.
                    e.Graphics.DrawImage(this.imageList1.Images[Convert.ToInt32(e.CellValue.ToString())], r);
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Widths are proportional, so they are recalculated once a resize finishes.
        /// </summary>
        private void FormGrigliaConsSost_ResizeEnd(object sender, EventArgs e)
        {
            AdjustColumnsFirmaFatt();
        }

        private void tlSummaryData_CustomColumnSort(object sender, CustomColumnSortEventArgs e)
        {
            // When either cell is empty, the result is -1 for ascending and 1 for descending,
            // whichever node is the empty one. Any other sort order leaves Result unchanged.
            if (string.IsNullOrEmpty(e.Node1.GetDisplayText(e.Column.AbsoluteIndex)) || string.IsNullOrEmpty(e.Node2.GetDisplayText(e.Column.AbsoluteIndex)))
            {
                if (e.SortOrder == SortOrder.Ascending)
                {
                    e.Result = -1;
                }
                else if (e.SortOrder == SortOrder.Descending)
                {
                    e.Result = 1;
                }
                return;
            }
            else
            {
                // Columns whose caption contains "totale" or "numero" compare as numbers parsed
                // from the whole text. For example "1500" compares as 1500.
                if ((e.Column.Caption.ToLower()).Contains("totale") || (e.Column.Caption.ToLower()).Contains("numero"))
                {
                    e.Result = Convert.ToDouble(e.Node1.GetDisplayText(e.Column.AbsoluteIndex)).CompareTo(Convert.ToDouble(e.Node2.GetDisplayText(e.Column.AbsoluteIndex)));
                    return;
                }
                else
                {
                    // Every other column is compared by parsing its text with the exact dd/MM/yyyy
                    // pattern that ApplayFilter writes, so dates sort by calendar order and not as
                    // text.
                    e.Result = DateTime.Compare(DateTime.ParseExact(e.Node1.GetDisplayText(e.Column.AbsoluteIndex), "dd/MM/yyyy", null), DateTime.ParseExact(e.Node2.GetDisplayText(e.Column.AbsoluteIndex), "dd/MM/yyyy", null));
                }
            }
        }

        private void tlSummaryData_MouseUp(object sender, MouseEventArgs e)
        {
            TreeList tree = sender as TreeList;
            Point p = new Point(e.X, e.Y);
            TreeListHitInfo info = tree.CalcHitInfo(p);
            // Only a mouse-up on the checkbox column's header, inside the box rectangle used for
            // painting, toggles the selection.
            if (info.Column != null)
            {
                if (info.Column.AbsoluteIndex == 0 && info.InColumn == true)
                {
                    ColumnInfo col = tree.ViewInfo.ColumnsInfo[info.Column];
                    Rectangle rect = new Rectangle(col.Bounds.Left + col.Bounds.Width / 2 - 12, col.Bounds.Top + col.Bounds.Height / 2 - 6, 12, 12);
                    if (rect.Contains(p))
                    {
                        // When every row is checked, all rows are unchecked. Any partial or empty
                        // selection checks all rows.
                        if (IsAllSelected(tree))
                        {
                            tree.UncheckAll();
                        }
                        else
                        {
                            tree.CheckAll();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Needs exactly one checked row. No row or several rows each show a message and stop. The
        /// row's id in column 6 names the report PDF under the ConsSostReport folder in common
        /// application data.
        /// </summary>
        private void btViewDocList_ItemClick(object sender, ItemClickEventArgs e)
        {
            TreeList tlRef = null;
            if (xtraTabControl1.SelectedTabPage == tabPageRiepilogo)
            {
                tlRef = tlSummaryData;
            }
            List<TreeListNode> checkedNodes = tlRef.GetAllCheckedNodes();
            TreeListNode node = null;
            if (checkedNodes.Count == 1)
            {
                node = checkedNodes[0];
            }
            else if (checkedNodes.Count == 0)
            {
                WinControl.DPErrorMessage("Nessun record di invio selezionato.", "Fattura Elettronica Pro");
                return;
            }
            else
            {
                WinControl.DPErrorMessage("Selezione multipla record invio non abilitata.", "Fattura Elettronica Pro");
                return;
            }

            // A row with an empty id does nothing.
            if (!string.IsNullOrEmpty(node.GetDisplayText(6)))
            {
                // GetTempFileName creates an empty .tmp file. Its name is reused with a .pdf
                // extension, the .tmp file is deleted, and the stored report is copied to the .pdf
                // name, so the viewer opens a copy and not the stored file.
                string tmpPath = System.IO.Path.GetTempFileName();
                string tmpPath2 = tmpPath.Replace(".tmp", ".pdf");
                System.IO.File.Delete(tmpPath);
                if (System.IO.File.Exists(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\DPDashBoard\ConsSostReport\" + node.GetDisplayText(6) + ".pdf"))
                {
                    System.IO.File.Copy(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\DPDashBoard\ConsSostReport\" + node.GetDisplayText(6) + ".pdf", tmpPath2);
                    IntPtr pHandle = this.ParentHandle != 0 ? new IntPtr(this.ParentHandle) : this.Handle;
                    // Viewer type 1 is used when UseWindowsPDFViewer is set, otherwise 0. The
                    // current skin name is passed on.
                    ShowPdfClass.ViewPdf((ShowPdfClass.ViewerTypeEnum)(dmodule.ConfigData.LocalConfigData.UseWindowsPDFViewer ? 1 : 0), tmpPath2, "Report cons. sost. " + node.GetDisplayText(6), pHandle, false, false, defaultLookAndFeel1.LookAndFeel.SkinName);
                }
                else
                {
                    WinControl.DPErrorMessage("Lista documenti inviati non trovata.", "Fattura Elettronica Pro");
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "File " + node.GetDisplayText(6) + ".pdf non trovato.");
                }
            }
        }

        /// <summary>
        /// Needs exactly one checked row whose status cell is "2". That is the code
        /// HandleReportFile writes when a PdV result reports an error, drawn with the red image.
        /// </summary>
        private void btReinvia_ItemClick(object sender, ItemClickEventArgs e)
        {
            TreeList tlRef = null;
            if (xtraTabControl1.SelectedTabPage == tabPageRiepilogo)
            {
                tlRef = tlSummaryData;
            }
            List<TreeListNode> checkedNodes = tlRef.GetAllCheckedNodes();
            TreeListNode node = null;
            if (checkedNodes.Count == 1)
            {
                node = checkedNodes[0];
            }
            else if (checkedNodes.Count == 0)
            {
                WinControl.DPErrorMessage("Nessun record di invio selezionato.", "Fattura Elettronica Pro");
                return;
            }
            else
            {
                WinControl.DPErrorMessage("Selezione multipla record invio non abilitata.", "Fattura Elettronica Pro");
                return;
            }

            // The cast to string holds because ApplayFilter stores every status as a trimmed
            // string.
            if (!((string)node.GetValue(tlRef.Columns["cStatoRiep"].AbsoluteIndex)).Trim().Equals("2"))
            {
                WinControl.DPErrorMessage("Impossibile reinviare un pacchetto non in stato di errore.", "Fattura Elettronica Pro");
                return;
            }

            int ret = 0;
            int ret2 = 0;
            DataSet dsSend = null;
            DataSet dsSend2 = null;
            string message = "";

            // The wait cursor is reset to the default at the end, whatever path is taken.
            this.Cursor = Cursors.WaitCursor;

            // Rebuilds the selection range from the dd/MM/yyyy cells, then passes it on as
            // yyyyMMdd.
            DateTime fromDate = DateTime.ParseExact(((string)node.GetValue(tlRef.Columns["cDataInizSelezRiep"].AbsoluteIndex)).Trim(), "dd/MM/yyyy", System.Globalization.CultureInfo.CurrentCulture);
            DateTime toDate = DateTime.ParseExact(((string)node.GetValue(tlRef.Columns["cDataFineSelezRiep"].AbsoluteIndex)).Trim(), "dd/MM/yyyy", System.Globalization.CultureInfo.CurrentCulture);

            // Only type "A" also loads a second data set for the range. For any other type, ret2
            // stays 0 and dsSend2 stays null.
            if (((string)node.GetValue(tlRef.Columns["cTipoReg"].AbsoluteIndex)).Trim().Equals("A"))
            {
                ret2 = dmodule.GetInvoiceAnotMTtoList(ref dsSend2, "A", fromDate.ToString("yyyyMMdd"), toDate.ToString("yyyyMMdd"));
            }

            // The package list is loaded by id before ret2 is checked, so the call runs even when
            // the type "A" load has failed.
            if ((ret = dmodule.GetInvoiceToStorageListFromIDCons(ref dsSend, ((string)node.GetValue(tlRef.Columns["cIDRiep"].AbsoluteIndex)).Trim())) == 0 && ret2 == 0)
            {
                // The row's type and id, the range and this form's handle go to the shared send
                // routine. A nonzero return shows the message it fills in. A return of 0 reloads
                // the grid so the new status appears.
                if (MessaInConservazioneForm.DoSendToStoreVH(dmodule, dsSend, ((string)node.GetValue(tlRef.Columns["cTipoReg"].AbsoluteIndex)).ToString().ToUpper().Trim(), fromDate, toDate, true, ref message, dsSend2, ((string)node.GetValue(tlRef.Columns["cIDRiep"].AbsoluteIndex)).Trim(), (uint)this.Handle.ToInt32(), defaultLookAndFeel1.LookAndFeel.SkinName) != 0)
                {
                    this.Cursor = Cursors.Default;
                    WinControl.DPErrorMessage(message, "Fattura Elettronica Pro");
                }
                else
                {
                    ApplayFilter();
                }
            }
            else
            {
                this.Cursor = Cursors.Default;
                string m = "";
                // Only -1 and -2 from the package list load get text. Any other code, including a
                // failure of only the type "A" load, shows an empty message.
                if (ret == -1)
                {
                    m = "Nessun dato tovato per la selezione immessa.";
                }
                else if (ret == -2)
                {
                    m = "Errore nella fase di lettura dei dati";
                }

                WinControl.DPErrorMessage(m, "Fattura Elettronica Pro");
            }

            this.Cursor = Cursors.Default;
        }

        private void btAggiornaGriglia_ItemClick(object sender, ItemClickEventArgs e)
        {
            ApplayFilter();
        }

        private void btApplyFilter_ItemClick(object sender, ItemClickEventArgs e)
        {
            ApplayFilter();
        }

        /// <summary>
        /// Clearing both editors makes ApplayFilter pass empty bounds to the summary query.
        /// </summary>
        private void btRemoveFilter_ItemClick(object sender, ItemClickEventArgs e)
        {
            dtpFromDate.EditValue = null;
            dtpToDate.EditValue = null;
            ApplayFilter();
        }

        private void btInfo_ItemClick(object sender, ItemClickEventArgs e)
        {
            lApplName.Text = MainForm.WinCaption;
            // Literal backslash-r-backslash-n sequences in the Version resource are turned into
            // real line breaks, and the library version is appended.
            lApplVer.Text = Properties.Resources.ResourceManager.GetString("Version", cul).Replace(@"\r\n", "\r\n") + DPFEPlibrary.GetVersion();
            this.flyoutPanelInfo.ShowPopup();
        }

        /// <summary>
        /// Moves every *.xml file from the source folder to the destination folder, deleting any
        /// same-named file there first. It returns -1 when the source folder is missing, -2 when
        /// the destination is missing, -3 when there are no XML files, -4 on an exception, and 0
        /// otherwise. Files moved before an exception stay moved.
        /// </summary>
        private int CopyReportFile(string sourceDir, string destDir)
        {
            if (!System.IO.Directory.Exists(sourceDir))
                return -1;
            if (!System.IO.Directory.Exists(destDir))
                return -2;
            var files = System.IO.Directory.GetFiles(sourceDir, "*.xml");
            if (files.Length == 0) return -3;

            try
            {
                foreach (var f in files)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Spostamento file " + f + " in " + destDir + @"\" + System.IO.Path.GetFileName(f));

                    if (System.IO.File.Exists(destDir + @"\" + System.IO.Path.GetFileName(f)))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Cancellazioen file " + destDir + @"\" + System.IO.Path.GetFileName(f) + " già esistente.");
                        System.IO.File.Delete(destDir + @"\" + System.IO.Path.GetFileName(f));
                    }
                    System.IO.File.Move(f, destDir + @"\" + System.IO.Path.GetFileName(f));
                }
            }
            catch (Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Errore spostando il file : " + ex.Message);
                return -4;
            }

            return 0;
        }

        /// <summary>
        /// Processes each XML result file in sourceDir as fileType "PdV" or "RdV" and appends one
        /// HTML table row per file to repStr. It returns -1 when the folder is missing, -2 when the
        /// type is empty, and -4 on an unexpected exception. Otherwise it returns 0, even when
        /// individual files failed; those failures appear only as row text.
        /// </summary>
        private int HandleReportFile(string fileType, string sourceDir, ref string repStr)
        {
            if (!System.IO.Directory.Exists(sourceDir))
                return -1;
            if (String.IsNullOrEmpty(fileType))
                return -2;

            IDbTransaction tr = null;
            try
            {
                var files = System.IO.Directory.GetFiles(sourceDir, "*.xml");

                String etichetta = "";
                String retDescr = "";
                String retString = "";
                String retError = "";
                String idConsOstPacing = "0";
                String idErpPacking = "0";
                String idVH = "";
                String idPack = "";
                Int32 pos = 0;
                Int32 res2 = 0;
                XmlReaderClass reader = new XmlReaderClass();
                foreach (var f in files)
                {
                    // The package ids are reset for each file. The label and the other values read
                    // below are overwritten only when read again.
                    idConsOstPacing = "0";
                    idErpPacking = "0";

                    // A file that cannot be opened adds no row, but it is still deleted at the end
                    // of the iteration.
                    if (reader.OpenFile(f) == 0)
                    {
                        if (fileType.Equals("PdV"))
                        {
                            etichetta = reader.GetNodeValue("SelfDescription/SourceIdV/Path", "", "").ToString();
                            try
                            {
                                // A label containing "index", in any case, loses its first 15 and
                                // last 4 characters; other labels lose their first 9 and last 4.
                                // For example, a 30-character "index" label gives the 11
                                // characters at positions 15–25. A label too short for this
                                // throws.
                                if (etichetta.ToLower().Contains("index"))
                                {
                                    idConsOstPacing = etichetta.Substring(15, etichetta.Length - 19);
                                }
                                else
                                {
                                    idConsOstPacing = etichetta.Substring(9, etichetta.Length - 13);
                                }
                            }
                            catch (Exception ex)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Impossibile ricavare Id pacchetto conservazione : " + ex.Message);
                                try
                                {
                                    // When no id can be derived, the file is moved to the
                                    // configured PdV folder with a .bak suffix, or deleted when
                                    // the move fails. In both cases no row is added.
                                    System.IO.File.Move(f, dmodule.ConfigData.VARHUBConseSostVDIRPath + @"\" + System.IO.Path.GetFileName(f) + ".bak");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "File " + System.IO.Path.GetFileName(f) + ".bak ripristinato in " + dmodule.ConfigData.VARHUBConseSostVDIRPath);
                                }
                                catch (Exception exc)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Impossibile ripristinare file in cartella di origine : " + ex.Message);
                                    System.IO.File.Delete(f);
                                }
                                continue;
                            }
                        }
                        else if (fileType.Equals("RdV"))
                        {
                            try
                            {
                                idVH = reader.GetNodeValue("VdV/VdVGroup/MoreInfo/PdV/ID", "", "").ToString();
                                // The ERP package id is the text after the last underscore, so
                                // "abc_42" gives "42". With no underscore it stays "0".
                                pos = idVH.LastIndexOf("_");
                                if (pos >= 0)
                                    idErpPacking = idVH.Substring(pos + 1);
                                idPack = reader.GetNodeValue("VdV/VdVGroup/MoreInfo/PdV/UUID", "", "").ToString();
                                etichetta = reader.GetNodeValue("VdV/VdVGroup/MoreInfo/PdV/Path", "", "").ToString();
                            }
                            catch (Exception ex)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Impossibile ricavare Id pacchetto conservazione : " + ex.Message);
                                try
                                {
                                    // Extraction failures for RdV files are moved to the RdV
                                    // folder with a .bak suffix instead.
                                    File.Move(f, dmodule.ConfigData.VARHUBConseSostHDIRPath + @"\" + System.IO.Path.GetFileName(f) + ".bak");
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "File " + System.IO.Path.GetFileName(f) + ".bak ripristinato in " + dmodule.ConfigData.VARHUBConseSostHDIRPath);
                                }
                                catch (Exception exc)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Impossibile ripristinare file in cartella di origine : " + ex.Message);
                                    File.Delete(f);
                                }
                                continue;
                            }
                        }

                        // "00" means success. Any other code also reads ReturnErr, which is
                        // appended to the outcome text stored below.
                        retString = reader.GetNodeValue("VdV/MoreInfo/Result/ReturnCode", "", "").ToString();
                        retDescr = reader.GetNodeValue("VdV/MoreInfo/Result/ReturnString", "", "").ToString();
                        if (!retString.Equals("00")) retError = reader.GetNodeValue("VdV/MoreInfo/Result/ReturnErr", "", "").ToString();
                        if (fileType.Equals("PdV"))
                        {
                            if (etichetta.ToLower().Contains("index"))
                                repStr += "<tr><td>" + etichetta + "</td><td>" + etichetta.Substring(15, etichetta.Length - 19) + "</td>";
                            else
                                repStr += "<tr><td>" + etichetta + "</td><td>" + etichetta.Substring(9, etichetta.Length - 13) + "</td>";
                        }
                        else if (fileType.Equals("RdV"))
                        {
                            // RdV labels lose their first 16 and last 4 characters for the
                            // report's id cell.
                            repStr += "<tr><td>" + etichetta + "</td><td>" + etichetta.Substring(16, etichetta.Length - 20) + "</td>";
                        }

                        string idConserStr = "";
                        string filterExp = "";

                        // A PdV file finds its row by the quoted package id. An RdV file finds it
                        // by the numeric ERP id, and a non-numeric id becomes -1.
                        if (fileType.Equals("PdV"))
                        {
                            if (etichetta.ToLower().Contains("index"))
                                filterExp = "IDCONSOST = '" + SqlQuote(etichetta.Substring(15, etichetta.Length - 19)) + "'";
                            else
                                filterExp = "IDCONSOST = '" + SqlQuote(etichetta.Substring(9, etichetta.Length - 13)) + "'";
                        }
                        else if (fileType.Equals("RdV"))
                        {
                            long idErpNum;
                            filterExp = "IDERPPACK = " + (long.TryParse(idErpPacking.Trim(), out idErpNum) ? idErpNum.ToString() : "-1");
                        }

                        CDataCursor db = dmodule.dbTableConserVH.Select2(filterExp, "", true, null);
                        // With no matching row, an error row is written and the loop moves to the
                        // next file. Because of this skip, the file is not deleted and stays in
                        // the temporary folder.
                        if (!db.Eof)
                        {
                            idConserStr = db.GetCurrentItem().GetFieldValue("IDCONSOST", false) != null ? db.GetCurrentItem().GetFieldValue("IDCONSOST", false).ToString().Trim() : "";
                        }
                        else
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Errore reperimento record erp_pack");
                            repStr += "<td>" + "Errore reperimento record erp_pack da database" + "</td></tr>";
                            continue;
                        }
                        // A status already at "6", the value written on RdV success, stops a PdV
                        // result from changing STATOCONS and ESITO below.
                        string statoCons = db.GetCurrentItem().GetFieldValue("STATOCONS", false) != null ? db.GetCurrentItem().GetFieldValue("STATOCONS", false).ToString().Trim() : "";
                        // Clears the table object's field buffer before the fields for this file
                        // are set.
                        dmodule.dbTableConserVH.ClearAllFieldsValue();

                        // One transaction per file covers the package update, the header update
                        // and the log insert. A failure in any of the three rolls back all of
                        // them.
                        tr = dmodule.dbTableConserVH.dbConnection.StartTransaction();


                        if (fileType.Equals("PdV") && !statoCons.Equals("6"))
                        {
                            // A PdV result sets "3" on success and "2" on error. These are drawn
                            // with the green and red images.
                            dmodule.dbTableConserVH.SetFieldValue("STATOCONS", retString.Equals("00") ? "3" : "2");
                        }
                        else if (fileType.Equals("RdV"))
                        {
                            // An RdV result sets "6", drawn with the blue image, only on success.
                            // The package UUID is stored whatever the outcome.
                            if (retString.Equals("00"))
                            {
                                dmodule.dbTableConserVH.SetFieldValue("STATOCONS", "6");
                            }
                            dmodule.dbTableConserVH.SetFieldValue("VHUUID", idPack);
                        }
                        if (!statoCons.Equals("6"))
                        {
                            // On failure the text is the description, a colon, then the error, for
                            // example "X : Y".
                            dmodule.dbTableConserVH.SetFieldValue("ESITO", retString.Equals("00") ? retDescr : (retDescr + " : " + retError));
                        }
                        // The raw XML is stored as a blob. btViewEsito_ItemClick reads back the
                        // PdV copy in FILEESITOVH1.
                        if (fileType.Equals("PdV"))
                        {
                            dmodule.dbTableConserVH.SetBlobFromFile("FILEESITOVH1", f);
                        }
                        else if (fileType.Equals("RdV"))
                        {
                            dmodule.dbTableConserVH.SetBlobFromFile("FILEESITOVH2", f);
                        }
                        dmodule.dbTableConserVH.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                        dmodule.dbTableConserVH.SetFieldValue("ULT_AGG", System.DateTime.Now.ToString("yyyyMMdd"));
                        if (fileType.Equals("PdV"))
                        {
                            // The PdV update is keyed on the id derived from the label and also
                            // requires STATO 'S'. The RdV update is keyed on the ERP id.
                            res2 = dmodule.dbTableConserVH.Update("IDCONSOST = '" + SqlQuote(idConsOstPacing) + "' AND STATO = 'S'", tr);
                        }
                        else if (fileType.Equals("RdV"))
                        {
                            res2 = dmodule.dbTableConserVH.Update("IDERPPACK = '" + SqlQuote(idErpPacking) + "'", tr);
                        }
                        if (res2 != 0)
                        {
                            repStr += "<td>Errore aggiornamento dati database</td></tr>";
                            dmodule.dbTableConserVH.dbConnection.DoRollBack(ref tr);
                        }
                        else
                        {
                            // Header rows for the package get the same status code as the package
                            // row, keyed on the id read from the database row.
                            dmodule.dbTableTestaXml.ClearAllFieldsValue();
                            if (fileType.Equals("PdV") && !statoCons.Equals("6"))
                            {
                                dmodule.dbTableTestaXml.SetFieldValue("CONSOSTSTATO", retString.Equals("00") ? "3" : "2");
                            }
                            else if (fileType.Equals("RdV"))
                            {
                                if (retString.Equals("00"))
                                {
                                    dmodule.dbTableTestaXml.SetFieldValue("CONSOSTSTATO", "6");
                                }
                            }
                            dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", System.DateTime.Now.ToString("yyyyMMdd"));
                            res2 = dmodule.dbTableTestaXml.Update("IDCONSOST = '" + SqlQuote(idConserStr) + "'", tr);
                            if (res2 != 0)
                            {
                                repStr += "<td>Errore aggiornamento dati database</td></tr>";
                                dmodule.dbTableConserVH.dbConnection.DoRollBack(ref tr);
                            }
                            else
                            {
                                dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                // The log row has IDTESTATA "-2" and takes its IDRIGA from
                                // GetNumber inside the same transaction, so a rollback discards
                                // the numbered row as well.
                                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", "-2");
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, tr));
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", "");
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", "");
                                if (fileType.Equals("PdV"))
                                {
                                    // The operation code is written as two uppercase hex digits,
                                    // so an enum value of 10 becomes "0A".
                                    dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.ConservazioneInviata).ToString("X2"));
                                }
                                else if (fileType.Equals("RdV"))
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.ConservazioneEsito).ToString("X2"));
                                }
                                dmodule.dbTableRigheXml.SetFieldValue("DATA", System.DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA", System.DateTime.Now.ToString("HH:mm:ss.fff"));
                                if (fileType.Equals("PdV"))
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esito consegna a Var Hub : " + retDescr);
                                }
                                else if (fileType.Equals("RdV"))
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esito messa in conservazione : " + retDescr);
                                }

                                // The package id is the one read from the database row, whichever
                                // file type or label form is being handled.
                                dmodule.dbTableRigheXml.SetFieldValue("IDCONSOST", idConserStr);
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", System.DateTime.Now.ToString("yyyyMMdd"));
                                if (dmodule.dbTableRigheXml.Insert(tr) != 0)
                                {
                                    repStr += "<td>Errore aggiornamento dati database</td></tr>";
                                    dmodule.dbTableConserVH.dbConnection.DoRollBack(ref tr);
                                }
                                else
                                {
                                    repStr += "<td>Elaborato con successo.</td></tr>";
                                    dmodule.dbTableConserVH.dbConnection.DoCommit(ref tr);
                                }
                            }
                        }
                        // DoRollBack runs when tr is still non-null after the branches above. Both
                        // DoCommit and DoRollBack take tr by ref.
                        if (tr != null)
                        {
                            dmodule.dbTableConserVH.dbConnection.DoRollBack(ref tr);
                        }
                    }
                    // Removes the processed copy from the temporary folder, including a file whose
                    // OpenFile failed.
                    System.IO.File.Delete(f); 
                }
            }
            catch (Exception ex)
            {
                // Any unexpected exception rolls back an open transaction and stops the loop,
                // leaving the remaining files in the temporary folder.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "HandleReportFile eccezione generica : " + ex.Message);
                if (tr != null)
                {
                    dmodule.dbTableConserVH.dbConnection.DoRollBack(ref tr);
                }
                return -4;
            }



            return 0;
        }

        /// <summary>
        /// Builds one HTML report covering two passes. PdV results move from the configured PdV
        /// folder to a temporary EsitoVHCONSE subfolder for the company code; RdV results move from
        /// the RdV folder to a ReportVHCONSE subfolder. Each pass is then handled. PdV runs first,
        /// so when both results for a package arrive in one run, the RdV outcome is written last.
        /// </summary>
        private void btRiceviVH_ItemClick(object sender, ItemClickEventArgs e)
        {
            Int32 ret = 0;

            string repStr = "<html><body>";

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio funzione");

            // Both passes run only when MainDll reports that its temporary path exists after the
            // create call.
            MainDll.CreateTmpPath4DownlMail(dmodule.ConfigData.CodDitta);
            if (MainDll.FetTmpPathExist)
            {
                repStr += "<p style = \"text-align: center;\"><strong>Elaborazione resoconto validazione pacchetti di versamento</strong></p><p style = \"text-align: left;\">Cartella deposito file : " + dmodule.ConfigData.VARHUBConseSostVDIRPath + "</p><p style = \"text-align: left;\">Tipo file              : PdV</p>";
                if ((ret = CopyReportFile(dmodule.ConfigData.VARHUBConseSostVDIRPath, System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathEsitoVHCONSE + @"\" + dmodule.ConfigData.CodDitta)) == 0)
                {
                    repStr += "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\"><tr><td style=\"text-align: left;\"><strong>Nome file</strong></td><td style=\"text-align: left;\"><strong>ID pacchetto</strong></td><td style=\"text-align: left;\"><strong>Esito</strong></td></tr>";
                    // The return code is not checked. Failures for individual files appear only in
                    // the table rows.
                    HandleReportFile("PdV", (System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathEsitoVHCONSE + @"\" + dmodule.ConfigData.CodDitta), ref repStr);
                    repStr += "</table>";
                }
                else
                {
                    // -3 gets its own "no files" text. Any other code is shown by number.
                    if (ret == -3)
                    {
                        repStr += "<p style = \"text-align: left;\"><strong>Nessun file disponibile per l'elaborazione.</strong></p>";
                    }
                    else
                    {
                        repStr += "<p style = \"text-align: left;\"><strong>Errore copia file report (code " + ret.ToString() + ").</strong></p>";
                    }
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Errore copia file report (code " + ret.ToString() + "). Impossibile procedere.");
                }

                repStr += "<p style = \"text-align: center;\"><strong>Elaborazione Rapporti di Versamento</strong></p><p style = \"text-align: left;\">Cartella deposito file : " + dmodule.ConfigData.VARHUBConseSostHDIRPath + "</p><p style = \"text-align: left;\">Tipo file              : RdV</p>";
                if ((ret = CopyReportFile(dmodule.ConfigData.VARHUBConseSostHDIRPath, System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathReportVHCONSE + @"\" + dmodule.ConfigData.CodDitta)) == 0)
                {
                    repStr += "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\"><tr><td style=\"text-align: left;\"><strong>Nome file</strong></td><td style=\"text-align: left;\"><strong>ID pacchetto</strong></td><td style=\"text-align: left;\"><strong>Esito</strong></td></tr>";
                    HandleReportFile("RdV", (System.IO.Path.GetTempPath() + @"\" + MainDll.FepTmpSubPathReportVHCONSE + @"\" + dmodule.ConfigData.CodDitta), ref repStr);
                    repStr += "</table>";
                }
                else
                {
                    if (ret == -3)
                    {
                        repStr += "<p style = \"text-align: left;\"><strong>Nessun file disponibile per l'elaborazione.</strong></p>";
                    }
                    else
                    {
                        repStr += "<p style = \"text-align: left;\"><strong>Errore copia file report (code " + ret.ToString() + ").</strong></p>";
                    }
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Errore copia file report (code " + ret.ToString() + "). Impossibile procedere.");
                }

                repStr += "</body></html>";

                // The report is shown modally and disposed. The grid is reloaded afterwards so the
                // new status codes appear.
                ViewValidateResultForm frmResult = new ViewValidateResultForm(repStr, dmodule, this);
                frmResult.Text = "Fattura Elettronica Pro - Report elaborazione esiti messa in conservazione sostitutiva";
                frmResult.ShowDialog(this);
                frmResult.Dispose();
                ApplayFilter();
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERR, "Impossibile trovare/creare carrtelle locali di elaborazione.");
                WinControl.DPErrorMessage("Impossibile trovare/creare carrtelle locali di elaborazione.", "Fattura Elettronica Pro");
            }
        }

        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            float scaleFactor = 1F;
            int x = 0;
            // Half the flyout width, 160 for the designer's 320, is the x position of the second
            // column of icons. The labels in that column sit 29 pixels further right.
            int labelWidth = (this.flyoutLegend.Width / 2);

            // An open legend is closed first so it reopens with the new height and layout.
            if (this.flyoutLegend.IsPopupOpen)
            {
                this.flyoutLegend.HidePopup();
            }
            this.flyoutLegend.Height = (int)Math.Round(140 * scaleFactor);
            this.flyoutLegend.Refresh();

            this.labelFlag1.Text = "Cons. Sost.";
            this.labelGray.Text = "Nessuna operazione";
            this.labelPurple.Text = "In attesa notifica esito";
            this.labelRed.Text = "Errore Conservazione";
            this.labelGreen.Text = "Messa in cons. accettata";
            this.labelBlue.Text = "Messa in cons. eseguita";

            this.labelFlag1.Location = new Point((int)Math.Round(11 * scaleFactor), (int)Math.Round(29 * scaleFactor));
            this.pictureGray.Location = new Point((int)Math.Round(11 * scaleFactor), (int)Math.Round(49 * scaleFactor));
            this.labelGray.Location = new Point((int)Math.Round(39 * scaleFactor), (int)Math.Round(53 * scaleFactor));
            this.picturePurple.Location = new Point((int)Math.Round((labelWidth + x) * scaleFactor), (int)Math.Round(49 * scaleFactor));
            this.labelPurple.Location = new Point((int)Math.Round((labelWidth + 29 + x) * scaleFactor), (int)Math.Round(53 * scaleFactor));
            this.pictureRed.Location = new Point((int)Math.Round(11 * scaleFactor), (int)Math.Round(80 * scaleFactor));
            this.labelRed.Location = new Point((int)Math.Round(39 * scaleFactor), (int)Math.Round(85 * scaleFactor));
            this.labelBlue.Location = new Point((int)Math.Round(39 * scaleFactor), (int)Math.Round(116 * scaleFactor));
            this.pictureBlue.Location = new Point((int)Math.Round(11 * scaleFactor), (int)Math.Round(111 * scaleFactor));
            this.pictureGreen.Location = new Point((int)Math.Round((labelWidth + x) * scaleFactor), (int)Math.Round(80 * scaleFactor));
            this.labelGreen.Location = new Point((int)Math.Round((labelWidth + 29 + x) * scaleFactor), (int)Math.Round(85 * scaleFactor));
            // Yellow, black and the send-error box are hidden, leaving the five states this grid
            // uses: gray, purple, red, green and blue.
            this.pictureYellow.Visible = false;
            this.labelYellow.Visible = false;
            this.pictureBlack.Visible = false;
            this.labelBlack.Visible = false;
            this.edSendError.Visible = false;
            this.flyoutLegend.ShowPopup();
        }

        /// <summary>
        /// Needs exactly one checked row. The row's id in column 6 selects the package record, and
        /// only a record at status "2" has its stored PdV result shown.
        /// </summary>
        private void btViewEsito_ItemClick(object sender, ItemClickEventArgs e)
        {
            TreeList tlRef = null;
            if (xtraTabControl1.SelectedTabPage == tabPageRiepilogo)
            {
                tlRef = tlSummaryData;
            }
            List<TreeListNode> checkedNodes = tlRef.GetAllCheckedNodes();
            TreeListNode node = null;
            if (checkedNodes.Count == 1)
            {
                node = checkedNodes[0];
            }
            else if (checkedNodes.Count == 0)
            {
                WinControl.DPErrorMessage("Nessun record di invio selezionato.", "Fattura Elettronica Pro");
                return;
            }
            else
            {
                WinControl.DPErrorMessage("Selezione multipla record invio non abilitata.", "Fattura Elettronica Pro");
                return;
            }

            dmodule.dbTableConserVH.ClearAllFieldsValue();
            // Clears the field buffer, then selects by the quoted id trimmed from the grid cell.
            CDataCursor db = dmodule.dbTableConserVH.Select2("IDCONSOST = '" + SqlQuote(node.GetDisplayText(6).Trim()) + "'");
            if (!db.Eof)
            {
                if (db.GetCurrentItem().GetFieldValue("STATOCONS", false).ToString().Trim().Equals("2"))
                {
                    byte[] data = (byte[])db.GetCurrentItem().GetFieldValue("FILEESITOVH1", false);
                    // The header paragraph uses the id from the database row and the date text
                    // from grid column 3.
                    string repStr = "<html><body>" + "<p style = \"text-align: center;\"><strong>Resoconto validazione pacchetto di versamento</strong></p><p style = \"text-align: left;\">Tipo file        : PdV</p><p style = \"text-align: left;\">Pacchetto invio  : erp_pack_" + db.GetCurrentItem().GetFieldValue("IDCONSOST", false).ToString().Trim() + " del " + node.GetDisplayText(3).ToString().Trim() + "</p>";
                    XmlReaderClass reader = new XmlReaderClass();
                    // The PdV XML written by HandleReportFile is parsed from memory. When it
                    // cannot be opened, no dialog appears.
                    if (reader.OpenFile(new MemoryStream(data)) == 0)
                    {
                        object repRetErr = reader.GetNodeValue("VdV/MoreInfo/Result/ReturnErr", "", "");
                        repStr += repRetErr != null ? "<p>" + repRetErr.ToString().Trim() + "</p>" : "";
                        // Adds one paragraph per FileGroup node. Each such node must have a
                        // MoreInfo/Result/ReturnErr child to supply the text.
                        foreach (XmlNode n in reader.GetNodesValue("FileGroup"))
                        {
                            repStr += "<p>" + n.SelectSingleNode("MoreInfo/Result/ReturnErr").InnerText.Trim() + "</p>";
                        }
                        repStr += "</body></html>";
                        ViewValidateResultForm frmResult = new ViewValidateResultForm(repStr, dmodule, this);
                        frmResult.Text = "Fattura Elettronica Pro - Resoconto esiti validazione pacchetto di versamento in conservazione sostitutiva";
                        frmResult.ShowDialog(this);
                        frmResult.Dispose();
                    }
                }
                else
                {
                    WinControl.DPErrorMessage("L'invio selezionato non è in stato di errore. nessun dato da visualizzare.", "Fattura Elettronica Pro");
                }
            }
            else
            {
                WinControl.DPErrorMessage("Dati non reperibili per l'invio selezionato.", "Fattura Elettronica Pro");
            }
        }
    }
}
