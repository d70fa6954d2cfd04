using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraTab;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        /// <summary>
        /// Reactivates every checked invoice on the active tab. Per invoice: save the XML, notify
        /// OBVARIX, then mark the header record and write a log row in one transaction. Invoices that
        /// fail are counted in notRestorable, and a summary is shown at the end.
        /// </summary>
        private void btRiattiva_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Every step is logged twice: once through DPSLogger and once to
            // System.Diagnostics.Trace, prefixed with a "dd-MM-yyyy HH:mm:ss.fff" timestamp and
            // the handler name. The Indent just below pairs with the Unindent near the end of the
            // method.
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Inizio funzione");
            System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Inizio funzione"));
            System.Diagnostics.Trace.Indent();

            // Picks the tree list that belongs to the active tab. Only the sign, send, B2G send
            // and self-invoice tabs are handled; on any other tab the user sees the NoNodeSelected
            // message and nothing else runs.
            DevExpress.XtraTreeList.TreeList treelist = null;
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                treelist = treeListFirmaFatt;
            }
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                treelist = treeListInvioFE;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            {
                treelist = treeListFattInvioPA;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                treelist = treeListAutoFatture;
            }
            else
            {
                FlyoutMessageBox.Show(NoNodeSelected, WinCaption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                return;
            }

            // Only checked nodes count, not the focused row, so a user who has merely clicked a
            // row gets the NoNodeSelected message at the end of the handler.
            List<TreeListNode> nodeList = treelist.GetAllCheckedNodes();

            // These values are declared outside the loop, so they carry over from one invoice to
            // the next. Each one the loop reads is reassigned for the current invoice first,
            // except dirToSave. dirToSave keeps the folder picked for the first invoice without a
            // link, so once a folder is chosen the dialog is not shown again during this click.
            string idtesta = "";
            string nomexml = "";
            string estensione = "";
            string statodoc = "";
            string numtedoc = "";
            string nummovco = "";
            string dirToSave = "";
            string xmlFullName = "";

            int toDo = 0;
            int notRestorable = 0;
            int ret = 0;
            // With no checked nodes, only the NoNodeSelected error in the final else branch runs.
            if (nodeList.Count > 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Fatture selezionate : " + nodeList.Count.ToString());
                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Fatture selezionate : " + nodeList.Count.ToString()));

                // The question is worded in the singular or plural from the number of checked
                // nodes. Answering No ends the handler before any file or record is touched.
                if (WinControls.WinControl.DPAskMessage("Confermi la riattivazione " + (nodeList.Count == 1 ? "della fattura selezionata?" : "delle fatture selezionate?"), "Fattura Elettronica Pro") == DialogResult.No)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Funzione annullata dall'utente");
                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - funzione annullata dall'utente"));
                    return;
                }

                // The checks and file writes before the database update follow one rule. When
                // exactly one invoice is checked, an error is shown and the handler returns at
                // once, skipping the summary and RefreshGrid. When more are checked, the invoice
                // is added to notRestorable and the loop moves on to the next node.
                foreach (TreeListNode node in nodeList)
                {
                    // The header id is read from the node's last column, so every tree list chosen
                    // above must keep IDTESTATA as its last column. For example, with five columns
                    // the value comes from index 4.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Selezione nodo idtestata = " + node.GetValue(treelist.Columns.Count - 1).ToString().Trim());
                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Selezione nodo idtestata = " + node.GetValue(treelist.Columns.Count - 1).ToString().Trim()));

                    // The filter keeps only headers whose STATO is 'S'. A successful reactivation
                    // sets STATO to "N", so selecting the same invoice again later finds no
                    // matching row.
                    List<DBTableObj> listTesta = dmodule.dbTableTestaXml.Select("IDTESTATA = " + node.GetValue(treelist.Columns.Count - 1).ToString().Trim() + " AND STATO = 'S'", true);
                    if (listTesta != null)
                    {
                        if (listTesta.Count == 1)
                        {
                            // STATOFAT is read before anything changes. It decides restorability
                            // here and is later copied into both status fields of the log row.
                            statodoc = listTesta[0].GetFieldValue("STATOFAT", false).ToString();

                            // InvoiceStatus.IsInvoiceRestorable decides from this status value
                            // alone whether reactivation may go ahead for this invoice.
                            if (!InvoiceStatus.IsInvoiceRestorable(statodoc))
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Fattura non ripristinabile");
                                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - fattura non ripristinabile"));
                                if (nodeList.Count == 1)
                                {
                                    WinControl.DPErrorMessage("La fattura non è ripristinabile!", "Fattura Elettronica Pro");
                                    return;
                                }
                                else
                                {
                                    notRestorable += 1;
                                    continue;
                                }
                            }

                            // idtesta is taken from the loaded row and later keys both the header
                            // update and the log row. numtedoc and nummovco decide below whether
                            // OBVARIX is called at all.
                            idtesta = listTesta[0].GetFieldValue("IDTESTATA", false).ToString();
                            numtedoc = listTesta[0].GetFieldValue("NUMTEDOC", false).ToString().Trim();
                            nummovco = listTesta[0].GetFieldValue("NUMMOVCO", false).ToString().Trim();

                            // xmlFullName is the name the file carries in the hub OUT folder, and
                            // it is used only for the deletion after commit. For NOMEXML
                            // "ABCDE12345" it is "ABCDE12345.xml.p7m" when FIRMA is "p7m", and
                            // "ABCDE12345.xml" otherwise, including when FIRMA is null.
                            nomexml = listTesta[0].GetFieldValue("NOMEXML", false).ToString().Trim();
                            xmlFullName = (listTesta[0].GetFieldValue("FIRMA", false) != null &&
                                          listTesta[0].GetFieldValue("FIRMA", false).ToString().Trim().Equals("p7m")) ?
                                            nomexml + ".xml.p7m" : nomexml + ".xml";
                            // Takes the last 5 characters of NOMEXML, so the name must be at least
                            // 5 characters long. For example, "ABCDE12345" gives "12345". It is
                            // sent to OBVARIX as PROG.
                            estensione = nomexml.Substring(nomexml.Length - 5);

                            // From here on, nomexml holds the full path of a temporary copy in the
                            // user's temp folder. Path.GetTempPath returns a path ending in a
                            // separator, so a temp folder of C:\Temp\ gives
                            // C:\Temp\ABCDE12345.xml. This plain .xml path is built whether or not
                            // the invoice is signed.
                            nomexml = "";
                            try
                            {
                                nomexml = Path.GetTempPath() + listTesta[0].GetFieldValue("NOMEXML", false).ToString().Trim() + ".xml";
                                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Xml name : " + nomexml);
                                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - xml name : " + nomexml));
                            }
                            catch (Exception e1)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore reperimento nome xml : " + e1.Message);
                                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Errore reperimento nome xml : " + e1.Message));
                                if (nodeList.Count == 1)
                                {
                                    WinControl.DPErrorMessage("Errore imprevisto in generazione nome file XML: " + e1.Message + Environment.NewLine + "Fattura non ripristinata!", "Fattura Elettronica Pro");
                                    return;
                                }
                                notRestorable += 1;
                                continue;
                            }

                            // The stored XML bytes are read once. They are written either to the
                            // user-chosen folder or to the temporary path, depending on the branch
                            // below.
                            byte[] xmlBuffer = (byte[])listTesta[0].GetFieldValue("FILEXML", false);

                            // With no document number and no movement number there is nothing to
                            // link in OBVARIX. The file is only saved to a folder chosen by the user
                            // and OBVARIX is not called. ret starts at -1 and becomes 0 only after a
                            // successful write.
                            if (String.IsNullOrEmpty(numtedoc) && String.IsNullOrEmpty(nummovco))
                            {
                                // Viene eseguito il salvataggio del file xml
                                ret = -1;
                                // The folder dialog opens only when no folder has been chosen yet
                                // in this click. If the user cancels, dirToSave stays empty and
                                // ret stays -1, so the invoice later counts as not restored.
                                if (String.IsNullOrEmpty(dirToSave))
                                {
                                    try
                                    {
                                        if (xtraFolderBrowserDialog1.ShowDialog() == DialogResult.OK)
                                        {
                                            dirToSave = xtraFolderBrowserDialog1.SelectedPath;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                        // An exception from the dialog ends the whole handler even
                                        // with several invoices checked. Invoices already restored
                                        // in this click then get no summary message and no grid
                                        // refresh.
                                        WinControl.DPErrorMessage("Percorso salvataggio file non impostato.", "Fattura Elettronica Pro");
                                        return;
                                    }
                                }
                                else
                                {
                                    // Reached when a folder was already picked for an earlier
                                    // invoice in this click, so that same folder is reused without
                                    // asking again.
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Impostazione percorso scrittura file annullato dall'utente");
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - impostazione percorso scrittura file annullato dall'utente"));
                                }

                                // The copy is named NOMEXML plus ".xml" even for signed invoices.
                                // File.WriteAllBytes overwrites any existing file of that name in
                                // the folder.
                                if (!String.IsNullOrEmpty(dirToSave))
                                {
                                    try
                                    {
                                        File.WriteAllBytes(dirToSave + "\\" + listTesta[0].GetFieldValue("NOMEXML", false).ToString().Trim() + ".xml", xmlBuffer);
                                        // Setting ret to 0 sends this invoice on to the same
                                        // header update and log row as an invoice restored through
                                        // OBVARIX.
                                        ret = 0;
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Scrittura xml eseguita");
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - scrittura xml eseguito"));
                                    }
                                    catch (Exception e2)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Scrittura xml fallita : " + e2.Message);
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - scrittura xml fallita : " + e2.Message));
                                        if (nodeList.Count == 1)
                                        {
                                            WinControl.DPErrorMessage("Errore in scrittura su disco del file XML: " + e2.Message + Environment.NewLine + "Fattura non ripristinata!", "Fattura Elettronica Pro");
                                            return;
                                        }
                                        notRestorable += 1;
                                        continue;
                                    }
                                }
                                else
                                {
                                    // ret stays -1 here, so the ret check below counts the invoice
                                    // as not restored and makes no database change.
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Percorso scrittura file non impostato");
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - percorso scrittura file non impostato"));
                                }
                            }
                            else
                            {
                                // File.WriteAllBytes overwrites any earlier temporary copy with
                                // the same name, so a leftover file from a previous run does not
                                // block the write.
                                try
                                {
                                    // The temporary file must exist before the OBVARIX call, because
                                    // its path is passed in the FILE element.
                                    File.WriteAllBytes(nomexml, xmlBuffer);
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Scrittura xml eseguito");
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - scrittura xml eseguito"));
                                }
                                catch (Exception e3)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Scrittura xml fallita : " + e3.Message);
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - scrittura xml fallita : " + e3.Message));
                                    if (nodeList.Count == 1)
                                    {
                                        WinControl.DPErrorMessage("Errore in scrittura su disco del file XML: " + e3.Message + Environment.NewLine + "Fattura non ripristinata!", "Fattura Elettronica Pro");
                                        return;
                                    }
                                    notRestorable += 1;
                                    continue;
                                }

                                // Builds the XML parameter for OBVARIX. Only the file path is
                                // wrapped in CDATA, so characters such as & in the path do not
                                // break the markup; PROG, TNUM and NUM are inserted as plain text.
                                // For example, NOMEXML "ABCDE12345", TNUM "100" and NUM "7" give
                                // <PARAM><FILE><![CDATA[C:\Temp\ABCDE12345.xml]]></FILE><PROG>12345</PROG><TNUM>100</TNUM><NUM>7</NUM></PARAM>.
                                string param = "<PARAM>" +
                                                    "<FILE><![CDATA[" + nomexml + "]]></FILE>" +
                                                    "<PROG>" + estensione + "</PROG>" +
                                                    "<TNUM>" + numtedoc + "</TNUM>" +
                                                    "<NUM>" + nummovco + "</NUM>" +
                                                    "</PARAM>";

                                try // Collegamento con OBVARIX
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Prima di chiamare OBVARIX (FireEvent)");
                                    // Event 30 asks OBVARIX to restore the invoice. A return value
                                    // of 0 means success, and any other value leads to the
                                    // not-restored branch further down.
                                    ret = MainDll.CanFire.FireEvent(30, param, 0); // ripristinareFattura
                                    // The full parameter and the returned code are written to
                                    // DPSLogger only, not to the trace, so the log file is where a
                                    // non-zero OBVARIX reply can be found.
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "FireEvent 30 - param : " + param + " - ret : " + ret.ToString());
                                }
                                catch (Exception e0)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Collegamento a OBVARIX, rilevata eccezione: " + e0.Message);
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Collegamento a OBVARIX, rilevata eccezione: " + e0.Message));
                                    WinControl.DPErrorMessage("Collegamento a OBVARIX, rilevata eccezione: " + e0.Message + Environment.NewLine + "Operazione interrotta!", "Fattura Elettronica Pro");
                                    // An exception from OBVARIX stops the whole batch, including the
                                    // remaining invoices. Before returning it reports how many
                                    // were already restored and refreshes the grid only if at
                                    // least one was.
                                    if (toDo > 0)
                                    {
                                        if (toDo == 1)
                                            WinControl.DPMessage("E' stata ripristinata una sola fattura!", "Fattura Elettronica Pro");
                                        else
                                            WinControl.DPMessage("Sono state ripristinate " + toDo.ToString() + " fatture!", "Fattura Elettronica Pro");
                                        RefreshGrid();
                                    }
                                    return; // OBVARIX non ripristina
                                }
                            }

                            // Any exception escaping the database work below is caught here,
                            // logged and counted in notRestorable, and the loop goes on. That
                            // includes an exception thrown while starting the transaction.
                            try
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Dopo la chiamata a OBVARIX (FireEvent)");
                                // Reached with ret 0 either after a successful save in the no-link
                                // branch or after OBVARIX returned 0.
                                if (ret == 0)
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Aggiorno i dati del record testata (SetFieldvalue)");
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Aggiorno i dati del record testata (SetFieldvalue)"));
                                    // Sets the table name and connection on the loaded row object,
                                    // so its Update targets the header table on the same
                                    // connection that starts the transaction below.
                                    listTesta[0].TableName = dmodule.dbTableTestaXml.TableName;
                                    listTesta[0].dbConnection = dmodule.dbTableTestaXml.dbConnection;
                                    // Setting STATO to "N" is the change that reactivates the
                                    // invoice. It also takes the row out of the STATO = 'S' filter
                                    // used when loading headers above.
                                    listTesta[0].SetFieldValue("STATO", "N");

                                    // The header update and the log row insert share this
                                    // transaction. The header change is kept only if the log row
                                    // insert also succeeds; otherwise the transaction is rolled
                                    // back at the sqlError check.
                                    var transaction = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Transazione avviata");
                                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Transazione avviata"));
                                    // sqlError collects every failure in the block below: a
                                    // negative return from Update or Insert, or an exception
                                    // thrown by either. It alone decides between rollback and
                                    // commit.
                                    bool sqlError = false;
                                    try
                                    {
                                    // The WHERE clause uses idtesta from the loaded row, and a
                                    // negative return means failure. dmodule.lastSqlError is
                                    // logged as the reason.
                                    if (listTesta[0].Update("IDTESTATA = " + idtesta, transaction) < 0)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Update record testata fallita : " + dmodule.lastSqlError);
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Update record testata fallita : " + dmodule.lastSqlError));
                                        sqlError = true;
                                    }
                                    else
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Update record testata eseguito. Inserimento riga...");
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Update record testata eseguito. Inserimento riga..."));

                                        // The new row id comes from dmodule.GetNumber, called with
                                        // the same transaction, and is stored as IDRIGA in the log
                                        // row.
                                        double id = dmodule.GetNumber(1, transaction);
                                        // ClearAllFieldsValue first resets the dbTableRigheXml
                                        // field buffer, which is reused on every pass of the loop.
                                        // This stops any value from an earlier invoice's row being
                                        // carried into this one.
                                        dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                        dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", idtesta);
                                        dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", id);
                                        // Both status fields receive the status read before the
                                        // update, so the log row records the state the invoice was
                                        // reactivated from.
                                        dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", statodoc);
                                        dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", statodoc);
                                        // The operation code is the event number in two-digit hex,
                                        // so 30 becomes "1E", matching the OBVARIX event fired
                                        // above.
                                        dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.Ripristino).ToString("X2"));
                                        // DATA and ULT_AGG use the yyyyMMdd format and ORA uses
                                        // HH:mm:ss.fff, all taken from the local clock.
                                        // DateTime.Now is read separately for each field.
                                        dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                        dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                        dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                        dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                        dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                        dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                        dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Fattura ripristinata correttamente");
                                        dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", "OBVARIX");
                                        dmodule.dbTableRigheXml.SetFieldValue("UTENTE", "OBVARIX");
                                        dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                        // Insert writes the fields set above within the same
                                        // transaction. A negative result marks the error that
                                        // triggers the rollback.
                                        if (dmodule.dbTableRigheXml.Insert(transaction) < 0)
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Inserimento riga fallito : " + dmodule.lastSqlError);
                                            System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Inserimento riga fallito : " + dmodule.lastSqlError));
                                            sqlError = true;
                                        }
                                        else
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Inserimento riga eseguito");
                                            System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Inserimento riga eseguito"));
                                        }
                                    }
                                    }
                                    catch (Exception e6)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore update/insert data : " + e6.Message);
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Errore update/insert data : " + e6.Message));
                                        sqlError = true;
                                    }

                                    if (sqlError)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore update/insert data : esecuzione rollback");
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Errore update/insert data : esecuzione rollback"));
                                        dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref transaction);
                                        notRestorable += 1;
                                    }
                                    else
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Insert/update data : esecuzione commit");
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - insert/update data : esecuzione commit"));
                                        dmodule.dbTableTestaXml.dbConnection.DoCommit(ref transaction);
                                        toDo += 1;
                                        // With a hub configured, the file is removed from its OUT
                                        // folder after commit. The folder is the VARHUB path when
                                        // UseVARHUB is set, otherwise the generic hub path. The
                                        // name used is xmlFullName, so a signed invoice is looked
                                        // up with its .xml.p7m suffix. A failed deletion is only
                                        // logged, and the invoice still counts as restored.
                                        if (dmodule.ConfigData.UseHUB())
                                        {
                                            string hubFolder;
                                            if (dmodule.ConfigData.UseVARHUB)
                                                hubFolder = dmodule.ConfigData.VARHUBFePath;
                                            else
                                                hubFolder = dmodule.ConfigData.GenericHUBFePath;
                                            try
                                            {
                                                if (File.Exists(hubFolder + "\\" + xmlFullName))
                                                {
                                                    File.Delete(hubFolder + "\\" + xmlFullName);
                                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "File " + xmlFullName + " correttamente rimosso dalla cartella di OUT " + hubFolder);
                                                }
                                                else
                                                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "File " + xmlFullName + " non presente nella cartella di OUT " + hubFolder);
                                            }
                                            catch (Exception e4)
                                            {
                                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore cancellazione file " + xmlFullName + " dalla cartella di OUT: " + e4.Message);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Reached when ret is not 0: either OBVARIX returned a
                                    // non-zero code, or, without a link, no folder was chosen. The
                                    // invoice is counted and the temporary path is deleted.
                                    // File.Delete does not throw when the file is absent, which is
                                    // the case without a link because that branch never writes the
                                    // temporary path.
                                    notRestorable += 1;
                                    try
                                    {
                                        File.Delete(nomexml);
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Rimozione file xml : ok");
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - rimozione file xml : ok"));
                                    }
                                    catch (Exception e5)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore rimozione file xml : " + e5.Message);
                                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - errore rimozione file xml : " + e5.Message));
                                    }
                                }
                            }
                            catch (Exception e7)
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento database: " + e7.Message);
                                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Errore aggiornamento database: " + e7.Message));
                                notRestorable += 1;
                            }
                        }
                        else
                        {
                            // Shown for a non-null result with zero or several rows. The loop then
                            // continues with the next node.
                            FlyoutMessageBox.Show(MultipleInvoiceFound, WinCaption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                        }
                    }
                    else
                    {
                        // A null result shows InvoiceNotFound when exactly one invoice is checked;
                        // otherwise it is counted in notRestorable.
                        if (nodeList.Count == 1)
                        {
                            WinControl.DPErrorMessage(InvoiceNotFound, "Fattura Elettronica Pro");
                        }
                        else
                            notRestorable += 1;
                    }
                }

                // Any non-zero notRestorable is reported with its count, in the singular for
                // exactly one.
                if (notRestorable > 0)
                {
                    if (notRestorable == 1)
                        WinControl.DPMessage("Non è stato possibile ripristinare una fattura!", "Fattura Elettronica Pro");
                    else
                        WinControl.DPMessage("Non è stato possibile ripristinare " + notRestorable.ToString() + " fatture!", "Fattura Elettronica Pro");
                }
                else
                {
                    if (nodeList.Count > 1)
                        WinControl.DPMessage("Fatture ripristinate con successo!", "Fattura Elettronica Pro");
                    else
                        WinControl.DPMessage("Fattura ripristinata con successo!", "Fattura Elettronica Pro");
                }
                // RefreshGrid runs once, after the summary, whenever the loop finished without an
                // early return.
                RefreshGrid();
            }
            else
            {
                WinControl.DPErrorMessage(NoNodeSelected, "Fattura Elettronica Pro");
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Fine funzione");
            // Pairs with the Trace.Indent at the start of the handler.
            System.Diagnostics.Trace.Unindent();
            System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRiattiva - Fine funzione"));
        }

        /// <summary>
        /// Opens the single checked document in OBVARIX for revision. Exactly one node must be
        /// checked.
        /// </summary>
        private void btRevisioneDoc_ItemClick(object sender, ItemClickEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Inizio funzione");
            System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - Inizio funzione"));
            // Picks the tree list for the active tab. Unlike reactivation, the NSO orders tab is
            // accepted here; on any other tab the handler stops with NoNodeSelected.
            DevExpress.XtraTreeList.TreeList treelist = null;
            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                treelist = treeListFirmaFatt;
            }
            else if (tabControlMain.SelectedTabPage == xTabInviaFatt)
            {
                treelist = treeListInvioFE;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
            {
                treelist = treeListFattInvioPA;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabOrdNSO)
            {
                treelist = treeListOrdNSO;
            }
            else if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
            {
                treelist = treeListAutoFatture;
            }
            else
            {
                WinControl.DPErrorMessage(NoNodeSelected, "Fattura Elettronica Pro");
                return;
            }

            List<TreeListNode> nodeList = treelist.GetAllCheckedNodes();
            // Exactly one checked node is required. When the NSO tab is active, the error wording
            // switches from invoices to orders.
            if (nodeList.Count > 1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? "Selezionare un solo ordine NSO!" : "Selezionare un'unica fattura!");
                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - Selezionare un'unica fattura!"));
                WinControl.DPErrorMessage((tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? "Selezionare un solo ordine NSO!" : "Selezionare un'unica fattura!", "Fattura Elettronica Pro");
                return;
            }
            if (nodeList.Count == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? "Nessun ordine NSO selezionato. Impossibile procedere." : NoNodeSelected);
                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - " + NoNodeSelected));
                WinControl.DPErrorMessage((tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? "Nessun ordine NSO selezionato. Impossibile procedere." : NoNodeSelected, "Fattura Elettronica Pro");
                return;
            }

            // On the NSO tab the header is read from dbTableTestaNso, otherwise from
            // dbTableTestaXml; either way the id comes from the node's last column. There is no
            // STATO filter here, so any header with that id qualifies.
            List<DBTableObj> listTesta = (tabControlMain.SelectedTabPage == xtraTabOrdNSO) ? dmodule.dbTableTestaNso.Select("IDTESTATA = " + nodeList[0].GetValue(treelist.Columns.Count - 1).ToString().Trim(), true) :
                dmodule.dbTableTestaXml.Select("IDTESTATA = " + nodeList[0].GetValue(treelist.Columns.Count - 1).ToString().Trim(), true);
            string numtedoc = "";
            // A null result, or one with other than one row, ends with the could-not-load message
            // in the else branch.
            if (listTesta != null && listTesta.Count == 1)
            {
                numtedoc = listTesta[0].GetFieldValue("NUMTEDOC", false).ToString().Trim();
                // Without NUMTEDOC there is no link to a OBVARIX document, so revision is not
                // possible.
                if (String.IsNullOrEmpty(numtedoc))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Documento non revisionabile per assenza dell'informazione di collegamento!");
                    System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - Documento non revisionabile per assenza dell'informazione di collegamento!"));
                    WinControl.DPMessage("Documento non revisionabile per assenza dell'informazione di collegamento!", "Fattura Elettronica Pro");
                }
                else
                {
                    try // Collegamento con OBVARIX
                    {
                        // Event 20 receives the bare NUMTEDOC value as its parameter rather than
                        // an XML block, and its return value is not checked. Only an exception is
                        // reported to the user, and nothing is refreshed afterwards.
                        MainDll.CanFire.FireEvent(20, numtedoc, 0); // revisioneDoc
                        DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "FireEvent 20 - param : " + numtedoc);
                    }
                    catch (Exception e1)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Collegamento a OBVARIX, rilevata eccezione: " + e1.Message);
                        System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - Collegamento a OBVARIX, rilevata eccezione: " + e1.Message));
                        WinControl.DPErrorMessage("Collegamento a OBVARIX, rilevata eccezione: " + e1.Message, "Fattura Elettronica Pro");
                    }
                }
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile reperire i dati del documento, operazione interrotta!");
                System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - Impossibile reperire i dati del documento, operazione interrotta!"));
                WinControl.DPErrorMessage("Impossibile reperire i dati del documento, operazione interrotta!", "Fattura Elettronica Pro");
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Fine funzione");
            System.Diagnostics.Trace.WriteLine(String.Concat("[", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "] btRevisioneDoc - Fine funzione"));
        }
    }
}
