/*
 * Exports the stored XML, and where the configuration asks for it the signed .p7m, of every row
 * checked in the tree list of the active tab into a folder the user picks. It then records each
 * export in the database and shows an HTML report. Control runs in one pass: choose the tree list
 * from the tab, ask for the folder, then for each checked node load its record, write the file or
 * files, flag the header, insert a history row through dbTableRigheXml, and collect one
 * CExpotedXml. The collected entries become three HTML tables (exported, failed, exported before)
 * shown in ViewValidateResultForm. All database work goes through table objects shared on dmodule,
 * so each write clears that table's field buffer before setting values.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraLayout.Utils;
using DevExpress.XtraTreeList.Columns;
using System.ServiceModel;
using System.Runtime.CompilerServices;
using System.Media;
using System.IO;
using System.Diagnostics;
using Microsoft.Win32;
using DevExpress.XtraBars;
using DevExpress.XtraTreeList.Nodes;
using System.ServiceModel.Channels;
using DevExpress.Pdf;
using AlmeDex.OBVARIX.DashBoard.Common;
using DevExpress.Spreadsheet;
using DevExpress.Tab.Native;
using DevExpress.XtraTab;
using DevExpress.XtraPrinting;
using DevExpress.XtraEditors;
using DevExpress.XtraBars.Ribbon;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraEditors.ViewInfo;
using System.Diagnostics.Eventing.Reader;
using DevExpress.XtraTreeList;
using DevExpress.XtraBars.Alerter;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        /// <summary>
        /// Ribbon click handler. The active tab decides three things: which tree list is read,
        /// which table the key is looked up in (TestaNso for orders, the notes and header join for
        /// notifications, TestaXml otherwise), and which field names and labels are used later in
        /// the report.
        /// </summary>
        private void btExportXML_ItemClick(object sender, ItemClickEventArgs e) //scarico
        {

            #region CONTROLLO SELEZIONE NODO
            // Only these six tabs map to a tree list. On any other tab tl stays null and the
            // handler returns without a message, before any dialog or database access.
            TreeList tl = null;
            if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                tl = treeListInvioFE;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            {
                tl = treeListFattInvioPA;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
            {
                tl = treeListFattRicevute;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                tl = treeListNotifiche;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                tl = treeListOrdNSO;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                tl = treeListAutoFatture;
            }
            if (tl == null)
            {
                return;
            }

            // Only checked nodes are exported; the focused row alone does not count. An empty list
            // skips straight to the NoNodeSelected error at the end of the method.
            List<TreeListNode> lstNodes = tl.GetAllCheckedNodes();
            #endregion
            if (lstNodes.Count > 0) //ce sta 1
            {
                // One CExpotedXml is collected per checked node, whatever its outcome. The three
                // counters below feed the totals in the report: files written, writes that threw,
                // and records already flagged as exported.
                List<CExpotedXml> lstExportedXml = new List<CExpotedXml>();
                int exportedInvoice = 0;
                int errorExportInvioce = 0;
                int alreadyExportedInvoice = 0;
                // These buffers and the header fields below are declared outside the loop. Each
                // node's record assigns them again on the paths that use them. p7mData is written
                // to disk only when lFoundP7M is set for the current node.
                byte[] xmlData = new byte[0];
                byte[] p7mData = new byte[0];
                string IDTESTATA = "";
                string xmlStat = "00000000";
                // The temp path is only a starting value. It is replaced by the folder chosen in
                // the dialog, and the export stops if no folder is chosen.
                string path = System.IO.Path.GetTempPath();

                bool newXmlSigned = false;
                #region Creazione cartella di destinazione file
                try
                {
                    // Cancelling the dialog, or any exception while showing it, ends the export
                    // before any file is written or any database row is touched.
                    if (xtraFolderBrowserDialog1.ShowDialog() == DialogResult.OK)
                    {
                        path = xtraFolderBrowserDialog1.SelectedPath;
                    }
                    else
                    {
                        WinControls.WinControl.DPErrorMessage("Percorso salvataggio file non impostato.", "Fattura Elettronica Pro");
                        return;
                    }
                }
                catch (Exception ex)
                {
                    WinControls.WinControl.DPErrorMessage("Impossibile repeire il percorso di salvataggio file : " + ex.Message, "Fattura Elettronica Pro");
                    return;
                }
                #endregion
                // The wait cursor stays on for the whole loop and is reset to Default only after
                // the last node has been processed.
                this.Cursor = Cursors.WaitCursor;
                // Holds the header's FIRMA value. It is refreshed for every record that matches,
                // and an empty string stands for a null field.
                string firma = "";
                foreach (TreeListNode tn in lstNodes)
                {
                    CExpotedXml currExpotedXml = new CExpotedXml();
                    AlmeDex.OBVARIX.Database.CDataCursor dCursor = null;
                    if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
                    {
                        // The record key is read from the tree list's last column (index
                        // Columns.Count - 1; with 8 columns that is index 7). For orders and
                        // invoices that column must hold IDTESTATA.
                        dCursor = dmodule.dbTableTestaNso.Select2("IDTESTATA = " + (tn.GetValue(tl.Columns.Count - 1)).ToString().Trim(), "", true, (IDbTransaction)null);
                    }
                    else if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                    {
                        // Notifications are keyed by IDNOTIF from the last column. The note row is
                        // left-joined to its invoice header, and the branch below reads the
                        // combined fields under the NOTEXML and TESTAXML prefixed names, so the
                        // field list built here must expose those names.
                        dCursor = dmodule.dbTableJoinNotif.SelectBySql2("SELECT " + dmodule.dbTableJoinNotif.GetFieldListForSelect()
                                                                       + "FROM " + dmodule.dbTableNoteXml.TableName.ToUpper()
                                                                       + " LEFT JOIN " + dmodule.dbTableTestaXml.TableName.ToUpper() + " ON "
                                                                       + dmodule.dbTableNoteXml.TableName.ToUpper() + ".IDTESTATA = "
                                                                       + dmodule.dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA WHERE "
                                                                       + dmodule.dbTableNoteXml.TableName.ToUpper() + ".IDNOTIF = " + (tn.GetValue(tl.Columns.Count - 1)).ToString().Trim(), false);
                    }
                    else
                    {
                        dCursor = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + (tn.GetValue(tl.Columns.Count - 1)).ToString().Trim(), "", true, (IDbTransaction)null);
                    }
                    // When no record matches, the else branch at the bottom records a not-found
                    // error for this node. Files and database rows are handled only when exactly
                    // one record comes back.
                    if (!dCursor.Eof)
                    {
                        if (dCursor.retList.Count == 1)
                        {
                            firma = dCursor.GetCurrentItem().GetFieldValue("FIRMA", false) == null ? "" : dCursor.GetCurrentItem().GetFieldValue("FIRMA", false).ToString().Trim();
                            bool lFoundP7M = false;
                            // Notifications skip the header path and take the else branch below,
                            // which reads the file from the note's referenced RIGHEXML row.
                            if (tabControlMain.SelectedTabPage != xtraTabNotifiche)
                            {
                                // Export type 1 or 2 asks for the signed envelope. Type 0 goes
                                // straight to the plain XML. The lookup below is only tried when
                                // the header's FIRMA equals "p7m", compared case-insensitively.
                                if (dmodule.ConfigData.DocumentExportType == 1 || dmodule.ConfigData.DocumentExportType == 2) //7m o *
                                {
                                    if (firma.ToLower().Equals("p7m"))
                                    {
                                        System.Data.IDataReader dataReader = null;
                                        // Stays -1 when LOTTO_SN is "S" but LOTTOFILE is null. No
                                        // query runs in that case, dataReader stays null, and the
                                        // code falls through to the "Nessuna riga trovata" log.
                                        int nRecLot = -1;
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Lettura xml da RIGHEXML");
                                        // A header marked as part of a batch (LOTTO_SN = "S")
                                        // finds its signed file by the batch file name in NOMEXML.
                                        // Otherwise the file is found by its own IDTESTATA. In
                                        // both cases MIN(IDRIGA) takes the lowest-numbered
                                        // matching RIGHEXML row.
                                        if (dCursor.GetCurrentItem().GetFieldValue("LOTTO_SN", false) != null
                                            && dCursor.GetCurrentItem().GetFieldValue("LOTTO_SN", false).ToString().Trim().ToUpper().Equals("S"))
                                        {
                                            if (dCursor.GetCurrentItem().GetFieldValue("LOTTOFILE", false) != null)
                                            {
                                                // Single quotes are doubled so the name can sit
                                                // inside the SQL string literal. For example, A'B
                                                // becomes A''B.
                                                string lottoFileName = dCursor.GetCurrentItem().GetFieldValue("LOTTOFILE", false).ToString().Replace("'", "''");
                                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE NOMEXML = '" + lottoFileName + "'");
                                                nRecLot = dmodule.dbTableRigheXml.ExecuteQuery("SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE NOMEXML = '" + lottoFileName + "'", ref dataReader);
                                            }
                                        }
                                        else
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE IDTESTATA = " + (tn.GetValue(tl.Columns.Count - 1)).ToString());
                                            nRecLot = dmodule.dbTableRigheXml.ExecuteQuery("SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE IDTESTATA = " + (tn.GetValue(tl.Columns.Count - 1)).ToString(), ref dataReader);
                                        }
                                        // ExecuteQuery is treated as successful when it returns 0.
                                        // On success it hands back an open reader through the ref
                                        // parameter, and that reader carries the single MIN row.
                                        if (nRecLot == 0)
                                        {
                                            if (dataReader.Read())
                                            {
                                                string idRiga = dataReader.GetValue(0).ToString();
                                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "idRiga = " + idRiga);
                                                // The reader is closed before Select2 runs the next
                                                // query on RIGHEXML. The cleanup block after this
                                                // branch closes it again only if it is still open,
                                                // and then disposes it.
                                                dataReader.Close();

                                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = SELECT * FROM RIGHEXML WHERE IDRIGA = " + idRiga);
                                                AlmeDex.OBVARIX.Database.CDataCursor dCursorDettP7M = dmodule.dbTableRigheXml.Select2("IDRIGA = " + idRiga, null, false);
                                                if (!dCursorDettP7M.Eof)
                                                {
                                                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Record trovato, lettura xml");
                                                    // The FILEXML of the lowest RIGHEXML row becomes the
                                                    // .p7m content. Only this line sets lFoundP7M, and
                                                    // that flag decides below whether a .p7m file is
                                                    // written for this node.
                                                    p7mData = (byte[])dCursorDettP7M.GetCurrentItem().GetFieldValue("FILEXML", false);
                                                    lFoundP7M = true;
                                                }
                                                else
                                                {
                                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nessun record trovato");
                                                }
                                            }
                                        }
                                        else
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Nessuna riga trovata...");
                                        }

                                        //Chiusura del reader, evita che il database vada in lock se non chiuso
                                        if (dataReader != null)
                                        {
                                            if (!dataReader.IsClosed)
                                            {
                                                dataReader.Close();
                                            }
                                            dataReader.Dispose();
                                        }
                                    }
                                }
                                // The plain XML always comes from the header's own FILEXML. Orders
                                // read NUMORD, DATAORD and STATOORD where invoices read NUMFAT,
                                // DATAFAT and STATOFAT.
                                xmlData = (byte[])dCursor.GetCurrentItem().GetFieldValue("FILEXML", false);
                                currExpotedXml.XmlName = dCursor.GetCurrentItem().GetFieldValue("NOMEXML", false).ToString().Trim();
                                currExpotedXml.Numfat = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? dCursor.GetCurrentItem().GetFieldValue("NUMFAT", false).ToString().Trim() : dCursor.GetCurrentItem().GetFieldValue("NUMORD", false).ToString().Trim();
                                currExpotedXml.DataFat = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? dCursor.GetCurrentItem().GetFieldValue("DATAFAT", false).ToString().Trim() : dCursor.GetCurrentItem().GetFieldValue("DATAORD", false).ToString().Trim();
                                IDTESTATA = dCursor.GetCurrentItem().GetFieldValue("IDTESTATA", false).ToString();
                                xmlStat = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? dCursor.GetCurrentItem().GetFieldValue("STATOFAT", false).ToString().Trim() : dCursor.GetCurrentItem().GetFieldValue("STATOORD", false).ToString().Trim();
                                // XMLEXPYN is the flag this same method writes as "S" after a
                                // successful write, near the end of the loop. Reading it here
                                // therefore tells whether the record was exported by an earlier
                                // run; it is read before the current run overwrites it.
                                newXmlSigned = dCursor.GetCurrentItem().GetFieldValue("XMLEXPYN", false).ToString().Trim().Equals("S");
                            }
                            else
                            {
                                // Notification files come from the RIGHEXML row named by
                                // NOTEXMLIDRIGA. If that row is missing, xmlData is an empty array
                                // and an empty .xml file is still written. newXmlSigned is forced
                                // false, so notifications are not counted as already exported.
                                AlmeDex.OBVARIX.Database.CDataCursor dCursorFileXML = dmodule.dbTableRigheXml.Select2("IDRIGA = " + (dCursor.GetCurrentItem().GetFieldValue("NOTEXMLIDRIGA", false)).ToString().Trim(), null, false);
                                if (!dCursorFileXML.Eof)
                                {
                                    xmlData = (byte[])dCursorFileXML.GetCurrentItem().GetFieldValue("FILEXML", false);
                                }
                                else
                                {
                                    xmlData = new byte[0];
                                }
                                currExpotedXml.XmlName = dCursor.GetCurrentItem().GetFieldValue("NOTEXMLNOMEXML", false).ToString().Trim();
                                currExpotedXml.Numfat = dCursor.GetCurrentItem().GetFieldValue("TESTAXMLNUMFAT", false).ToString().Trim();
                                currExpotedXml.DataFat = dCursor.GetCurrentItem().GetFieldValue("TESTAXMLDATAFAT", false).ToString().Trim();
                                IDTESTATA = dCursor.GetCurrentItem().GetFieldValue("NOTEXMLIDTESTATA", false).ToString();
                                xmlStat = dCursor.GetCurrentItem().GetFieldValue("TESTAXMLSTATOFAT", false).ToString().Trim();
                                newXmlSigned = false;
                            }

                            #region Scrittura file xml/p7m
                            try
                            {
                                // Outcome by export type when a .p7m was found: type 1 writes only
                                // name.xml.p7m with type "p7m"; type 2 writes name.xml.p7m and
                                // name.xml, and the type becomes "*". When no .p7m was found,
                                // types 1 and 2 both write name.xml only. Notifications and type 0
                                // take the else-if branch and always write name.xml.
                                if (tabControlMain.SelectedTabPage != xtraTabNotifiche && (dmodule.ConfigData.DocumentExportType == 1 || dmodule.ConfigData.DocumentExportType == 2))
                                {
                                    if (lFoundP7M)
                                    {
                                        // File names are the folder, a backslash and the trimmed
                                        // NOMEXML value plus the extension. File.WriteAllBytes
                                        // replaces any file of the same name already in the
                                        // folder.
                                        System.IO.File.WriteAllBytes(path + "\\" + currExpotedXml.XmlName + ".xml.p7m", p7mData);
                                        currExpotedXml.extType = "p7m";
                                    }

                                    if (!lFoundP7M || dmodule.ConfigData.DocumentExportType == 2)
                                    {
                                        System.IO.File.WriteAllBytes(path + "\\" + currExpotedXml.XmlName + ".xml", xmlData);
                                        currExpotedXml.extType = dmodule.ConfigData.DocumentExportType == 2 ? "*" : "xml";
                                    }
                                }
                                else if (dmodule.ConfigData.DocumentExportType == 0 || dmodule.ConfigData.DocumentExportType == 2 || tabControlMain.SelectedTabPage == xtraTabNotifiche)
                                {
                                    System.IO.File.WriteAllBytes(path + "\\" + currExpotedXml.XmlName + ".xml", xmlData);
                                    // extType is "xml" for type 0 or on the notifications tab, and
                                    // "*" otherwise. This value fills the Tipo column of the
                                    // report.
                                    currExpotedXml.extType = dmodule.ConfigData.DocumentExportType == 0 || tabControlMain.SelectedTabPage == xtraTabNotifiche ? "xml" : "*";
                                }
                                // Only when ReportAlreadyExported is on are records that already
                                // had XMLEXPYN = "S" counted and listed in the report's third
                                // table. When it is off, every item is reported as new.
                                if (dmodule.ConfigData.ReportAlreadyExported)
                                {
                                    currExpotedXml.AlreadyExported = newXmlSigned;
                                    if (newXmlSigned)
                                    {
                                        alreadyExportedInvoice++;
                                    }
                                }
                                else
                                {
                                    currExpotedXml.AlreadyExported = false;
                                }
                                // Signed here means only that the file writes above raised no
                                // exception. The report's split between exported and failed, and
                                // the XMLEXPYN value written below, both depend on it.
                                currExpotedXml.Signed = true;
                                exportedInvoice++;
                            }
                            catch (Exception ex)
                            {
                                // Failures such as a name with characters not allowed in paths, or
                                // a denied write, are kept per item. Their message appears in the
                                // Note column of the failed table.
                                currExpotedXml.Signed = false;
                                currExpotedXml.SignError = ex.Message;
                                errorExportInvioce++;
                            }
                            #endregion
                            #region Scrittura logs
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio scrittura db");
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - inizio scrittura db");
                            // Invoice and order exports update the header and insert a history row
                            // inside one transaction. Notifications, in the else branch, only
                            // insert the history row without a transaction. In both cases database
                            // failures are only logged and do not change the counts or the report.
                            if (tabControlMain.SelectedTabPage != xtraTabNotifiche)
                            {
                                System.Data.IDbTransaction trans = null;
                                if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                                {
                                    trans = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                                    // The table object is shared through dmodule, so its field
                                    // buffer is cleared before the three fields for this update
                                    // are set.
                                    dmodule.dbTableTestaXml.ClearAllFieldsValue();
                                    dmodule.dbTableTestaXml.SetFieldValue("XMLEXPYN", currExpotedXml.Signed ? "S" : "N");
                                    // ULT_AGG is written as eight digits, year then month then
                                    // day, the same layout the report later splits into day, month
                                    // and year.
                                    dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", System.DateTime.Now.ToString("yyyyMMdd"));
                                    dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                }
                                else
                                {
                                    trans = dmodule.dbTableTestaNso.dbConnection.StartTransaction();
                                    dmodule.dbTableTestaNso.ClearAllFieldsValue();
                                    dmodule.dbTableTestaNso.SetFieldValue("XMLEXPYN", currExpotedXml.Signed ? "S" : "N");
                                    dmodule.dbTableTestaNso.SetFieldValue("ULT_AGG", System.DateTime.Now.ToString("yyyyMMdd"));
                                    dmodule.dbTableTestaNso.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                }
                                try
                                {
                                    // Update is matched on the IDTESTATA read from the record, not
                                    // on the tree node value. A return of 0 is treated as success,
                                    // and only then is the history row inserted.
                                    int lRet = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? dmodule.dbTableTestaXml.Update("IDTESTATA = " + IDTESTATA, trans) : dmodule.dbTableTestaNso.Update("IDTESTATA = " + IDTESTATA, trans);
                                    if (lRet == 0)
                                    {
                                        dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                        dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", IDTESTATA);
                                        // The new row number is taken with the same transaction
                                        // object that the header update and the insert use.
                                        dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, trans));
                                        dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", xmlStat);
                                        dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", xmlStat);
                                        // OPERAZIONE holds the enum's numeric value as two
                                        // uppercase hexadecimal digits; for example, a value of 10
                                        // is stored as "0A".
                                        dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.EsportazioneXml).ToString("X2"));
                                        dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                        dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                        dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                        dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", currExpotedXml.XmlName.Trim());
                                        // The history row stores only a one-byte placeholder in
                                        // FILEXML. The exported content itself stays in the header
                                        // or in the row it was read from.
                                        dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1] { 0x0 });
                                        dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                        if (currExpotedXml.Signed)
                                        {
                                            dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esportazione file xml");
                                        }
                                        else
                                        {
                                            dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esportazione xml [Errore]");
                                        }
                                        dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                        dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                        dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                        // The transaction is committed only when both the header
                                        // update and the insert returned 0. Any other result rolls
                                        // back both, on the connection of the table that opened
                                        // the transaction.
                                        if (dmodule.dbTableRigheXml.Insert(trans) == 0)
                                        {
                                            if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                                            {
                                                dmodule.dbTableTestaXml.dbConnection.DoCommit(ref trans);
                                            }
                                            else
                                            {
                                                dmodule.dbTableTestaNso.dbConnection.DoCommit(ref trans);
                                            }
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento db eseguito");
                                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - aggiornamento db eseguito");
                                        }
                                        else
                                        {
                                            if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                                            {
                                                dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                                            }
                                            else
                                            {
                                                dmodule.dbTableTestaNso.dbConnection.DoRollBack(ref trans);
                                            }
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                                        }
                                    }
                                    else
                                    {
                                        if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                                        {
                                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                                        }
                                        else
                                        {
                                            dmodule.dbTableTestaNso.dbConnection.DoRollBack(ref trans);
                                        }
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                                    }
                                }
                                catch (Exception)
                                {
                                    if (tabControlMain.SelectedTabPage != xtraTabOrdNSO)
                                    {
                                        dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                                    }
                                    else
                                    {
                                        dmodule.dbTableTestaNso.dbConnection.DoRollBack(ref trans);
                                    }
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                                }
                            }
                            else
                            {
                                dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", IDTESTATA);
                                // With no transaction here, the row number and the insert are
                                // independent calls; a failed insert is only logged.
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, null));
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", "");
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", "");
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.EsportazioneXml).ToString("X2"));
                                dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", currExpotedXml.XmlName.Trim());
                                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1] { 0x0 });
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                if (currExpotedXml.Signed)
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esportazione file xml (notifica)");
                                }
                                else
                                {
                                    dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esportazione notifica xml [Errore]");
                                }
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                if (dmodule.dbTableRigheXml.Insert() == 0)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento db eseguito");
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - aggiornamento db eseguito");
                                }
                                else
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                                }
                            }
                            #endregion
                        }
                    }
                    else
                    {
                        // A node whose key finds no record is still added to the report as not
                        // exported. The message depends on the tab: InvoiceNotFound for documents,
                        // a fixed text for notifications.
                        currExpotedXml.Numfat = "";
                        currExpotedXml.DataFat = "";
                        currExpotedXml.Signed = false;
                        currExpotedXml.SignError = tabControlMain.SelectedTabPage != xtraTabNotifiche ? InvoiceNotFound : "Notifica non disponibile nel db";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, currExpotedXml.SignError);
                    }

                    // Every checked node adds exactly one entry, so the report lists each
                    // selection once, whatever happened to it.
                    lstExportedXml.Add(currExpotedXml);
                }

                this.Cursor = Cursors.Default;

                //---Scrittura a video
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio scrittura dati per log a video");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] btExportXML_ItemClick - Inizio scrittura dati per log a video");
                // The header row is the same for both kinds except the first column label: "Num.
                // Ordine" on the NSO tab, "Num. fattura" elsewhere.
                string tableStyle = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? 
                                    "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\">"
                                    + "<tr><td style=\"text-align: left;\"><strong>Num. fattura</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Data</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Nome Doc.</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Tipo</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Note</strong></td></tr>"
                                    : "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\">"
                                    + "<tr><td style=\"text-align: left;\"><strong>Num. Ordine</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Data</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Nome Doc.</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Tipo</strong></td>"
                                    + "<td style=\"text-align: left;\"><strong>Note</strong></td></tr>";
                string sRowExp = "";
                string sRowNotExp = "";
                string sRowWasExp = "";
                string sDataFat = "";
                foreach (var sItem in lstExportedXml)
                {
                    // DataFat is expected as yyyyMMdd. Characters 6-7, 4-5 and 0-3 are rearranged
                    // into dd/MM/yyyy. A non-empty value shorter than eight characters makes
                    // Substring throw ArgumentOutOfRangeException.
                    if (!string.IsNullOrEmpty(sItem.DataFat))
                    {
                        sDataFat = sItem.DataFat.Substring(6, 2) + "/" + sItem.DataFat.Substring(4, 2) + "/" + sItem.DataFat.Substring(0, 4);
                    }
                    // Items that failed go to the not-exported table together with their error
                    // text. Items that succeeded go to the exported table and, when flagged as
                    // exported before, also to the already-exported table.
                    if (!sItem.Signed)
                    {
                        sRowNotExp += "<tr><td>" + sItem.Numfat
                                  + "</td><td>" + sDataFat
                                  + "</td><td>" + sItem.XmlName
                                  + "</td><td>" + sItem.extType
                                  + "</td><td>" + sItem.SignError
                                  + "</td></tr>";
                    }
                    else
                    {
                        sRowExp += "<tr><td>" + sItem.Numfat
                                + "</td><td>" + sDataFat
                                + "</td><td>" + sItem.XmlName
                                + "</td><td>" + sItem.extType
                                + "</td><td><td></td></tr>";
                        if (sItem.AlreadyExported)
                        {
                            sRowWasExp += "<tr><td>" + sItem.Numfat
                                      + "</td><td>" + sDataFat
                                      + "</td><td>" + sItem.XmlName
                                      + "</td><td>-"
                                      + "</td><td><td></td></tr>";
                        }
                    }
                }
                // The report always shows the destination folder and the three totals. Each table
                // is appended only when its total is above zero.
                string msg = "<p style = \"text-align: center;\"><strong>Report esportazione Xml</strong></p>";
                msg = msg + "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Percorso di destinazione file      : " + path + ".<br/></span></p>";
                msg = msg + (tabControlMain.SelectedTabPage != xtraTabOrdNSO ? "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture correttamente esportate    : " + exportedInvoice.ToString() + ".<br/></span></p>" : "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Ordini correttamente esportati     : " + exportedInvoice.ToString() + ".<br/></span></p>");
                if (exportedInvoice > 0) //si
                {
                    msg = msg + tableStyle + sRowExp + "</table>";
                }
                msg = msg + (tabControlMain.SelectedTabPage != xtraTabOrdNSO ? "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture con errore di esportazione : " + errorExportInvioce.ToString() + ".<br/></span></p>" : "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Ordini con errore di esportazione  : " + errorExportInvioce.ToString() + ".<br/></span></p>");
                if (errorExportInvioce > 0) //si
                {
                    msg = msg + tableStyle + sRowNotExp + "</table>";
                }
                msg = msg + (tabControlMain.SelectedTabPage != xtraTabOrdNSO ? "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture già espotate in precedenza : " + alreadyExportedInvoice.ToString() + ".<br/></span></p>" : "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Ordini già espotati in precedenza  : " + alreadyExportedInvoice.ToString() + ".<br/></span></p>");
                if (alreadyExportedInvoice > 0) //si
                {
                    msg = msg + tableStyle + sRowWasExp + "</table>";
                }
                // The report form receives the assembled HTML with dmodule and this form, and is
                // shown modally; the tab picks between the invoice and NSO order titles.
                ViewValidateResultForm rv = new ViewValidateResultForm(msg, dmodule,this);
                rv.Text = tabControlMain.SelectedTabPage != xtraTabOrdNSO ? "Fattura Elettronica Pro - Report esportazione fatture" : "Fattura Elettronica Pro - Report esportazione ordini NSO";
                rv.ShowDialog(this);
                // After the modal report closes, a positive ParentHandle is brought back to the
                // foreground.
                if (ParentHandle > 0)
                {
                    SetForegroundWindow(System.Convert.ToInt32(ParentHandle));
                }
                // The report form is disposed and the collected entries are cleared once the user
                // has closed it.
                rv.Dispose();
                lstExportedXml.Clear();
            }
            else //ce sta 2
            {
                // Reached when no node in the chosen tree list is checked; the message is both
                // logged and shown to the user.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, NoNodeSelected);
                AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
            }

        }

    }
}
