/*
 * Event handlers for a ribbon form that shows electronic invoices. One handler opens a detail
 * dialog for the single checked row of the active tab's tree list. Another toggles check-all when
 * the first column header is clicked. The rest react to the SMTP component: after a send or a send
 * error they work through every entry of the shared MailReport.mailList, update its flags and
 * counters, delete the attachments and call UpdateSendMailStatus for each invoice header. That
 * method rewrites one character of the header's STATOFAT and adds a history row to the rows table
 * in one transaction, using dmodule table objects whose field values are set before each Insert or
 * Update.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Linq;

using DevExpress.Spreadsheet;
using DevExpress.XtraEditors;
using DevExpress.XtraSpreadsheet;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Menu;
using DevExpress.XtraCharts;
using DevExpress.XtraPrintingLinks;
using DevExpress.XtraLayout.Customization;
using DevExpress.XtraTab;
using DevExpress.XtraBars;
using DevExpress.XtraPdfViewer;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraBars;
using DevExpress.XtraDialogs;
using DevExpress.Pdf;

using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

using AlmeDex.OBVARIX.Database;
using SolraLix;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm
    {
        /// <summary>
        /// Builds two SQL statements for the single checked invoice or notification and passes them
        /// to a modal detail dialog. The chain of tab checks below picks the tree list that belongs
        /// to the visible tab, and every other tab leaves activeTreeList null.
        /// </summary>
        void btInvoiceDatails_ItemClick(object sender, ItemClickEventArgs e)
        {
            TreeList activeTreeList = null;

            if (tabControlMain.SelectedTabPage == xTabFirmaFatt)
            {
                activeTreeList = treeListFirmaFatt;
            }
            else
            {
                if (tabControlMain.SelectedTabPage == xTabInviaFatt)
                {
                    activeTreeList = treeListInvioFE;
                }
                else
                {
                    if (tabControlMain.SelectedTabPage == xtraTabFattInviareB2G)
                    {
                        activeTreeList = treeListFattInvioPA;
                    }
                    else
                    {
                        if (tabControlMain.SelectedTabPage == xtraTabFattRicevute)
                        {
                            activeTreeList = treeListFattRicevute;
                        }
                        else
                        {
                            if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
                            {
                                activeTreeList = treeListNotifiche;
                            }
                            else
                            {
                                if (tabControlMain.SelectedTabPage == xtraTabAutoFatture)
                                {
                                    activeTreeList = treeListAutoFatture;
                                }
                            }
                        }
                    }
                }
            }

            TreeListNode selectedNode = null;
            // Exactly one checked row is required: none (or no list, as on the summary page) or
            // several stop here with a message.
            List<TreeListNode> selNodes = activeTreeList != null ? activeTreeList.GetAllCheckedNodes() : new List<TreeListNode>();
            if (selNodes.Count != 1)
            {
                if (selNodes.Count == 0)
                {
                    WinControl.DPErrorMessage(NoNodeSelected, WinCaption);
                    return;
                }
                else
                {
                    // non dovrebbe mai arrivare qua visto che posso selezionare una barra solo per volta
                    WinControl.DPErrorMessage("Selezione multipla delle fatture non abilitata.", WinCaption);
                    return;
                }
            }

            // From here on the single checked node is the only row used.
            selectedNode = selNodes[0];

            // idtestata ends up as the invoice header id, read either through the notes table or
            // straight from the row.
            string idtestata = "";
            if (tabControlMain.SelectedTabPage == xtraTabNotifiche)
            {
                // controllo se è stato elaborato
                bool processed = false;
                // A notification counts as handled only when column 8 holds non-null, non-empty
                // text, since only then can it be tied to an invoice.
                if (selectedNode.GetValue(8) != null && !string.IsNullOrEmpty(selectedNode.GetValue(8).ToString()))
                {
                    processed = true;
                }

                if (processed == false)
                {
                    WinControl.DPErrorMessage("La notifica selezionata non è stata ancora gestita. Impossibile identificare la fattura di cui è stata chiesta la visualizzazione dettaglio.", WinCaption);
                    return;
                }

                dmodule.dbTableNoteXml.ClearAllFieldsValue();
                System.Data.IDataReader rec = null;
                // The notification id sits in the tree list's last column and is used to look up
                // its IDTESTATA in the notes table. If the query returns non-zero or reads no row,
                // idtestata stays empty.
                if (dmodule.dbTableNoteXml.dbConnection.GetDataFromQuery("SELECT IDTESTATA FROM " + dmodule.dbTableNoteXml.TableName.ToUpper() + " WHERE IDNOTIF = " + selectedNode.GetValue(activeTreeList.Columns.Count - 1).ToString(), ref rec) == 0)
                {
                    if (rec.Read())
                    {
                        idtestata = rec["IDTESTATA"].ToString();
                    }
                }
            }
            else
            {
                // On the invoice tabs the last column holds the header id itself.
                idtestata = selectedNode.GetValue(activeTreeList.Columns.Count - 1).ToString();
            }

            // mySql reads header and row fields joined together, and mySql2 reads the notes. Each
            // non-autoincrement field gets a prefixed alias so that equal names in different
            // tables do not collide. For example, a STATOFAT field present in both header and rows
            // comes out as HEADER_STATOFAT and ROW_STATOFAT.
            string mySql = "SELECT ";
            string mySql2 = "SELECT ";
            for (int i = 0; i < dmodule.dbTableTestaXml.Fields.Count; i++)
            {
                if (dmodule.dbTableTestaXml.Fields[i].IsAutoIncrementable == false)
                {
                    mySql = mySql + dmodule.dbTableTestaXml.TableName.ToUpper() + "." + dmodule.dbTableTestaXml.Fields[i].Name + " AS HEADER_" + dmodule.dbTableTestaXml.Fields[i].Name + ", ";
                }
            }
            for (int i = 0; i < dmodule.dbTableRigheXml.Fields.Count; i++)
            {
                if (dmodule.dbTableRigheXml.Fields[i].IsAutoIncrementable == false)
                {
                    mySql = mySql + dmodule.dbTableRigheXml.TableName.ToUpper() + "." + dmodule.dbTableRigheXml.Fields[i].Name + " AS ROW_" + dmodule.dbTableRigheXml.Fields[i].Name + ", ";
                }
            }
            for (int i = 0; i < dmodule.dbTableNoteXml.Fields.Count; i++)
            {
                if (dmodule.dbTableNoteXml.Fields[i].IsAutoIncrementable == false)
                {
                    mySql2 = mySql2 + dmodule.dbTableNoteXml.TableName.ToUpper() + "." + dmodule.dbTableNoteXml.Fields[i].Name + " AS NOTE_" + dmodule.dbTableNoteXml.Fields[i].Name + ", ";
                }
            }

            // Substring removes the trailing ", " left by the last field before the FROM clause is
            // appended. The header and rows tables are listed with a comma and joined in the WHERE
            // clause.
            mySql = mySql.Substring(0, mySql.Length - 2) + " FROM " + dmodule.dbTableTestaXml.TableName.ToUpper() + ", " + dmodule.dbTableRigheXml.TableName.ToUpper() + " ";
            mySql2 = mySql2.Substring(0, mySql2.Length - 2) + " FROM " + dmodule.dbTableNoteXml.TableName.ToUpper() + " ";
            // The condition added next also joins rows to their header on IDTESTATA. It keeps rows
            // whose STATOFAT2 is set or whose IDCONSOST matches the header's, and orders them by
            // IDRIGA, then DATA, then ORA.
            mySql = mySql + " WHERE " + dmodule.dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA = " + idtestata + " ";
            mySql2 = mySql2 + " WHERE " + dmodule.dbTableNoteXml.TableName.ToUpper() + ".IDTESTATA = " + idtestata + " ";
            // IN CASO DI CESSIONE E/O LIQUIDAZIONE IL CONSOST E' IN TESTAXML MENTRE IL CAMPO STATOFAT2 x IL CONSEGNATORIO E' IN RIGHEXML
            mySql = mySql + " AND " + dmodule.dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA = " + dmodule.dbTableRigheXml.TableName.ToUpper() + ".IDTESTATA " +
                            " AND ((" + dmodule.dbTableRigheXml.TableName.ToUpper() + ".STATOFAT2 IS NOT NULL OR " + dmodule.dbTableRigheXml.TableName.ToUpper() + ".STATOFAT2 != '') " +
                            " OR (" + dmodule.dbTableTestaXml.TableName.ToUpper() + ".IDCONSOST = " + dmodule.dbTableRigheXml.TableName.ToUpper() + ".IDCONSOST " +
                            " AND " + dmodule.dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA = " + idtestata + ")) ORDER BY " + 
                            dmodule.dbTableRigheXml.TableName.ToUpper() + ".IDRIGA, " + dmodule.dbTableRigheXml.TableName.ToUpper() + ".DATA, " + dmodule.dbTableRigheXml.TableName.ToUpper() + ".ORA";

            // Both statements are written to the log and to Trace before the dialog opens.
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = " + mySql);
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql2 = " + mySql2);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btInvoiceDatails_ItemClick - sql = " + mySql);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btInvoiceDatails_ItemClick - sql2 = " + mySql2);

            // The dialog receives the data module, both statements and the current skin name. It
            // runs modally and is disposed as soon as it closes.
            InvoiceStatusDetailForm invoiceStatusDetailForm = new InvoiceStatusDetailForm(dmodule, mySql, mySql2, defaultLookAndFeel1.LookAndFeel.SkinName);
            invoiceStatusDetailForm.ShowDialog();
            invoiceStatusDetailForm.Dispose();
        }

        /// <summary>
        /// Toggles check state for the whole list when the mouse is released on a small box in the
        /// header of the first column. The box is 12 by 12 pixels, ends at the header's horizontal
        /// centre and is vertically centred. For bounds Left 0, Width 40, Top 0, Height 20, it
        /// spans x 8 to 20 and y 4 to 16.
        /// </summary>
        private void treeListFirmaFatt_MouseUp(object sender, MouseEventArgs e)
        {
            TreeList currTreeList = sender as TreeList;
            Point pt = new Point(e.X, e.Y);
            TreeListHitInfo hi = currTreeList.CalcHitInfo(pt);
            if ((hi.Column != null) && (hi.Column.AbsoluteIndex == 0) && (hi.InColumn))
            {
                DevExpress.XtraTreeList.ViewInfo.ColumnInfo cInfo = currTreeList.ViewInfo.ColumnsInfo[hi.Column];
                Rectangle rect = new Rectangle(cInfo.Bounds.Left + cInfo.Bounds.Width / 2 - 12,
                                               cInfo.Bounds.Top + cInfo.Bounds.Height / 2 - 6, 12, 12);
                if (rect.Contains(pt))
                {
                    // When IsAllSelected reports true every node is unchecked, otherwise every
                    // node is checked.
                    if (IsAllSelected(currTreeList))
                        currTreeList.UncheckAll();
                    else
                        currTreeList.CheckAll();
                }
            }
        }

        // inizializzazione sendmail tramite solralix
        private void smtpServer_OnError(object sender, SMTPServer.OnErrorEventArgs e)
        {
            // A connection failure only shows a message box; mail status and counters are left
            // untouched.
            WinControls.WinControl.DPErrorMessage("Connessione al server SMTP fallita : " + e.Message, "Fattura Elettronica Pro");
        }
        
        /// <summary>
        /// Runs after one mail has been sent. Every entry of MailReport.mailList gets a FepEml
        /// record, is flagged as sent, and then has its header status updated. The counter and
        /// attachment cleanup happen once per mail, not once per entry.
        /// </summary>
        private void smtpServer_OnSendComplete(object sender, SMTPServer.OnSendCompleteEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio funzione");
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Scrittura header mail su database");

            // idTest keeps the header id of the first entry so that later entries can point at it
            // through RIFIDTEST.
            int idTest = -1;

            for (int i = 0; i < MailReport.mailList.Count; i++)
            {
                if (i == 0)
                {
                    idTest = MailReport.mailList[i].GetValueAsInt(0);
                    // primo record dell'email, gli altri si appoggiano a questo
                    dmodule.dbTableFepEml.SetFieldValue("RIFIDTEST", -1);
                }
                else
                {
                    dmodule.dbTableFepEml.SetFieldValue("RIFIDTEST", idTest);
                }

                // A copy is kept only when SaveMailCopy is on. SaveMailAs 0 writes the eml file to
                // SaveMailPath, 1 stores its bytes in EMLFILE, and any other value stores no copy.
                if (dmodule.ConfigData.SaveMailCopy == true)
                {
                    if (dmodule.ConfigData.SaveMailAs == 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Scrittura file eml su disco");

                        try
                        {
                            // A missing folder or a failed write is only logged, and the record is
                            // still inserted below.
                            if (Directory.Exists(dmodule.ConfigData.SaveMailPath) == true)
                            {
                                // scrittura file eml su disco
                                File.WriteAllBytes(dmodule.ConfigData.SaveMailPath + "\\" + e.FileName, e.EmlFile);
                                // EMLNAME is set only after the file write has returned without an
                                // exception.
                                dmodule.dbTableFepEml.SetFieldValue("EMLNAME", e.FileName);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Salvato file = " + dmodule.ConfigData.SaveMailPath + "\\" + e.FileName);
                            }
                            else
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Percorso salvataggio eml inestente! (" + dmodule.ConfigData.SaveMailPath + ")");
                            }
                        }
                        catch (Exception ex)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Salvataggio file email su disco fallito : " + ex.Message);
                        }
                    }
                    else
                    {
                        if (dmodule.ConfigData.SaveMailAs == 1)
                        {
                            dmodule.dbTableFepEml.SetFieldValue("EMLFILE", e.EmlFile);
                            dmodule.dbTableFepEml.SetFieldValue("EMLNAME", e.FileName);
                        }
                    }
                }
                
                // Columns 0 and 1 of an entry give the header and row ids. IDMSG comes from index
                // 6 of the mail's extra data, so every entry of this mail shares it. The receipt
                // fields start empty.
                dmodule.dbTableFepEml.SetFieldValue("IDTESTATA", MailReport.mailList[i].GetValueAsInt(0));
                dmodule.dbTableFepEml.SetFieldValue("IDRIGA", MailReport.mailList[i].GetValueAsInt(1));
                dmodule.dbTableFepEml.SetFieldValue("IDMSG", e.mailExtraData.GetValueAsString(6));
                dmodule.dbTableFepEml.SetFieldValue("RICEVUTA", "");
                dmodule.dbTableFepEml.SetFieldValue("DTRICEV", "");
                dmodule.dbTableFepEml.SetFieldValue("NOTERIC", "");

                // Insert returning 0 means success. A failure is logged with lastSqlError and the
                // loop moves on to the next entry.
                if (dmodule.dbTableFepEml.Insert(null) == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Insert into FepEmail eseguito correttamente");
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Insert into FepEmail fallito = " + dmodule.lastSqlError);
                }
            }

            // aggiorno stato invio email su report
            for (int i = 0; i < MailReport.mailList.Count; i++)
            {
                // Column 4 of each entry is its sent flag in the report.
                MailReport.mailList[i].SetValue(4, true);
            }

            // SendedMail grows by one per mail, however many invoices the mail carried.
            MailReport.SendedMail++;
            DeleteAttachFile();

            for (int i = 0; i < MailReport.mailList.Count; i++)
            {
                // Column 0 is passed as the header id and column 7 as the zip file name. The error
                // message is empty because the send succeeded.
                UpdateSendMailStatus(MailReport.mailList[i].GetValueAsString(0), true, "", MailReport.mailList[i].GetValueAsString(7));
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Fine funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] OnSendComplete - Fine funzione");
        }

        /// <summary>
        /// Runs when a mail could not be sent. Every entry of MailReport.mailList is flagged false,
        /// SendMailError grows by one, the attachments are deleted, and each header is marked as
        /// failed.
        /// </summary>
        private void smtpServer_OnSendError(object sender, SMTPServer.OnSendErrorEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio funzione");
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "MailReport.mailList.Count = " + MailReport.mailList.Count.ToString());

            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] smtpServer_OnSendError - Inizio funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] smtpServer_OnSendError - MailReport.mailList.Count = " + MailReport.mailList.Count.ToString());

            for (int i = 0; i < MailReport.mailList.Count; i++)
            {
                MailReport.mailList[i].SetValue(4, false);
            }
            
            MailReport.SendMailError++;
            DeleteAttachFile();

            for (int i = 0; i < MailReport.mailList.Count; i++)
            {
                // Column 5 of each entry supplies the error text stored in the annotation. No zip
                // name is passed, so UpdateSendMailStatus stores a single space in NOMEZIP.
                UpdateSendMailStatus(MailReport.mailList[i].GetValueAsString(0), false, MailReport.mailList[i].GetValueAsString(5));
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Fine funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] smtpServer_OnSendError - Fine funzione");
        }

        /// <summary>
        /// Records the outcome of a delivery for one header. It changes STATOFAT in TESTAXML and
        /// inserts a history row in the rows table, both in one transaction, and returns 0 after
        /// commit or -1 after rollback. When trans1 is given the work runs in that transaction, and
        /// the commit or rollback below is still done here.
        /// </summary>
        private int UpdateSendMailStatus(string idtestata, bool inviata = false, string errorMsg = null, string zipfilename = "", IDbTransaction trans1 = null)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - Inizio funzione");

            string oldstato = "";
            string newstato = "";

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql = SELECT FROM TESTAXML WHERE IDTESTATA = " + idtestata);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - sql = SELECT FROM TESTAXML WHERE IDTESTATA = " + idtestata);

            // The current status is read inside the caller's transaction when one is given.
            CDataCursor dc = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + idtestata, null, false, trans1);
            if (dc.Eof == false)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Record trovato");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - record trovato");
                // Only the sixth character of STATOFAT changes: 4 after a successful delivery, 8
                // after a failure. For "ABCDEFGH", Substring(0, 5) gives "ABCDE", Substring(6, 8 -
                // 6) gives "GH", and the result is "ABCDE4GH". This requires STATOFAT to have at
                // least six characters.
                oldstato = dc.GetCurrentItem().GetFieldValue("STATOFAT", false).ToString();
                if (inviata == true)
                {
                    newstato = oldstato.Substring(0, 5) + "4" + oldstato.Substring(6, oldstato.Length - 5 - 1);
                }
                else
                {
                    newstato = oldstato.Substring(0, 5) + "8" + oldstato.Substring(6, oldstato.Length - 5 - 1);
                }

                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Statofat = " + oldstato + " / nuovo statofat = " + newstato);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - statofat = " + oldstato + " / nuovo statofat = " + newstato);
            }
            else
            {
                // When no header is found, oldstato and newstato both stay empty and the update
                // below still runs with an empty STATOFAT.
                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Record NON trovato");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - record NON trovato");
            }

            // The header table gets only its new STATOFAT. UTENTE and ULT_AGG are set on the rows
            // table here and set again before the insert.
            dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", newstato);
            dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
            dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

            int retvalue = 0;
            // Without a caller transaction a new one is started on the header table's connection,
            // and that connection also commits or rolls it back.
            IDbTransaction trans = trans1 == null ? dmodule.dbTableTestaXml.dbConnection.StartTransaction() : trans1;
            try
            {
                // The history row is inserted only when the header update returns 0.
                if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + idtestata, trans) == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Aggiornato statofat in TESTAXML per idtestata = " + idtestata);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - aggiornato statofat in TESTAXML per idtestata = " + idtestata);

                    // The new row's IDRIGA comes from dmodule.GetNumber(1, trans), called inside
                    // the same transaction.
                    double idriga = dmodule.GetNumber(1, trans);
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inserimento riga = " + idriga.ToString());
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - inserimento riga = " + idriga.ToString());

                    dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", idtestata);
                    dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", idriga);
                    // The history row keeps the status before and after the change, so both values
                    // can be seen in the detail view.
                    dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", oldstato);
                    dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", newstato);
                    // The operation code follows the hub settings: VARHUB first, then the generic
                    // hub, otherwise PEC. The enum value is written as two uppercase hex digits,
                    // for example 10 becomes "0A".
                    if (dmodule.ConfigData.UseVARHUB == true)
                    {
                        dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.InvioVarHub).ToString("X2"));
                    }
                    else
                    {
                        if (dmodule.ConfigData.UseGenericHUB == true)
                        {
                            dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.InvioGenericHub).ToString("X2"));
                        }
                        else
                        {
                            dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.InvioPEC).ToString("X2"));
                        }
                    }
                    dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                    dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                    dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                    dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                    // Only the zip name without folder or extension is stored, so "C:\out\abc.zip"
                    // becomes "abc". A null or empty name gives an empty nzip and a single space
                    // is stored.
                    string nzip = Path.GetFileNameWithoutExtension(zipfilename);
                    if (string.IsNullOrEmpty(nzip))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "zipfilename = '" + zipfilename + "' - nzip = '");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - zipfilename = '" + zipfilename + "' - nzip = ''");
                        dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "zipfilename = '" + zipfilename + "' - nzip = '" + nzip + "'");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - zipfilename = '" + zipfilename + "' - nzip = '" + nzip + "'");
                        dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", nzip);
                    }
                    // FILEXML receives a one-byte zero array rather than any file content.
                    dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);

                    // The annotation text follows the same hub precedence as OPERAZIONE, and on
                    // failure errorMsg is appended to it.
                    if (dmodule.ConfigData.UseVARHUB == true)
                    {
                        if (inviata == true)
                        {
                            dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Consegnata a Var Hub, in attesa spedizione");
                        }
                        else
                        {
                            dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Errore consegna a Var Hub : " + errorMsg);
                        }
                    }
                    else
                    {
                        if (dmodule.ConfigData.UseGenericHUB == true)
                        {
                            if (inviata == true)
                            {
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Consegnata a Hub correttamente");
                            }
                            else
                            {
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Errore consegna a Hub : " + errorMsg);
                            }
                        }
                        else
                        {
                            if (inviata == true)
                            {
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Invio tramite email eseguito correttamente");
                            }
                            else
                            {
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Errore invio email : " + errorMsg);
                            }
                        }
                    }
                    dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                    dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                    dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                    // A successful insert commits the header update and the history row together,
                    // and a failed insert rolls both back.
                    if (dmodule.dbTableRigheXml.Insert(trans) == 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inserimento/aggiornamento dati eseguito correttamente");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - inserimento/aggiornamento dati eseguito correttamente");
                        dmodule.dbTableTestaXml.dbConnection.DoCommit(ref trans);
                        retvalue = 0;
                    }
                    else
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore inserimento/aggiornamento dati = " + dmodule.lastSqlError);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - errore inserimento/aggiornamento dati = " + dmodule.lastSqlError);
                        dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                        retvalue = -1;
                    }
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore inserimento/aggiornamento dati = " + dmodule.lastSqlError);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - errore inserimento/aggiornamento dati = " + dmodule.lastSqlError);
                    dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                    retvalue = -1;
                }
            }
            catch (Exception ex)
            {
                // Any exception from the block is logged, rolled back and turned into -1 instead
                // of being rethrown.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore inserimento/aggiornamento dati = " + dmodule.lastSqlError + "(" + ex.Message + ")");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - errore inserimento/aggiornamento dati = " + dmodule.lastSqlError + "(" + ex.Message + ")");
                dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref trans);
                retvalue = -1;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Fine funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyyu HH:mm:ss.fff") + "] UpdateSendMailStatus - Fine funzione");
            return retvalue;
        }
    }
}
