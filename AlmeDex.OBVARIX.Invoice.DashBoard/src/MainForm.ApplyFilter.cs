/*
 * Handles the apply-filter ribbon button for the invoice dashboard. It reads the date, number,
 * status, company-name, VAT-register, record-limit and user editors into the shared filterValue
 * object, and for the active tab stores a changed status choice in the local configuration unless
 * NoSaveLastFilter is set. The filled filter goes to dmodule.GetSQLInvoice. The signature,
 * notification and NSO-order tabs run the resulting SQL as a list of DBTableObj rows, while the
 * issued, B2G, received and self-invoice tabs read it through an IDataReader. The same tab test
 * then picks which tree list is cleared and refilled, turning yyyyMMdd fields into dd/MM/yyyy and
 * taking status flags as single characters of a stored status string. Afterwards the column
 * layout, the yearly invoice counter, the grid count and the status-bar caption are refreshed.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

using System.Data;
using System.Linq;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
	public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
	{
        /// <summary>
        /// Evento che viene scatenato alla pressione del tasto applyFilter
        /// </summary>
        /// <param name="sender">object. oggetto che ha scatenato l'evento</param>
        /// <param name="e">DevExpress.XtraBars.ItemClickEventArgs. Argomenti sull'evento</param>
		private void btApplyFilter_ItemClick(object sender, ItemClickEventArgs e)
		{
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio valorizzazione oggetto CFilterValue");
            // filterValue is a form field reused across clicks. It is created on first use, and
            // Clear resets it each time before the fields below are filled again.
            if (filterValue == null)
                filterValue = new AlmeDex.OBVARIX.DashBoard.Common.CFilterValue();
            filterValue.Clear();
            // Dates go to the SQL builder as eight-character strings: four-digit year, two-digit
            // month and two-digit day, with no separators. An empty editor yields an empty string.
            filterValue.fromDate = edDaData.EditValue == null ? "" : ((DateTime)edDaData.EditValue).ToString("yyyyMMdd");
            filterValue.toDate = edAData.EditValue == null ? "" : ((DateTime)edAData.EditValue).ToString("yyyyMMdd");
            // Number bounds are passed as the editors' text, or as an empty string when the editor
            // is null.
            filterValue.fromNumber = edDaNumero.EditValue != null ? edDaNumero.EditValue.ToString() : "";
            filterValue.toNumber = edANumero.EditValue != null ? edANumero.EditValue.ToString() : "";
            // res starts true so that nothing is logged as a failure when no setting gets saved.
            bool res = true;
            // Each tab keeps its own remembered status filter in LocalFilter. The branch for the
            // active tab writes and saves the combo value only when it differs from the stored one
            // and NoSaveLastFilter is off. A null stored value skips the save for that tab.
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.Signdashboard != null)
                {
                    // Equals is called on the combo's object value, so the stored text is trimmed
                    // while the combo text is not. Any difference, including case or a non-string
                    // value, counts as a change.
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.Signdashboard.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.Signdashboard = cbStatus.EditValue.ToString();
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Bdashboard != null)
                {
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Bdashboard.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Bdashboard = cbStatus.EditValue.ToString();
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Gdashboard != null)
                {
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Gdashboard.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.FEB2Gdashboard = cbStatus.EditValue.ToString();
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.FRdashboard != null)
                {
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.FRdashboard.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.FRdashboard = cbStatus.EditValue.ToString();
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.FEAutoInvoice != null)
                {
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.FEAutoInvoice.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.FEAutoInvoice = cbStatus.EditValue.ToString();
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.Notedashboard != null)
                {
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.Notedashboard.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        // statusHandled records that the rights-based path below has already
                        // decided, so the generic save after it is skipped.
                        bool statusHandled = false;
                        // The rights-based path needs all three configuration switches. After
                        // that, a single character of Diritti decides whether it applies.
                        if (dmodule.ConfigData.ConfermaDaContabilizzare &&
                            (dmodule.ConfigData.AbilitaGestioneDirittoCambiaStatoFR && dmodule.ConfigData.AbilitaContabilizPerUtente))
                        {
                            // Index 6 of Diritti is compared, upper-cased, with S.
                            char f = dmodule.ConfigData.Diritti[6];
                            // se c'è la conferma e il diritto e l'utente a S
                            if (f.ToString().ToUpper().Equals("S"))
                            {
                                // se cambio in in attesa di gestione continua come non avessi cambiato
                                if (!cbStatus.EditValue.ToString().ToLower().Trim().Equals("in attesa di gestione"))
                                {
                                    // se cambio in contabilizzata la salvo come nuovo filtro
                                    dmodule.ConfigData.LocalConfigData.LocalFilter.Notedashboard = cbStatus.EditValue.ToString();
                                    res = dmodule.ConfigData.LocalConfigData.Save();
                                }
                                // Once the right is present the status counts as handled, even
                                // when the new status was "in attesa di gestione" and nothing was
                                // saved.
                                statusHandled = true;
                            }
                        }
                        // Without the rights path, any status except "non contabilizzate"
                        // (compared after lower-casing and trimming) is saved. Choosing that
                        // status therefore leaves the previous filter stored.
                        if (!statusHandled && !cbStatus.EditValue.ToString().ToLower().Trim().Equals("non contabilizzate"))
                        {
                            dmodule.ConfigData.LocalConfigData.LocalFilter.Notedashboard = cbStatus.EditValue.ToString();
                            res = dmodule.ConfigData.LocalConfigData.Save();
                        }
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorder != null)
                {
                    if (!cbStatus.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorder.Trim()) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorder = cbStatus.EditValue.ToString();
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
                // The NSO tab also remembers the radio-group choice, and a negative stored value
                // skips this save. When both the status and the choice change, two saves run and
                // res keeps only the second outcome.
                if (dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorderby >= 0)
                {
                    // Equals compares the boxed radio value against the stored int, so a value of
                    // another type counts as a change. That value is converted with
                    // Convert.ToInt32 before saving.
                    if (!rgSelectType.EditValue.Equals(dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorderby) && (!dmodule.ConfigData.LocalConfigData.NoSaveLastFilter)) // se cambio qualcosa
                    {
                        dmodule.ConfigData.LocalConfigData.LocalFilter.NSOorderby = Convert.ToInt32(rgSelectType.EditValue);
                        res = dmodule.ConfigData.LocalConfigData.Save();
                    }
                }
            }

            if (!res)
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore salvataggio impostazioni filtro");

            // The index is looked up in the repository item's list of items, giving -1 when the
            // current value is not among them.
            filterValue.statusIndex = repCbStatus.Items.IndexOf(cbStatus.EditValue); // VA RICALCOLATO SE E' CAMBIATO IL TAB
            // On the received-invoices tab, a supplier picked through the search form takes
            // precedence. Its PIVA entry becomes the filter and the company-name editor is
            // ignored, and stand-alone and integrated modes follow the same rule. Other tabs
            // filter by company name only.
            if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {
                // standalone
                if (dmodule.ConfigData.IsStandAlone)
                {
                    // se è stato aperto il form di ricerca cliente
                    if (SearchReturnValue != null)
                    {
                        filterValue.PIVA = SearchReturnValue["PIVA"].ToString().Trim();
                    }
                    else
                    {
                        filterValue.ragSoc = edRagSoc.EditValue != null ? edRagSoc.EditValue.ToString() : "";
                    }
                }
                // non standalone
                else
                {
                    // se è stato aperto il form di ricerca cliente
                    if (SearchReturnValue != null)
                    {
                        filterValue.PIVA = SearchReturnValue["PIVA"].ToString().Trim();
                    }
                    else
                    {
                        filterValue.ragSoc = edRagSoc.EditValue != null ? edRagSoc.EditValue.ToString() : "";
                    }
                }
            }
            else
            {
                filterValue.ragSoc = edRagSoc.EditValue != null ? edRagSoc.EditValue.ToString() : "";
            }
            // A positive value in the record-limit editor is used as typed. A null value converts
            // to 0 and, like zero or a negative entry, falls back to NumMaxRecordShow. For
            // example, 50 typed requests 50 rows, while an empty editor uses the configured
            // maximum.
            filterValue.numtoshow = Convert.ToInt32(barEditMaxNumRecord.EditValue) > 0 ? Convert.ToInt32(barEditMaxNumRecord.EditValue) : dmodule.ConfigData.NumMaxRecordShow;
            if (barEditRegIva.EditValue != null)
            {
                // Only the first two characters of the register editor's text become the register
                // code, e.g. "01xyz" gives "01". A blank or null value gives an empty code.
                filterValue.regiva_cod = !string.IsNullOrEmpty(barEditRegIva.EditValue.ToString().Trim()) ? barEditRegIva.EditValue.ToString().Substring(0, 2) : "";
            }
            else
            {
                filterValue.regiva_cod = "";
            }
            // With MenuId 5 the tab value is forced to 5 whichever page is selected; otherwise the
            // selected page's position is passed.
            filterValue.tabselected = MenuId == 5 ? 5 : tabControlMain.SelectedTabPageIndex;
            // barSoloPA's EditValue is unboxed straight to bool.
            filterValue.onlyFattPA = (bool)barSoloPA.EditValue;
            // The radio-group choice defaults to 0 when nothing is selected.
            filterValue.selDocRicezType = rgSelectType.EditValue != null ? Convert.ToInt32(rgSelectType.EditValue) : 0;
            // The SPP user filter is set only in integrated mode with per-user accounting and an
            // active user. The "Tutti" entry maps to an empty string, as does a null selection.
            if ((!dmodule.ConfigData.IsStandAlone) && (dmodule.ConfigData.AbilitaContabilizPerUtente) && dmodule.ConfigData.IsUserActive)
            {
                if (cbSPPUser.EditValue != null)
                    filterValue.SPPuser = (cbSPPUser.EditValue != null && cbSPPUser.EditValue.ToString().Equals("Tutti")) ? "" : cbSPPUser.EditValue.ToString();
                else
                    filterValue.SPPuser = "";
            }
            filterValue.onlyAutoInvoiceFR = barCheckItemAutoFatture.Checked;
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Fine valorizzazione oggetto CFilterValue");
            // The whole filter object is handed to the data module, which returns the SQL text run
            // below.
            string sqlString = dmodule.GetSQLInvoice(filterValue);

            // tableTestata serves the tabs loaded as DBTableObj lists, and rdrTestataXml the tabs
            // read row by row. Only one of them is filled for a given tab.
            List<DBTableObj> tableTestata = null;
            IDataReader rdrTestataXml = null;
            try
            {

                // After ExecuteQuery the reader stays open, and each reader-based display branch
                // closes and disposes it after its read loop.
                if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                {
                    tableTestata = dmodule.dbTableTestaNso.SelectBySql(sqlString, true);
                }
                else if ((tabControlMain.SelectedTabPage == xtraTabFattInviareB2G) ||
                         tabControlMain.SelectedTabPage == xTabInviaFatt ||
                         tabControlMain.SelectedTabPage == xtraTabFattRicevute ||
                         tabControlMain.SelectedTabPage == xtraTabAutoFatture)
                {
                    // Emesse e ricevute
                    dmodule.dbTableTestaXml.ExecuteQuery(sqlString, ref rdrTestataXml, true);
                }
                else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                {
                    // Notification rows carry both NOTEXML and TESTAXML field names, which the
                    // display loop reads.
                    tableTestata = dmodule.dbTableJoinNotif.SelectBySql(sqlString, true);
                }
                else if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
                {
                    // The signature tab gets a list whose field names lack the TESTAXML prefix
                    // used by the reader tabs, e.g. STATOFAT instead of TESTAXMLSTATOFAT.
                    tableTestata = dmodule.dbTableTestaXml.SelectBySql(sqlString, true);
                }
                // The data module reports SQL problems through lastSqlError rather than by
                // throwing, so the error is checked and logged after the query.
                if (!string.IsNullOrEmpty(dmodule.lastSqlError))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, dmodule.lastSqlError);
                    Trace.WriteLine("[" + DateTime.Now + "] (ApplayFilter) error : " + dmodule.lastSqlError);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged to both the application log and Trace and then caught. The
                // list or reader keeps whatever value it had, so the grid below is still cleared
                // and refilled from it.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Sql error : " + ex.Message);
                Trace.WriteLine("[" + DateTime.Now + "] (ApplayFilter) sql error : " + ex.Message);
            }

            // Only the reader-based branches advance recordsCount; the list-based branches report
            // tableTestata.Count in the final log line.
            int recordsCount = 0; 
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                // The signature tab uses a fixed 10-slot row. Slot 0 is empty, slots 1 and 2 hold
                // status characters, and slots 3 to 9 hold date, number, register, type, name,
                // total and testata id.
                treeListFirmaFatt.Nodes.Clear();

                if (tableTestata != null)
                {
                    foreach (DBTableObj testataFatture in tableTestata)
                    {
                        object[] row = new object[10];
                        row[0] = null;
                        try {
                            // Indices 7 and 6 of the trimmed STATOFAT feed the two status slots,
                            // so "ABCDEFGH" gives 'H' and 'G'. A shorter value throws, the slot
                            // gets the string "0" instead of a char, and the raw value is logged.
                            row[1] = testataFatture.GetFieldValue("STATOFAT", false).ToString().Trim()[7];
                        } catch (Exception ex) {
                            row[1] = "0";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - Validazione - (valore da db = " +
                                testataFatture.GetFieldValue("STATOFAT", false).ToString() + ") : " + ex.Message);
                        }
                        try {
                            row[2] = testataFatture.GetFieldValue("STATOFAT", false).ToString().Trim()[6];
                        }
                        catch (Exception ex) {
                            row[2] = "0";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - Firma - (valore da db = " +
                                testataFatture.GetFieldValue("STATOFAT", false).ToString() + ") : " + ex.Message);
                        }
                            // DATAFAT is rearranged from yyyyMMdd to dd/MM/yyyy by substring
                            // offsets, so "ABCDEFGH" becomes "GH/EF/ABCD". A value shorter than
                            // eight characters throws here, outside any try.
                            row[3] = testataFatture.GetFieldValue("DATAFAT", false).ToString().Substring(6, 2) + "/" + testataFatture.GetFieldValue("DATAFAT", false).ToString().Substring(4, 2) + "/" + testataFatture.GetFieldValue("DATAFAT", false).ToString().Substring(0, 4);
                        row[4] = testataFatture.GetFieldValue("NUMFAT", false).ToString().Trim();
                        row[5] = testataFatture.GetFieldValue("REGIVA", false).ToString().Trim();
                        row[6] = testataFatture.GetFieldValue("TIPO", false).ToString().Trim();
                        // The company name is shown when it is non-blank; otherwise surname and
                        // first name joined by a space are used.
                        string ragioneSoc = testataFatture.GetFieldValue("RAGIONESOC", false).ToString().Trim();
                        if (ragioneSoc == null)
                        {
                            row[7] = testataFatture.GetFieldValue("COGNOME", false).ToString().Trim() + " " + testataFatture.GetFieldValue("NOME", false).ToString().Trim();
                        }
                        else
                        {
                            if (string.IsNullOrEmpty(ragioneSoc.Trim()))
                            {
                                row[7] = testataFatture.GetFieldValue("COGNOME", false).ToString().Trim() + " " + testataFatture.GetFieldValue("NOME", false).ToString().Trim();
                            }
                            else
                                row[7] = ragioneSoc;
                        }
                        // {0:N} formats the total with group separators and two decimals in the
                        // current culture, and a euro sign follows.
                        row[8] = string.Format("{0:N}", testataFatture.GetFieldValue("TOTFATT", false)) + " €";
                        row[9] = testataFatture.GetFieldValue("IDTESTATA", false);
                        TreeListNode node = treeListFirmaFatt.Nodes.Add(row);
                        // State image 1 marks rows whose ALLEG_SN flag is S, and 0 marks all
                        // others.
                        if (testataFatture.GetFieldValue("ALLEG_SN", false).ToString().Trim().Equals("S"))
                        {
                            node.StateImageIndex = 1;
                        }
                        else
                        {
                            node.StateImageIndex = 0;
                        }
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            {
                // The B2G grid has one more status column than the other issued-invoice grids, so
                // its row is built separately and sized from the grid's column count.
                var treeListGrid = treeListFattInvioPA;

                treeListGrid.Nodes.Clear();
                while (rdrTestataXml != null && rdrTestataXml.Read())
                {
                    object[] row = new object[treeListGrid.Columns.Count];
                    row[0] = null;
                    try {
                        // Status characters come from indices 6, 5 and 4 of the trimmed
                        // TESTAXMLSTATOFAT, one lower than on the signature tab. For "ABCDEFGH"
                        // the three status slots get 'G', 'F' and 'E'.
                        row[1] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[6];
                    }
                    catch (Exception ex) {
                        row[1] = "0";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - Firma - (valore da db = " +
                            rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                    }
                    try
                    {
                        row[2] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[5];
                    }
                    catch (Exception ex)
                    {
                        row[2] = "0";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - InvioFatt - (valore da db = " +
                            rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                    }
                    // index marks where the data columns start. It begins at 3 and becomes 4 after
                    // the extra status column, so the date lands in slot 4 and the testata id in
                    // slot 13, and the grid needs at least 14 columns.
                    int index = 3;
                    if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                    {
                        try
                        {
                            row[index] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[4];
                        }
                        catch (Exception ex)
                        {
                            row[index] = "0";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - EmessaFatt - (valore da db = " +
                                rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                        }
                        index++;
                    }
                    row[index] = rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(6, 2) + "/" + rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(4, 2) + "/" + rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(0, 4);
                    row[index+1] = rdrTestataXml["TESTAXMLNUMFAT"].ToString().Trim();
                    row[index+2] = rdrTestataXml["TESTAXMLREGIVA"].ToString().Trim();
                    row[index+3] = rdrTestataXml["TESTAXMLTIPO"].ToString().Trim();
                    // A blank company name is replaced by surname and first name, as on the
                    // signature tab.
                    row[index+4] = rdrTestataXml["TESTAXMLRAGIONESOC"].ToString().Trim();
                    if (row[index + 4] == null)
                    {
                        row[index + 4] = rdrTestataXml["TESTAXMLCOGNOME"].ToString().Trim() + " " + rdrTestataXml["TESTAXMLNOME"].ToString().Trim();
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(row[index + 4].ToString().Trim()))
                        {
                            row[index + 4] = rdrTestataXml["TESTAXMLCOGNOME"].ToString().Trim() + " " + rdrTestataXml["TESTAXMLNOME"].ToString().Trim();
                        }
                    }
                    row[index + 5] = string.Format("{0:N}", rdrTestataXml["TESTAXMLTOTFATT"]) + " €";
                    row[index + 6] = rdrTestataXml["TESTAXMLPEC"].ToString().Trim();
                    row[index + 7] = rdrTestataXml["TESTAXMLIDSDI"] != null ? rdrTestataXml["TESTAXMLIDSDI"].ToString().Trim() : "";
                    // The update counter and testata id are stored as raw reader values, not as
                    // strings.
                    row[index + 8] = rdrTestataXml["TESTAXMLUPDCOUNT"];
                    row[index + 9] = rdrTestataXml["TESTAXMLIDTESTATA"];
                    TreeListNode node = treeListGrid.Nodes.Add(row);
                    if (rdrTestataXml["TESTAXMLALLEG_SN"].ToString().Trim().Equals("S"))
                    {
                        node.StateImageIndex = 1;
                    }
                    else
                    {
                        node.StateImageIndex = 0;
                    }
                    recordsCount++;
                }
                // The reader is closed, disposed and set to null after the loop, so no open reader
                // outlives this branch.
                if (rdrTestataXml != null)
                {
                    rdrTestataXml.Close();
                    rdrTestataXml.Dispose();
                    rdrTestataXml = null;
                }
            }
            else if ((tabControlMain.SelectedTabPage == xTabInviaFatt) || (tabControlMain.SelectedTabPage == xtraTabAutoFatture))
            {
                // The issued-invoice and self-invoice tabs share one layout, and the grid is
                // chosen from the active tab before it is cleared.
                TreeList treeListGrid = null;
                if (tabControlMain.SelectedTabPage == xTabInviaFatt)
                    treeListGrid = treeListInvioFE;
                else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                    treeListGrid = treeListFattInvioPA;
                else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
                    treeListGrid = treeListAutoFatture;
                treeListGrid.Nodes.Clear();
                while (rdrTestataXml != null && rdrTestataXml.Read())
                {
                    object[] row = new object[treeListGrid.Columns.Count];
                    row[0] = null;
                    try
                    {
                        row[1] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[6];
                    }
                    catch (Exception ex)
                    {
                        row[1] = "0";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - Firma - (valore da db = " +
                            rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                    }
                    try
                    {
                        row[2] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[5];
                    }
                    catch (Exception ex)
                    {
                        row[2] = "0";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - InvioFatt - (valore da db = " +
                            rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                    }
                    // On these two tabs only the two status characters precede the data. With
                    // index 3, the date lands in slot 3 and the testata id in slot 12.
                    int index = 3;
                    if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                    {
                        try
                        {
                            row[index] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[4];
                        }
                        catch (Exception ex)
                        {
                            row[index] = "0";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - EmessaFatt - (valore da db = " +
                                rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                        }
                        index++;
                    }
                    row[index] = rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(6, 2) + "/" + rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(4, 2) + "/" + rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(0, 4);
                    row[index + 1] = rdrTestataXml["TESTAXMLNUMFAT"].ToString().Trim();
                    row[index + 2] = rdrTestataXml["TESTAXMLREGIVA"].ToString().Trim();
                    row[index + 3] = rdrTestataXml["TESTAXMLTIPO"].ToString().Trim();
                    row[index + 4] = rdrTestataXml["TESTAXMLRAGIONESOC"].ToString().Trim();
                    if (row[index + 4] == null)
                    {
                        row[index + 4] = rdrTestataXml["TESTAXMLCOGNOME"].ToString().Trim() + " " + rdrTestataXml["TESTAXMLNOME"].ToString().Trim();
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(row[index + 4].ToString().Trim()))
                        {
                            row[index + 4] = rdrTestataXml["TESTAXMLCOGNOME"].ToString().Trim() + " " + rdrTestataXml["TESTAXMLNOME"].ToString().Trim();
                        }
                    }
                    row[index + 5] = string.Format("{0:N}", rdrTestataXml["TESTAXMLTOTFATT"]) + " €";
                    row[index + 6] = rdrTestataXml["TESTAXMLPEC"].ToString().Trim();
                    row[index + 7] = rdrTestataXml["TESTAXMLIDSDI"] != null ? rdrTestataXml["TESTAXMLIDSDI"].ToString().Trim() : "";
                    row[index + 8] = rdrTestataXml["TESTAXMLUPDCOUNT"];
                    row[index + 9] = rdrTestataXml["TESTAXMLIDTESTATA"];
                    TreeListNode node = treeListGrid.Nodes.Add(row);
                    if (rdrTestataXml["TESTAXMLALLEG_SN"].ToString().Trim().Equals("S"))
                    {
                        node.StateImageIndex = 1;
                    }
                    else
                    {
                        node.StateImageIndex = 0;
                    }
                    recordsCount++;
                }
                if (rdrTestataXml != null)
                {
                    rdrTestataXml.Close();
                    rdrTestataXml.Dispose();
                    rdrTestataXml = null;
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                // Notification cells are placed by column name through AbsoluteIndex, so designer
                // column order does not matter. Each named column must exist and its index must
                // fit the 14-slot row.
                treeListNotifiche.Nodes.Clear();

                if (tableTestata != null)
                {
                    foreach (DBTableObj notificheSdI in tableTestata)
                    {
                        object[] row = new object[14];
                        row[0] = null;
                        row[treeListNotifiche.Columns["StatusNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("NOTEXMLSTATONOT", false).ToString();
                        // NOTEXMLDATANOTIF is converted only when non-blank. Unlike the SDI dates
                        // below it has no try, so a non-blank value under eight characters throws.
                        if (!string.IsNullOrEmpty(notificheSdI.GetFieldValue("NOTEXMLDATANOTIF", false).ToString().Trim()))
                        {
                            row[treeListNotifiche.Columns["DataNotifica"].AbsoluteIndex] = notificheSdI.GetFieldValue("NOTEXMLDATANOTIF", false).ToString().Substring(6, 2) + "/" + notificheSdI.GetFieldValue("NOTEXMLDATANOTIF", false).ToString().Substring(4, 2) + "/" + notificheSdI.GetFieldValue("NOTEXMLDATANOTIF", false).ToString().Substring(0, 4);
                        }
                        else
                        {
                            row[treeListNotifiche.Columns["DataNotifica"].AbsoluteIndex] = "";
                        }
                        row[treeListNotifiche.Columns["TipoNotifica"].AbsoluteIndex] = notificheSdI.GetFieldValue("NOTEXMLTIPONOTIF", false).ToString().Trim(); //Tipo di Notifica;
                        string tempDt = "";
                        // The SDI receipt, delivery, availability and invoice dates each fall back
                        // to an empty cell on any parsing error, and tempDt is reused for all
                        // four.
                        try {
                            tempDt = notificheSdI.GetFieldValue("NOTEXMLDTRICSDI", false).ToString().Trim(); // data ricezione SDI;
                            row[treeListNotifiche.Columns["DataRicSDINotif"].AbsoluteIndex] = !string.IsNullOrEmpty(tempDt) ?
                                tempDt.Substring(6, 2) + "/" + tempDt.Substring(4, 2) + "/" + tempDt.Substring(0, 4) : "";
                        } catch {
                            row[treeListNotifiche.Columns["DataRicSDINotif"].AbsoluteIndex] = "";
                        }
                        try {
                            tempDt = notificheSdI.GetFieldValue("NOTEXMLDTCONSSDI", false).ToString().Trim(); //data Consegna SDI;
                            row[treeListNotifiche.Columns["DataConsegnaSDINotif"].AbsoluteIndex] = !string.IsNullOrEmpty(tempDt) ?
                                    tempDt.Substring(6, 2) + "/" + tempDt.Substring(4, 2) + "/" + tempDt.Substring(0, 4) : "";
                        } catch {
                            row[treeListNotifiche.Columns["DataConsegnaSDINotif"].AbsoluteIndex] = "";
                        }
                        try {
                            tempDt = notificheSdI.GetFieldValue("NOTEXMLDTDISPOS", false).ToString().Trim(); // data messa a disposizione;
                            row[treeListNotifiche.Columns["DataMessaADisposizioneNotif"].AbsoluteIndex] = !string.IsNullOrEmpty(tempDt) ?
                                tempDt.Substring(6, 2) + "/" + tempDt.Substring(4, 2) + "/" + tempDt.Substring(0, 4) : "";
                        } catch {
                            row[treeListNotifiche.Columns["DataMessaADisposizioneNotif"].AbsoluteIndex] = "";
                        }
                        try {
                            tempDt = notificheSdI.GetFieldValue("TESTAXMLDATAFAT", false).ToString().Trim(); // data fattura
                            row[treeListNotifiche.Columns["DataFattNotif"].AbsoluteIndex] = !string.IsNullOrEmpty(tempDt) ?
                                tempDt.Substring(6, 2) + "/" + tempDt.Substring(4, 2) + "/" + tempDt.Substring(0, 4) : "";
                        } catch {
                            row[treeListNotifiche.Columns["DataFattNotif"].AbsoluteIndex] = "";
                        }
                        row[treeListNotifiche.Columns["NumFattNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("TESTAXMLNUMFAT", false).ToString().Trim(); // numero fattura
                        row[treeListNotifiche.Columns["RegIvaNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("TESTAXMLREGIVA", false).ToString().Trim(); // reg Iva
                        row[treeListNotifiche.Columns["RagSocNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("TESTAXMLRAGIONESOC", false).ToString().Trim();
                        if (row[treeListNotifiche.Columns["RagSocNotif"].AbsoluteIndex] == null)
                        {
                            row[treeListNotifiche.Columns["RagSocNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("TESTAXMLCOGNOME", false).ToString().Trim() + " " + notificheSdI.GetFieldValue("TESTAXMLNOME", false).ToString().Trim();
                        }
                        else
                        {
                            if (string.IsNullOrEmpty(row[treeListNotifiche.Columns["RagSocNotif"].AbsoluteIndex].ToString().Trim()))
                            {
                                row[treeListNotifiche.Columns["RagSocNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("TESTAXMLCOGNOME", false).ToString().Trim() + " " + notificheSdI.GetFieldValue("TESTAXMLNOME", false).ToString().Trim();
                            }
                        }
                        // The total cell starts empty. The dotted name TESTAXML.TOTFATT is tried
                        // first, and the undotted TESTAXMLTOTFATT is used when the dotted one
                        // yields null. Either way, a blank value leaves the cell empty.
                        row[treeListNotifiche.Columns["TotaleNotif"].AbsoluteIndex] = "";
                        if (notificheSdI.GetFieldValue("TESTAXML.TOTFATT", false) == null)
                        {
                            if (!string.IsNullOrEmpty(notificheSdI.GetFieldValue("TESTAXMLTOTFATT", false).ToString()))
                            {
                                row[treeListNotifiche.Columns["TotaleNotif"].AbsoluteIndex] = string.Format("{0:N}", notificheSdI.GetFieldValue("TESTAXMLTOTFATT", false)) + " €";
                            }
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(notificheSdI.GetFieldValue("TESTAXML.TOTFATT", false).ToString()))
                            {
                                row[treeListNotifiche.Columns["TotaleNotif"].AbsoluteIndex] = string.Format("{0:N}", notificheSdI.GetFieldValue("TESTAXML.TOTFATT", false)) + " €";
                            }
                        }
                        row[treeListNotifiche.Columns["NomeXmlNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("NOTEXMLNOMEXML", false); // nome xml
                        row[treeListNotifiche.Columns["IDNotif"].AbsoluteIndex] = notificheSdI.GetFieldValue("NOTEXMLIDNOTIF", false); // identificativo notifica
                        // Every notification row gets state image 0, and no attachment flag is
                        // read here.
                        treeListNotifiche.Nodes.Add(row).StateImageIndex = 0;
                    }
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {
                // Received invoices are read from the data reader into 15 slots placed by column
                // name.
                treeListFattRicevute.Nodes.Clear();
                while (rdrTestataXml != null && rdrTestataXml.Read())
                {
                    object[] row = new object[15];
                    row[0] = null;
                    try
                    {
                        // The two accounting flags are indices 3 and 2 of the trimmed status
                        // string, so "ABCDEFGH" gives 'D' for DaContabilizzare and 'C' for
                        // Contabil. A shorter value falls back to the string "0" and the raw value
                        // is logged.
                        row[treeListFattRicevute.Columns["DaContabilizzare"].AbsoluteIndex] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[3];
                    }
                    catch (Exception ex)
                    {
                        row[treeListFattRicevute.Columns["DaContabilizzare"].AbsoluteIndex] = "0";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - FRDaContab - (valore da db = " +
                            rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                    }
                    try
                    {
                        row[treeListFattRicevute.Columns["Contabil."].AbsoluteIndex] = rdrTestataXml["TESTAXMLSTATOFAT"].ToString().Trim()[2];
                    }
                    catch (Exception ex)
                    {
                        row[treeListFattRicevute.Columns["Contabil."].AbsoluteIndex] = "0";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - FRContab - (valore da db = " +
                            rdrTestataXml["TESTAXMLSTATOFAT"].ToString() + ") : " + ex.Message);
                    }
                    row[treeListFattRicevute.Columns["Data"].AbsoluteIndex] = rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(6, 2) + "/" + rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(4, 2) + "/" + rdrTestataXml["TESTAXMLDATAFAT"].ToString().Substring(0, 4);
                    row[treeListFattRicevute.Columns["Numero"].AbsoluteIndex] = rdrTestataXml["TESTAXMLNUMFAT"].ToString().Trim();
                    row[treeListFattRicevute.Columns["RegIVA"].AbsoluteIndex] = rdrTestataXml["TESTAXMLREGIVA"].ToString().Trim();
                    row[treeListFattRicevute.Columns["Tipo"].AbsoluteIndex] = rdrTestataXml["TESTAXMLTIPO"].ToString().Trim();
                    row[treeListFattRicevute.Columns["CedentePrestatore"].AbsoluteIndex] = rdrTestataXml["TESTAXMLRAGIONESOC"].ToString().Trim();
                    if (row[treeListFattRicevute.Columns["CedentePrestatore"].AbsoluteIndex] == null)
                    {
                        row[treeListFattRicevute.Columns["CedentePrestatore"].AbsoluteIndex] = rdrTestataXml["TESTAXMLCOGNOME"].ToString().Trim() + " " + rdrTestataXml["TESTAXMLNOME"].ToString().Trim();
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(row[treeListFattRicevute.Columns["CedentePrestatore"].AbsoluteIndex].ToString().Trim()))
                        {
                            row[treeListFattRicevute.Columns["CedentePrestatore"].AbsoluteIndex] = rdrTestataXml["TESTAXMLCOGNOME"].ToString().Trim() + " " + rdrTestataXml["TESTAXMLNOME"].ToString().Trim();
                        }
                    }
                    row[treeListFattRicevute.Columns["Totale"].AbsoluteIndex] = string.Format("{0:N}", rdrTestataXml["TESTAXMLTOTFATT"]) + " €";
                    // Receipt and protocol dates are converted only when non-blank, leaving an
                    // empty cell otherwise.
                    if(!string.IsNullOrEmpty(rdrTestataXml["TESTAXMLDTRICFAT"].ToString().Trim()))
                    {
                        row[treeListFattRicevute.Columns["DatatRic"].AbsoluteIndex] = rdrTestataXml["TESTAXMLDTRICFAT"].ToString().Substring(6, 2) + "/" + rdrTestataXml["TESTAXMLDTRICFAT"].ToString().Substring(4, 2) + "/" + rdrTestataXml["TESTAXMLDTRICFAT"].ToString().Substring(0, 4);
                    }
                    else
                    {
                        row[treeListFattRicevute.Columns["DatatRic"].AbsoluteIndex] = "";
                    }
                    row[treeListFattRicevute.Columns["NumProtocollo"].AbsoluteIndex] = rdrTestataXml["TESTAXMLNUMPROT"].ToString().Trim();
                    if (!string.IsNullOrEmpty(rdrTestataXml["TESTAXMLDATAPROT"].ToString().Trim()))
                    {
                        row[treeListFattRicevute.Columns["DataReg"].AbsoluteIndex] = rdrTestataXml["TESTAXMLDATAPROT"].ToString().Substring(6, 2) + "/" + rdrTestataXml["TESTAXMLDATAPROT"].ToString().Substring(4, 2) + "/" + rdrTestataXml["TESTAXMLDATAPROT"].ToString().Substring(0, 4);
                    }
                    else
                    {
                        row[treeListFattRicevute.Columns["DataReg"].AbsoluteIndex] = "";
                    }
                    // The user column is filled only in integrated mode with per-user accounting.
                    // This is the same condition that sets SPPuser in the filter, without the
                    // active-user check.
                    if ((!dmodule.ConfigData.IsStandAlone) && (dmodule.ConfigData.AbilitaContabilizPerUtente))
                    {
                        row[treeListFattRicevute.Columns["colUserFR"].AbsoluteIndex] = rdrTestataXml["TESTAXMLUTENTEFR"] != null ? rdrTestataXml["TESTAXMLUTENTEFR"].ToString().Trim() : "";
                    }
                    else
                    {
                        row[treeListFattRicevute.Columns["colUserFR"].AbsoluteIndex] = "";
                    }
                    row[treeListFattRicevute.Columns["colIdSdIFR"].AbsoluteIndex] = rdrTestataXml["TESTAXMLIDSDI"] != null ? rdrTestataXml["TESTAXMLIDSDI"].ToString().Trim() : "";
                    row[treeListFattRicevute.Columns["colIDN_FATT"].AbsoluteIndex] = rdrTestataXml["TESTAXMLIDTESTATA"];
                    TreeListNode node = treeListFattRicevute.Nodes.Add(row);
                    if (rdrTestataXml["TESTAXMLALLEG_SN"].ToString().Trim().Equals("S"))
                    {
                        node.StateImageIndex = 1;
                    }
                    else
                    {
                        node.StateImageIndex = 0;
                    }
                    recordsCount++;
                }
                if (rdrTestataXml != null)
                {
                    rdrTestataXml.Close();
                    rdrTestataXml.Dispose();
                    rdrTestataXml = null;
                }
            }
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                // NSO orders arrive as DBTableObj rows. Most optional fields are fetched once into
                // tempRow and tested for null before use.
                treeListOrdNSO.Nodes.Clear();
                if (tableTestata != null)
                {
                    foreach (DBTableObj ordNSO in tableTestata)
                    {
                        object[] row = new object[15];
                        object tempRow;
                        row[0] = null;
                        try
                        {
                            // The order status is index 7 of the trimmed STATOORD. A shorter value
                            // puts "0" in the cell and logs the raw text.
                            row[treeListOrdNSO.Columns["colStatoNSO"].AbsoluteIndex] = ordNSO.GetFieldValue("STATOORD", false).ToString().Trim()[7];
                        }
                        catch (Exception ex)
                        {
                            row[treeListOrdNSO.Columns["colStatoNSO"].AbsoluteIndex] = "0";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore parserizzazione STATOFAT - FRDaContab - (valore da db = " +
                                ordNSO.GetFieldValue("STATOORD", false).ToString() + ") : " + ex.Message);
                        }
                        row[treeListOrdNSO.Columns["colTipoOrdNSO"].AbsoluteIndex] = (tempRow = ordNSO.GetFieldValue("ORDTYPE", false)) != null ?
                            tempRow.ToString().Trim() : "";
                        // A null date field leaves the cell unset (null), and a present but blank
                        // one becomes an empty string. Otherwise yyyyMMdd becomes dd/MM/yyyy, and
                        // the same rule holds for the receipt and delivery dates below.
                        if ((tempRow = ordNSO.GetFieldValue("DATAORD", false)) != null)
                            row[treeListOrdNSO.Columns["colDataOrdNSO"].AbsoluteIndex] = !string.IsNullOrEmpty(tempRow.ToString().Trim()) ?
                                tempRow.ToString().Trim().Substring(6, 2) + "/" + tempRow.ToString().Trim().Substring(4, 2) + "/" +
                                tempRow.ToString().Trim().Substring(0, 4) : "";
                        row[treeListOrdNSO.Columns["colNumOrdNSO"].AbsoluteIndex] = (tempRow = ordNSO.GetFieldValue("NUMORD", false)) != null ?
                            tempRow.ToString().Trim() : "";
                        if ((tempRow = ordNSO.GetFieldValue("DTRICORD", false)) != null)
                            row[treeListOrdNSO.Columns["colDataRicNSO"].AbsoluteIndex] = !string.IsNullOrEmpty(tempRow.ToString().Trim()) ?
                                tempRow.ToString().Trim().Substring(6, 2) + "/" + tempRow.ToString().Trim().Substring(4, 2) + "/" +
                                tempRow.ToString().Trim().Substring(0, 4) : "";

                        if ((tempRow = ordNSO.GetFieldValue("DTDELIVERYSTART", false)) != null)
                            row[treeListOrdNSO.Columns["colDtStartSelling"].AbsoluteIndex] = !string.IsNullOrEmpty(tempRow.ToString().Trim()) ?
                                tempRow.ToString().Trim().Substring(6, 2) + "/" + tempRow.ToString().Trim().Substring(4, 2) + "/" +
                                tempRow.ToString().Trim().Substring(0, 4) : "";
                        if ((tempRow = ordNSO.GetFieldValue("DTDELIVERYEND", false)) != null)
                            row[treeListOrdNSO.Columns["colDtEndSelling"].AbsoluteIndex] = !string.IsNullOrEmpty(tempRow.ToString().Trim()) ?
                                tempRow.ToString().Trim().Substring(6, 2) + "/" + tempRow.ToString().Trim().Substring(4, 2) + "/" +
                                tempRow.ToString().Trim().Substring(0, 4) : "";
                        // The endpoint cell joins ENDPPIVA, ENDPOINT and ENDPTYPE, with "_" placed
                        // before each later part only when that part is present. "A", "B", "C"
                        // give "A_B_C", and a null ENDPPIVA gives "_B_C".
                        string endPointContX = (tempRow = ordNSO.GetFieldValue("ENDPPIVA", false)) != null ? tempRow.ToString().Trim() : "";
                        endPointContX+=(tempRow = ordNSO.GetFieldValue("ENDPOINT", false)) != null ? "_" + tempRow.ToString().Trim() : "";
                        endPointContX+=(tempRow = ordNSO.GetFieldValue("ENDPTYPE", false)) != null ? "_" + tempRow.ToString().Trim() : "";
                        row[treeListOrdNSO.Columns["colEndPointNSO"].AbsoluteIndex] = endPointContX;

                        row[treeListOrdNSO.Columns["colEndPDescrNSO"].AbsoluteIndex] =
                            ordNSO.GetFieldValue("ENDPDESCR", false) != null ? ordNSO.GetFieldValue("ENDPDESCR", false).ToString().Trim() : "";
                        row[treeListOrdNSO.Columns["colEndPointContactNSO"].AbsoluteIndex] =
                            ordNSO.GetFieldValue("ENDPCONTACTEX", false) != null ? ordNSO.GetFieldValue("ENDPCONTACTEX", false).ToString().Trim() : "";
                        row[treeListOrdNSO.Columns["colNumProtSPP"].AbsoluteIndex] =
                            ordNSO.GetFieldValue("TIPOPROT", false) != null ? ordNSO.GetFieldValue("TIPOPROT", false).ToString().Trim() : "";
                        // The += on an object slot concatenates as strings, so TIPOPROT "X" and
                        // NUMPROT "12" give "X12". A null TIPOPROT starts the slot as an empty
                        // string.
                        row[treeListOrdNSO.Columns["colNumProtSPP"].AbsoluteIndex] += ordNSO.GetFieldValue("NUMPROT", false) != null ?
                            ordNSO.GetFieldValue("NUMPROT", false).ToString().Trim() : "";
                        // Unlike the order dates, a null protocol date yields an empty string
                        // rather than leaving the cell null.
                        if ((tempRow = ordNSO.GetFieldValue("DATAPROT", false)) != null)
                            row[treeListOrdNSO.Columns["colDataProtSPP"].AbsoluteIndex] = !string.IsNullOrEmpty(tempRow.ToString().Trim()) ?
                                tempRow.ToString().Trim().Substring(6, 2) + "/" + tempRow.ToString().Trim().Substring(4, 2) + "/" + tempRow.ToString().Trim().Substring(0, 4)
                                : "";
                        else
                            row[treeListOrdNSO.Columns["colDataProtSPP"].AbsoluteIndex] = "";
                        // colNSOriford
                        row[treeListOrdNSO.Columns["colNSOriford"].AbsoluteIndex] = "";
                        // RIFORDINEEX is split on '#', and its first part is shown only when there
                        // are exactly four parts. "a#b#c#d" shows "a", while "a#b" leaves the cell
                        // empty.
                        if (ordNSO.GetFieldValue("RIFORDINEEX", false) != null && (!string.IsNullOrEmpty(ordNSO.GetFieldValue("RIFORDINEEX", false).ToString())))
                        {
                            string[] values = ordNSO.GetFieldValue("RIFORDINEEX", false).ToString().Trim().Split('#');
                            if (values.Length == 4)
                            {
                                row[treeListOrdNSO.Columns["colNSOriford"].AbsoluteIndex] = values[0];
                            }
                        }

                        row[treeListOrdNSO.Columns["colIDTESTATANSO"].AbsoluteIndex] = ordNSO.GetFieldValue("IDTESTATA", false);
                        TreeListNode node = treeListOrdNSO.Nodes.Add(row);
                        if (ordNSO.GetFieldValue("ALLEG_SN", false).ToString().Trim().Equals("S"))
                        {
                            node.StateImageIndex = 1;
                        }
                        else
                        {
                            node.StateImageIndex = 0;
                        }
                    }
                }
            }
            // The logged count is tableTestata.Count for list-based tabs and recordsCount for
            // reader-based ones.
            if (tableTestata != null)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, string.Format("Record inseriti nella griglia (GetSQLInvoice): {0}", tableTestata.Count));
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, string.Format("Record inseriti nella griglia (GetSQLInvoice): {0}", recordsCount));
            }
            AdjustColumnsFirmaFatt();
            // The year is the caption text after the first '.', trimmed, so "X. Y" gives "Y".
            // Without a '.', IndexOf returns -1 and the whole trimmed caption is passed.
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Before UpdateInvoiceCounter, year : " + mYear.Caption.Substring(mYear.Caption.IndexOf(".") + 1).Trim());
            UpdateInvoiceCounter(mYear.Caption.Substring(mYear.Caption.IndexOf(".") + 1).Trim());
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "After UpdateInvoiceCounter, year : " + mYear.Caption.Substring(mYear.Caption.IndexOf(".") + 1).Trim());

			DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Before UpdateGridElementCount");
			UpdateGridElementCount();
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "After UpdateGridElementCount");
            // The caption speaks of orders on the NSO tab and of invoices elsewhere. With ?. a
            // null combo value appends nothing to the label.
            lStatusBarFilter.Caption = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? "Filtro stato fattura : " + cbStatus.EditValue?.ToString() :
                                                                                        "Filtro stato ordine : " + cbStatus.EditValue?.ToString();
        }
	}
}
