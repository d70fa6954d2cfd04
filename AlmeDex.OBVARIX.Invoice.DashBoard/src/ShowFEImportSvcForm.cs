/*
 * Reads a log of bulk invoice imports from the database and lets the user mark failed imports as
 * handled. When the form is shown it registers its window handle and runs the filter action once.
 * That action builds a dialect-specific SELECT joining the log to invoice header rows, formats
 * each row into display strings and fills a flat, checkable tree list. The custom sort parses
 * those display strings back into times. The mark action reads the return code and IDN back from
 * each checked node's cells, updates the log rows through the shared data module, then reloads the
 * list with the same filter. Every step depends on the column order set in InitializeComponent,
 * which matches the positions in each row's value array.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Ribbon window listing the bulk invoice import log, with filters and an action that marks
    /// error rows as handled.
    /// </summary>
    public class ShowFEImportSvcForm : RibbonForm
    {
        /// <summary>
        /// Set once in the constructor; supplies the connection, the log and header table objects,
        /// the join used for reading, and lastSqlError. If it is null, the filter action does
        /// nothing but clear the list.
        /// </summary>
        private DataModule dModule;
        private IContainer components;
        private RibbonControl ribbon;
        private RibbonPage ribbonPage1;
        private RibbonPageGroup ribbonPageGroup1;
        private RibbonStatusBar ribbonStatusBar;
        private DevExpress.LookAndFeel.DefaultLookAndFeel defaultLookAndFeel1;
        private RibbonPageGroup ribbonPageGroup2;
        private TreeList treeList1;
        private BarButtonItem btApplyFilter;
        private BarButtonItem barButtonItem1;
        private BarButtonItem btApplyFilter1;
        private BarButtonItem btClearFiler1;
        private RibbonPageGroup ribbonPageGroup3;
        private RepositoryItemDateEdit repositoryItemDateEdit1;
        private RepositoryItemDateEdit repositoryItemDateEdit2;
        private RepositoryItemDateEdit repositoryItemDateEdit3;
        private RepositoryItemDateEdit repositoryItemDateEdit4;
        private RibbonPageGroup ribbonPageGroupDataRicez;
        private RibbonPageGroup ribbonPageGroup4;
        private RibbonPageGroup ribbonPageGroup5;
        /// <summary>
        /// Upper bound of the DATA filter; it is read only when its EditValue is non-null and has
        /// non-empty text.
        /// </summary>
        private BarEditItem edToDate1;
        private RepositoryItemDateEdit repositoryItemDateEdit5;
        private BarEditItem edFromDate1;
        private RepositoryItemDateEdit repositoryItemDateEdit6;
        private BarStaticItem lFromDate1;
        private BarStaticItem lToDate1;
        /// <summary>
        /// Holds the status text that picks the WHERE clause, starting at "Solo con errori".
        /// </summary>
        private BarEditItem edStatus1;
        private RepositoryItemComboBox repositoryItemComboBox1;
        private BarStaticItem lStatus1;
        private RibbonPageGroup ribbonPageGroup6;
        /// <summary>
        /// Holds the row cap, written as text into TOP, ROWNUM, LIMIT or FETCH FIRST.
        /// </summary>
        private BarEditItem edMaxRecNum1;
        private RepositoryItemSpinEdit repositoryItemSpinEdit1;
        private BarStaticItem lMaxrecNum1;
        /// <summary>
        /// These eight columns are added to the tree in this order, so their positions 0 to 7 match
        /// the per-row value array; only the IDN column is never made visible.
        /// </summary>
        private TreeListColumn colData;
        private TreeListColumn colOra;
        private TreeListColumn colRetVal;
        private TreeListColumn colErrore;
        private TreeListColumn colNomeFile;
        private TreeListColumn colIDN;
        private TreeListColumn colDataFat;
        private TreeListColumn colNumFatt;
        private BarButtonItem btChangeShowYN;

        /// <summary>
        /// Only stores the module; the first query runs later, from the Shown handler.
        /// </summary>
        public ShowFEImportSvcForm(DataModule dataModule)
        {
            // Set before InitializeComponent so the controls created there pick up this font.
            WindowsFormsSettings.DefaultFont = new Font("Tahoma", 8.25f);
            InitializeComponent();
            dModule = dataModule;
        }

        /// <summary>
        /// Timestamp prefix for trace lines.
        /// </summary>
        private static string Stamp()
        {
            // Uses the current culture's default date and time format.
            return "[" + DateTime.Now.ToString() + "] ";
        }

        private void btApplyFilter1_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The list is cleared before the connection checks, so it stays empty when there is no
            // module or connection.
            treeList1.Nodes.Clear();
            if (dModule == null)
                return;
            if (!dModule.dbConnection1.IsConnected)
                return;

            // Lower-casing lets the Contains checks below match dialect names regardless of case;
            // the upper-cased table names qualify columns in the join, WHERE and ORDER BY.
            string dbms = dModule.dbTableFEImpotLog.dbConnection.DBMS.ToLower();
            string logTable = dModule.dbTableFEImpotLog.TableName.ToUpper();
            string headTable = dModule.dbTableTestaXml.TableName.ToUpper();
            // The row cap comes from a spin edit limited to 5–100 with a default of 100, and it is
            // written into whichever row-limiting syntax the database dialect uses below.
            string maxRecords = edMaxRecNum1.EditValue.ToString();

            // For example, with SQL Server, the default status, no dates and a cap of 100, the
            // text becomes SELECT TOP 100 <fields>FROM <LOG> LEFT JOIN <HEAD> ON ... WHERE
            // <LOG>.RETCOD <> 0 AND MOSTRA_SN = 'S' ORDER BY <LOG>.DATA DESC, <LOG>.ORA DESC.
            string sql = "SELECT ";
            // SQL Server takes its row cap as TOP right after SELECT, before the field list.
            if (dbms.Contains("sql server"))
                sql += "TOP " + maxRecords + " ";
            // The LEFT JOIN keeps log rows that have no matching header row by NOMEXML.
            sql += dModule.dbJoinTestaImportFE.GetFieldListForSelect()
                 + "FROM " + logTable
                 + " LEFT JOIN " + headTable
                 + " ON " + logTable + ".NOMEXML = " + headTable + ".NOMEXML ";

            // Each fragment added to this clause ends with a space, so the next "AND ", "WHERE" or
            // "ORDER BY" never runs into it.
            string where = "";
            // A null status adds no status condition, which gives the same result as "Tutte".
            if (edStatus1.EditValue != null)
            {
                // The default branch covers the initial choice "Solo con errori": error rows still
                // flagged MOSTRA_SN = 'S', meaning not yet marked as handled. "Tutte" leaves the
                // status filter empty.
                switch (edStatus1.EditValue.ToString().Trim())
                {
                    // 'N' is the value the mark action writes, so this choice lists rows already
                    // marked as handled.
                    case "Errori gestiti":
                        where += logTable + ".RETCOD <> 0 AND MOSTRA_SN = 'N' ";
                        break;
                    case "Tutti gli errori":
                        where += logTable + ".RETCOD <> 0 ";
                        break;
                    case "Esito positivo":
                        where += logTable + ".RETCOD = 0 ";
                        break;
                    case "Tutte":
                        where = "";
                        break;
                    default:
                        where += logTable + ".RETCOD <> 0 AND MOSTRA_SN = 'S' ";
                        break;
                }
            }

            // DATA is compared as a yyyyMMdd string, so text order matches date order. For
            // example, 5 March 2024 becomes '20240305'. Each bound is applied only when its editor
            // holds a value.
            if (edFromDate1.EditValue != null && !string.IsNullOrEmpty(edFromDate1.EditValue.ToString()))
            {
                // "AND " is added only when an earlier condition exists, so a query filtered only
                // by date starts directly with the DATA condition.
                if (!string.IsNullOrEmpty(where))
                    where += "AND ";
                where += logTable + ".DATA >= '" + ((DateTime)edFromDate1.EditValue).ToString("yyyyMMdd") + "' ";
            }
            if (edToDate1.EditValue != null && !string.IsNullOrEmpty(edToDate1.EditValue.ToString()))
            {
                if (!string.IsNullOrEmpty(where))
                    where += "AND ";
                where += logTable + ".DATA <= '" + ((DateTime)edToDate1.EditValue).ToString("yyyyMMdd") + "' ";
            }

            // The WHERE keyword is emitted only when at least one condition was built.
            if (!string.IsNullOrEmpty(where))
                sql += "WHERE " + where;

            // Because rows are ordered newest first, the cap in each dialect keeps the most recent
            // rows.
            sql += "ORDER BY " + logTable + ".DATA DESC, " + logTable + ".ORA DESC ";

            // Oracle has no TOP or LIMIT in this form, so the ordered query is wrapped and the cap
            // becomes a ROWNUM condition on the outer query, applied after the ordering.
            if (dbms.Contains("oracle"))
                sql = "SELECT * FROM (" + sql + ") WHERE ROWNUM <= " + maxRecords + " ";

            // LIMIT and FETCH FIRST must come after ORDER BY, so these dialects are handled only
            // once the ordering clause is in place.
            if (dbms.Contains("mysql") || dbms.Contains("postgresql") || dbms.Contains("sqlite") || dbms.Contains("mariadb"))
                sql += "LIMIT " + maxRecords + " ";
            else if (dbms.Contains("db2"))
                sql += "FETCH FIRST " + maxRecords + " ROWS ONLY ";

            // The full statement is traced before it runs, so the text that produced an error can
            // be seen in the trace.
            Trace.WriteLine(Stamp() + "(ShowFEImportSvcForm - ApplayFilter Select data = " + sql);

            // If the query throws, rows stays null and the list is left empty.
            List<DBTableObj> rows = null;
            try
            {
                rows = dModule.dbJoinTestaImportFE.SelectBySql(sql, true);
                // A SQL error reported through lastSqlError is only traced, not raised.
                if (!string.IsNullOrEmpty(dModule.lastSqlError))
                    Trace.WriteLine(Stamp() + "(ShowFEImportSvcForm - ApplayFilter) error : " + dModule.lastSqlError);
            }
            catch (Exception ex)
            {
                Trace.WriteLine(Stamp() + "(ShowFEImportSvcForm - ApplayFilter) sql error : " + ex.Message);
            }

            // With no rows the list stays empty, but the columns are still sized below.
            if (rows != null)
            {
                foreach (DBTableObj row in rows)
                {
                    // Array positions follow the tree column order. The IDN goes last (index 7)
                    // into the hidden column that the mark action reads.
                    object[] values = new object[treeList1.Columns.Count];

                    try
                    {
                        string date = row.GetFieldValue("FEPIMPFEDATA", false).ToString();
                        // A stored date such as "20240305" is shown as "05/03/2024". A value
                        // shorter than 8 characters throws here, and the cell is left blank
                        // instead of dropping the row.
                        values[0] = date.Substring(6, 2) + "/" + date.Substring(4, 2) + "/" + date.Substring(0, 4);
                    }
                    catch (Exception ex)
                    {
                        values[0] = "";
                        Trace.WriteLine(Stamp() + "(ShowFEImportSvcForm - ApplayFilter) Error parse FEPIMPFE.DATA = " + ex.Message);
                    }

                    try
                    {
                        string time = row.GetFieldValue("FEPIMPFEORA", false).ToString().Trim();
                        // A stored time such as "143005123" (HHmmssfff) is shown as
                        // "14:30:05.123". The column sort parses this exact format back.
                        values[1] = time.Substring(0, 2) + ":" + time.Substring(2, 2) + ":" + time.Substring(4, 2) + "." + time.Substring(6, 3);
                    }
                    catch (Exception ex)
                    {
                        values[1] = "";
                        Trace.WriteLine(Stamp() + "(ShowFEImportSvcForm - ApplayFilter) Error parse FEPIMPFE.ORA = " + ex.Message);
                    }

                    try
                    {
                        string invoiceDate = row.GetFieldValue("TESTAXMLDATAFAT", false).ToString();
                        values[2] = invoiceDate.Substring(6, 2) + "/" + invoiceDate.Substring(4, 2) + "/" + invoiceDate.Substring(0, 4);
                    }
                    catch (Exception ex)
                    {
                        values[2] = "";
                        Trace.WriteLine(Stamp() + "(ShowFEImportSvcForm - ApplayFilter) Error parse TESTAXML.DATAFAT = " + ex.Message);
                    }

                    // Column 4 keeps the return code as text; the mark action converts it back
                    // with Convert.ToInt32 to decide whether a row can be marked.
                    values[3] = row.GetFieldValue("TESTAXMLNUMFAT", false).ToString().Trim();
                    values[4] = row.GetFieldValue("FEPIMPFERETCOD", false).ToString().Trim();
                    values[5] = row.GetFieldValue("FEPIMPFEERRORMSG", false).ToString().Trim();
                    values[6] = row.GetFieldValue("FEPIMPFENOMEXML", false).ToString().Trim();
                    values[7] = row.GetFieldValue("FEPIMPFEIDN", false).ToString().Trim();
                    // Each row is added as a top-level node, so the tree is a flat list.
                    treeList1.Nodes.Add(values);
                }
            }
            // Sizing runs after every reload as well as on resize, so the widths follow the
            // current client area.
            AdjustColumnsFirmaFatt();
        }

        private void AdjustColumnsFirmaFatt()
        {
            // The seven visible columns take 12/12/12/12/8/32/12 percent, which adds up to 100
            // percent of the width left of the scrollbar. For example, 800 px gives 96, 96, 96,
            // 96, 64, 256 and 96. The hidden IDN column is not sized.
            int width = treeList1.ClientRectangle.Width - SystemInformation.VerticalScrollBarWidth;
            treeList1.Columns[0].Width = Convert.ToInt32(Math.Round(width * 0.12));
            treeList1.Columns[1].Width = Convert.ToInt32(Math.Round(width * 0.12));
            treeList1.Columns[2].Width = Convert.ToInt32(Math.Round(width * 0.12));
            treeList1.Columns[3].Width = Convert.ToInt32(Math.Round(width * 0.12));
            treeList1.Columns[4].Width = Convert.ToInt32(Math.Round(width * 0.08));
            treeList1.Columns[5].Width = Convert.ToInt32(Math.Round(width * 0.32));
            treeList1.Columns[6].Width = Convert.ToInt32(Math.Round(width * 0.12));
        }

        /// <summary>
        /// Recomputes the percentage widths against the new client width.
        /// </summary>
        private void ShowFEImportSvcForm_Resize(object sender, EventArgs e)
        {
            AdjustColumnsFirmaFatt();
        }

        private void ShowFEImportSvcForm_Shown(object sender, EventArgs e)
        {
            // Pairs with CloseWindowsForm on closing, using the same window handle.
            MainDll.SetOpenedWindowsForm(Handle);
            // The first load runs once the form is visible, using the designer defaults for status
            // and row cap.
            btApplyFilter1_ItemClick(btApplyFilter1, new ItemClickEventArgs(btApplyFilter1, btApplyFilter1.Links[0]));
        }

        private void treeList1_CustomColumnSort(object sender, CustomColumnSortEventArgs e)
        {
            // AbsoluteIndex is the column's position in Columns, which is the same index used in
            // the value array when rows are filled.
            int index = e.Column.AbsoluteIndex;
            string text1 = e.Node1.GetDisplayText(index);
            string text2 = e.Node2.GetDisplayText(index);

            // If either cell is empty, the result depends only on the sort direction: -1 when
            // ascending and 1 when descending. Neither text is parsed, so blank cells from failed
            // parsing never reach ParseExact.
            if (string.IsNullOrEmpty(text1) || string.IsNullOrEmpty(text2))
            {
                if (e.SortOrder == SortOrder.Ascending)
                {
                    e.Result = -1;
                    return;
                }
                if (e.SortOrder == SortOrder.Descending)
                {
                    e.Result = 1;
                    return;
                }
            }
            else
            {
                // Date text in dd/MM/yyyy does not sort correctly as plain text, so both values
                // are parsed before comparing. Other columns leave Result untouched.
                if (index == 0 || index == 2)
                {
                    // Text order would put "28/02/2024" after "05/03/2024"; after parsing, March
                    // compares later, so Result is 1 when text1 is "05/03/2024".
                    e.Result = DateTime.Compare(DateTime.ParseExact(text1, "dd/MM/yyyy", null), DateTime.ParseExact(text2, "dd/MM/yyyy", null));
                    return;
                }
                if (index == 1)
                {
                    // Both times are parsed onto the same date, so only the time of day decides
                    // the result, down to milliseconds.
                    e.Result = DateTime.Compare(DateTime.ParseExact(text1, "HH:mm:ss.fff", null), DateTime.ParseExact(text2, "HH:mm:ss.fff", null));
                }
            }
        }

        private void btChangeShowYN_ItemClick(object sender, ItemClickEventArgs e)
        {
            // These counters feed the summary message; the number marked is derived from them, not
            // counted.
            int notMarked = 0;
            int failed = 0;
            int selected = 0;
            // Only checked nodes are processed; with none checked, the message reports zeros and
            // the list is still reloaded.
            List<TreeListNode> checkedNodes = treeList1.GetAllCheckedNodes();
            if (checkedNodes.Count > 0)
            {
                foreach (TreeListNode node in checkedNodes)
                {
                    selected++;
                    // Only rows with a non-zero return code (column 4) are flagged. Successful
                    // rows are counted as not marked.
                    if (Convert.ToInt32(node.GetValue(4).ToString()) != 0)
                    {
                        // The shared log table object is reset for each row, so the update carries
                        // only the two values set next.
                        dModule.dbTableFEImpotLog.ClearAllFieldsValue();
                        dModule.dbTableFEImpotLog.SetFieldValue("MOSTRA_SN", "N");
                        // The update date uses the same yyyyMMdd layout as the DATA column.
                        dModule.dbTableFEImpotLog.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                        // The row is targeted by the IDN in the last column. A non-zero result
                        // from Update is counted as a failure.
                        if (dModule.dbTableFEImpotLog.Update("IDN = " + node.GetValue(treeList1.Columns.Count - 1).ToString(), (IDbTransaction)null) != 0)
                            failed++;
                    }
                    else
                    {
                        // Checked rows with return code 0 are skipped and reported as not marked.
                        notMarked++;
                    }
                }
            }
            // The marked count is derived: selected minus failed minus not marked. For example, 10
            // selected, 1 failed and 2 with code 0 gives 7.
            WinControl.DPMessage("Esito dell'aggiornamento dati : " + Environment.NewLine
                + selected.ToString() + " registrazioni selezionate (totale)" + Environment.NewLine
                + (selected - failed - notMarked).ToString() + " registrazioni marcate correttamente" + Environment.NewLine
                + failed.ToString() + " con errori di aggiornamento database" + Environment.NewLine
                + notMarked.ToString() + " registrazioni non marcate", "Fattura Elettronica Pro");
            // Reloading applies the current filter again, so under the default status the rows
            // just marked no longer appear.
            btApplyFilter1_ItemClick(btApplyFilter1, e);
        }

        private void ShowFEImportSvcForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Removes the registration made with the same handle in the Shown handler.
            MainDll.CloseWindowsForm(Handle);
        }

        /// <summary>
        /// Disposes the designer components container before the base form cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer setup. It wires Shown, Resize and FormClosing, sets the status choices and the
        /// default status, limits the spin edit to 5–100, and adds the tree columns in the order
        /// that the row-filling and mark code index by position.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ShowFEImportSvcForm));
            ribbon = new RibbonControl();
            btApplyFilter1 = new BarButtonItem();
            btClearFiler1 = new BarButtonItem();
            edToDate1 = new BarEditItem();
            repositoryItemDateEdit5 = new RepositoryItemDateEdit();
            edFromDate1 = new BarEditItem();
            repositoryItemDateEdit6 = new RepositoryItemDateEdit();
            lFromDate1 = new BarStaticItem();
            lToDate1 = new BarStaticItem();
            edStatus1 = new BarEditItem();
            repositoryItemComboBox1 = new RepositoryItemComboBox();
            lStatus1 = new BarStaticItem();
            edMaxRecNum1 = new BarEditItem();
            repositoryItemSpinEdit1 = new RepositoryItemSpinEdit();
            lMaxrecNum1 = new BarStaticItem();
            btChangeShowYN = new BarButtonItem();
            ribbonPage1 = new RibbonPage();
            ribbonPageGroup1 = new RibbonPageGroup();
            ribbonPageGroup2 = new RibbonPageGroup();
            ribbonPageGroup3 = new RibbonPageGroup();
            ribbonPageGroup6 = new RibbonPageGroup();
            repositoryItemDateEdit1 = new RepositoryItemDateEdit();
            repositoryItemDateEdit2 = new RepositoryItemDateEdit();
            repositoryItemDateEdit3 = new RepositoryItemDateEdit();
            repositoryItemDateEdit4 = new RepositoryItemDateEdit();
            ribbonStatusBar = new RibbonStatusBar();
            defaultLookAndFeel1 = new DevExpress.LookAndFeel.DefaultLookAndFeel(components);
            treeList1 = new TreeList();
            colData = new TreeListColumn();
            colOra = new TreeListColumn();
            colDataFat = new TreeListColumn();
            colNumFatt = new TreeListColumn();
            colRetVal = new TreeListColumn();
            colErrore = new TreeListColumn();
            colNomeFile = new TreeListColumn();
            colIDN = new TreeListColumn();
            btApplyFilter = new BarButtonItem();
            barButtonItem1 = new BarButtonItem();
            ribbonPageGroupDataRicez = new RibbonPageGroup();
            ribbonPageGroup4 = new RibbonPageGroup();
            ribbonPageGroup5 = new RibbonPageGroup();
            ((ISupportInitialize)ribbon).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit5).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit5.CalendarTimeProperties).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit6).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit6.CalendarTimeProperties).BeginInit();
            ((ISupportInitialize)repositoryItemComboBox1).BeginInit();
            ((ISupportInitialize)repositoryItemSpinEdit1).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit1).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit1.CalendarTimeProperties).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit2).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit2.CalendarTimeProperties).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit3).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit3.CalendarTimeProperties).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit4).BeginInit();
            ((ISupportInitialize)repositoryItemDateEdit4.CalendarTimeProperties).BeginInit();
            ((ISupportInitialize)treeList1).BeginInit();
            SuspendLayout();
            // 
            // ribbon
            // 
            ribbon.AutoSizeItems = true;
            ribbon.DrawGroupCaptions = DevExpress.Utils.DefaultBoolean.False;
            ribbon.ExpandCollapseItem.Id = 0;
            ribbon.Items.AddRange(new BarItem[] {
                ribbon.ExpandCollapseItem,
                btApplyFilter1,
                btClearFiler1,
                edToDate1,
                edFromDate1,
                lFromDate1,
                lToDate1,
                edStatus1,
                lStatus1,
                edMaxRecNum1,
                lMaxrecNum1,
                btChangeShowYN});
            ribbon.Location = new Point(0, 0);
            ribbon.MaxItemId = 22;
            ribbon.Name = "ribbon";
            ribbon.Pages.AddRange(new RibbonPage[] { ribbonPage1 });
            ribbon.RepositoryItems.AddRange(new RepositoryItem[] {
                repositoryItemDateEdit1,
                repositoryItemDateEdit2,
                repositoryItemDateEdit3,
                repositoryItemDateEdit4,
                repositoryItemDateEdit5,
                repositoryItemDateEdit6,
                repositoryItemComboBox1,
                repositoryItemSpinEdit1});
            ribbon.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.False;
            ribbon.ShowDisplayOptionsMenuButton = DevExpress.Utils.DefaultBoolean.False;
            ribbon.ShowPageHeadersInFormCaption = DevExpress.Utils.DefaultBoolean.False;
            ribbon.ShowToolbarCustomizeItem = false;
            ribbon.Size = new Size(872, 130);
            ribbon.StatusBar = ribbonStatusBar;
            ribbon.Toolbar.ShowCustomizeItem = false;
            // 
            // btApplyFilter1
            // 
            btApplyFilter1.Caption = "Applica filtro";
            btApplyFilter1.Id = 1;
            btApplyFilter1.ImageOptions.Image = Properties.Resources.filter;
            btApplyFilter1.Name = "btApplyFilter1";
            btApplyFilter1.RibbonStyle = RibbonItemStyles.Large;
            btApplyFilter1.ItemClick += new ItemClickEventHandler(btApplyFilter1_ItemClick);
            // 
            // btClearFiler1
            // 
            btClearFiler1.Caption = "Rimuovi filtro";
            btClearFiler1.Id = 2;
            btClearFiler1.ImageOptions.Image = Properties.Resources.clear_filters;
            btClearFiler1.Name = "btClearFiler1";
            btClearFiler1.RibbonStyle = RibbonItemStyles.Large;
            // 
            // edToDate1
            // 
            edToDate1.Edit = repositoryItemDateEdit5;
            edToDate1.EditWidth = 100;
            edToDate1.Id = 12;
            edToDate1.Name = "edToDate1";
            // 
            // repositoryItemDateEdit5
            // 
            repositoryItemDateEdit5.AutoHeight = false;
            repositoryItemDateEdit5.Buttons.AddRange(new EditorButton[] { new EditorButton((ButtonPredefines)9) });
            repositoryItemDateEdit5.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit5.Name = "repositoryItemDateEdit5";
            // 
            // edFromDate1
            // 
            edFromDate1.Edit = repositoryItemDateEdit6;
            edFromDate1.EditWidth = 100;
            edFromDate1.Id = 14;
            edFromDate1.Name = "edFromDate1";
            // 
            // repositoryItemDateEdit6
            // 
            repositoryItemDateEdit6.AutoHeight = false;
            repositoryItemDateEdit6.Buttons.AddRange(new EditorButton[] { new EditorButton((ButtonPredefines)9) });
            repositoryItemDateEdit6.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit6.Name = "repositoryItemDateEdit6";
            // 
            // lFromDate1
            // 
            lFromDate1.Caption = "Da data";
            lFromDate1.Id = 15;
            lFromDate1.Name = "lFromDate1";
            // 
            // lToDate1
            // 
            lToDate1.Caption = "A data";
            lToDate1.Id = 16;
            lToDate1.Name = "lToDate1";
            // 
            // edStatus1
            // 
            edStatus1.Edit = repositoryItemComboBox1;
            edStatus1.EditValue = "Solo con errori";
            edStatus1.EditWidth = 100;
            edStatus1.Id = 17;
            edStatus1.Name = "edStatus1";
            // 
            // repositoryItemComboBox1
            // 
            repositoryItemComboBox1.AutoHeight = false;
            repositoryItemComboBox1.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemComboBox1.Items.AddRange(new object[] {
                "Solo con errori",
                "Errori gestiti",
                "Tutti gli errori",
                "Esito positivo",
                "Tutte"});
            repositoryItemComboBox1.Name = "repositoryItemComboBox1";
            // 
            // lStatus1
            // 
            lStatus1.Caption = "Stato";
            lStatus1.Id = 18;
            lStatus1.Name = "lStatus1";
            // 
            // edMaxRecNum1
            // 
            edMaxRecNum1.Edit = repositoryItemSpinEdit1;
            edMaxRecNum1.EditValue = 100;
            edMaxRecNum1.EditWidth = 100;
            edMaxRecNum1.Id = 19;
            edMaxRecNum1.Name = "edMaxRecNum1";
            // 
            // repositoryItemSpinEdit1
            // 
            repositoryItemSpinEdit1.AutoHeight = false;
            repositoryItemSpinEdit1.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemSpinEdit1.IsFloatValue = false;
            repositoryItemSpinEdit1.Mask.EditMask = "N00";
            repositoryItemSpinEdit1.MaxValue = new decimal(new int[] { 100, 0, 0, 0 });
            repositoryItemSpinEdit1.MinValue = new decimal(new int[] { 5, 0, 0, 0 });
            repositoryItemSpinEdit1.Name = "repositoryItemSpinEdit1";
            // 
            // lMaxrecNum1
            // 
            lMaxrecNum1.Caption = "Max record visul.";
            lMaxrecNum1.Id = 20;
            lMaxrecNum1.Name = "lMaxrecNum1";
            // 
            // btChangeShowYN
            // 
            btChangeShowYN.Caption = "Marca come visto";
            btChangeShowYN.Id = 21;
            btChangeShowYN.ImageOptions.Image = Properties.Resources.restart;
            btChangeShowYN.Name = "btChangeShowYN";
            btChangeShowYN.RibbonStyle = RibbonItemStyles.Large;
            btChangeShowYN.ItemClick += new ItemClickEventHandler(btChangeShowYN_ItemClick);
            // 
            // ribbonPage1
            // 
            ribbonPage1.Groups.AddRange(new RibbonPageGroup[] {
                ribbonPageGroup1,
                ribbonPageGroup2,
                ribbonPageGroup3,
                ribbonPageGroup6});
            ribbonPage1.Name = "ribbonPage1";
            ribbonPage1.Text = "Funzionalità";
            // 
            // ribbonPageGroup1
            // 
            ribbonPageGroup1.ItemLinks.Add(btChangeShowYN);
            ribbonPageGroup1.Name = "ribbonPageGroup1";
            ribbonPageGroup1.Text = "ribbonPageGroup1";
            // 
            // ribbonPageGroup2
            // 
            ribbonPageGroup2.ItemLinks.Add(btApplyFilter1);
            ribbonPageGroup2.ItemLinks.Add(btClearFiler1);
            ribbonPageGroup2.Name = "ribbonPageGroup2";
            ribbonPageGroup2.Text = "ribbonPageGroup2";
            // 
            // ribbonPageGroup3
            // 
            ribbonPageGroup3.ItemLinks.Add(lFromDate1, true);
            ribbonPageGroup3.ItemLinks.Add(lToDate1);
            ribbonPageGroup3.ItemLinks.Add(edFromDate1, false, "", "", true);
            ribbonPageGroup3.ItemLinks.Add(edToDate1, false, "", "", true);
            ribbonPageGroup3.Name = "ribbonPageGroup3";
            ribbonPageGroup3.ShowCaptionButton = false;
            // 
            // ribbonPageGroup6
            // 
            ribbonPageGroup6.ItemLinks.Add(lStatus1, true);
            ribbonPageGroup6.ItemLinks.Add(lMaxrecNum1);
            ribbonPageGroup6.ItemLinks.Add(edStatus1, false, "", "", true);
            ribbonPageGroup6.ItemLinks.Add(edMaxRecNum1, false, "", "", true);
            ribbonPageGroup6.Name = "ribbonPageGroup6";
            ribbonPageGroup6.Text = "ribbonPageGroup6";
            // 
            // repositoryItemDateEdit1
            // 
            repositoryItemDateEdit1.AutoHeight = false;
            repositoryItemDateEdit1.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit1.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit1.Name = "repositoryItemDateEdit1";
            // 
            // repositoryItemDateEdit2
            // 
            repositoryItemDateEdit2.AutoHeight = false;
            repositoryItemDateEdit2.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit2.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit2.Name = "repositoryItemDateEdit2";
            // 
            // repositoryItemDateEdit3
            // 
            repositoryItemDateEdit3.AutoHeight = false;
            repositoryItemDateEdit3.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit3.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit3.Name = "repositoryItemDateEdit3";
            // 
            // repositoryItemDateEdit4
            // 
            repositoryItemDateEdit4.AutoHeight = false;
            repositoryItemDateEdit4.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit4.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] { new EditorButton(ButtonPredefines.Combo) });
            repositoryItemDateEdit4.Name = "repositoryItemDateEdit4";
            // 
            // ribbonStatusBar
            // 
            ribbonStatusBar.Location = new Point(0, 463);
            ribbonStatusBar.Name = "ribbonStatusBar";
            ribbonStatusBar.Ribbon = ribbon;
            ribbonStatusBar.Size = new Size(872, 23);
            ribbonStatusBar.Visible = false;
            // 
            // defaultLookAndFeel1
            // 
            defaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Dark Gray";
            // 
            // treeList1
            // 
            treeList1.Columns.AddRange(new TreeListColumn[] {
                colData,
                colOra,
                colDataFat,
                colNumFatt,
                colRetVal,
                colErrore,
                colNomeFile,
                colIDN});
            treeList1.Cursor = Cursors.Default;
            treeList1.Dock = DockStyle.Fill;
            treeList1.Location = new Point(0, 130);
            treeList1.Name = "treeList1";
            treeList1.OptionsView.ShowCheckBoxes = true;
            treeList1.Size = new Size(872, 333);
            treeList1.TabIndex = 2;
            treeList1.CustomColumnSort += new CustomColumnSortEventHandler(treeList1_CustomColumnSort);
            // 
            // colData
            // 
            colData.Caption = "Data";
            colData.FieldName = "Data";
            colData.Name = "colData";
            colData.OptionsColumn.AllowEdit = false;
            colData.OptionsColumn.AllowMove = false;
            colData.OptionsColumn.ReadOnly = true;
            colData.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            colData.Visible = true;
            colData.VisibleIndex = 0;
            // 
            // colOra
            // 
            colOra.Caption = "Ora";
            colOra.FieldName = "Ora";
            colOra.Name = "colOra";
            colOra.OptionsColumn.AllowEdit = false;
            colOra.OptionsColumn.AllowMove = false;
            colOra.OptionsColumn.ReadOnly = true;
            colOra.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom;
            colOra.Visible = true;
            colOra.VisibleIndex = 1;
            // 
            // colDataFat
            // 
            colDataFat.Caption = "Data fattura";
            colDataFat.FieldName = "Data fattura";
            colDataFat.Name = "colDataFat";
            colDataFat.OptionsColumn.AllowEdit = false;
            colDataFat.OptionsColumn.AllowMove = false;
            colDataFat.OptionsColumn.ReadOnly = true;
            colDataFat.Visible = true;
            colDataFat.VisibleIndex = 2;
            // 
            // colNumFatt
            // 
            colNumFatt.Caption = "Numero fattura";
            colNumFatt.FieldName = "Numero fattura";
            colNumFatt.Name = "colNumFatt";
            colNumFatt.OptionsColumn.AllowEdit = false;
            colNumFatt.OptionsColumn.AllowMove = false;
            colNumFatt.OptionsColumn.ReadOnly = true;
            colNumFatt.Visible = true;
            colNumFatt.VisibleIndex = 3;
            // 
            // colRetVal
            // 
            colRetVal.Caption = "Val. ritorno";
            colRetVal.FieldName = "Val. ritorno";
            colRetVal.Name = "colRetVal";
            colRetVal.OptionsColumn.AllowEdit = false;
            colRetVal.OptionsColumn.AllowMove = false;
            colRetVal.OptionsColumn.ReadOnly = true;
            colRetVal.Visible = true;
            colRetVal.VisibleIndex = 4;
            // 
            // colErrore
            // 
            colErrore.Caption = "Errore";
            colErrore.FieldName = "Errore";
            colErrore.Name = "colErrore";
            colErrore.OptionsColumn.AllowEdit = false;
            colErrore.OptionsColumn.AllowMove = false;
            colErrore.OptionsColumn.ReadOnly = true;
            colErrore.Visible = true;
            colErrore.VisibleIndex = 5;
            // 
            // colNomeFile
            // 
            colNomeFile.Caption = "Nome file";
            colNomeFile.FieldName = "Nome file";
            colNomeFile.Name = "colNomeFile";
            colNomeFile.OptionsColumn.AllowEdit = false;
            colNomeFile.OptionsColumn.AllowMove = false;
            colNomeFile.OptionsColumn.ReadOnly = true;
            colNomeFile.Visible = true;
            colNomeFile.VisibleIndex = 6;
            // 
            // colIDN
            // 
            colIDN.Caption = "IDN";
            colIDN.FieldName = "IDN";
            colIDN.Name = "colIDN";
            colIDN.OptionsColumn.AllowEdit = false;
            colIDN.OptionsColumn.AllowMove = false;
            colIDN.OptionsColumn.ReadOnly = true;
            // 
            // btApplyFilter
            // 
            btApplyFilter.Caption = "Applica filtro";
            btApplyFilter.Id = 38;
            btApplyFilter.ImageOptions.Image = Properties.Resources.filter;
            btApplyFilter.Name = "btApplyFilter";
            btApplyFilter.RibbonStyle = RibbonItemStyles.Large;
            // 
            // barButtonItem1
            // 
            barButtonItem1.Caption = "Applica filtro";
            barButtonItem1.Id = 38;
            barButtonItem1.ImageOptions.Image = Properties.Resources.filter;
            barButtonItem1.Name = "barButtonItem1";
            barButtonItem1.RibbonStyle = RibbonItemStyles.Large;
            // 
            // ribbonPageGroupDataRicez
            // 
            ribbonPageGroupDataRicez.Name = "ribbonPageGroupDataRicez";
            ribbonPageGroupDataRicez.ShowCaptionButton = false;
            // 
            // ribbonPageGroup4
            // 
            ribbonPageGroup4.Name = "ribbonPageGroup4";
            ribbonPageGroup4.ShowCaptionButton = false;
            // 
            // ribbonPageGroup5
            // 
            ribbonPageGroup5.Name = "ribbonPageGroup5";
            ribbonPageGroup5.ShowCaptionButton = false;
            // 
            // ShowFEImportSvcForm
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(872, 486);
            Controls.Add(treeList1);
            Controls.Add(ribbonStatusBar);
            Controls.Add(ribbon);
            Icon = (Icon)resources.GetObject("$this.Icon");
            Name = "ShowFEImportSvcForm";
            Ribbon = ribbon;
            StartPosition = FormStartPosition.CenterParent;
            StatusBar = ribbonStatusBar;
            Text = "Fattura Elettronica Pro - Visualizzazione report importazione di massa FE";
            WindowState = FormWindowState.Maximized;
            FormClosing += new FormClosingEventHandler(ShowFEImportSvcForm_FormClosing);
            Shown += new EventHandler(ShowFEImportSvcForm_Shown);
            Resize += new EventHandler(ShowFEImportSvcForm_Resize);
            ((ISupportInitialize)ribbon).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit5.CalendarTimeProperties).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit5).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit6.CalendarTimeProperties).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit6).EndInit();
            ((ISupportInitialize)repositoryItemComboBox1).EndInit();
            ((ISupportInitialize)repositoryItemSpinEdit1).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit1.CalendarTimeProperties).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit1).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit2.CalendarTimeProperties).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit2).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit3.CalendarTimeProperties).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit3).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit4.CalendarTimeProperties).EndInit();
            ((ISupportInitialize)repositoryItemDateEdit4).EndInit();
            ((ISupportInitialize)treeList1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
