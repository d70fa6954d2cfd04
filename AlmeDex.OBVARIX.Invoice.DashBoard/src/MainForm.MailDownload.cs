/*
 * Loads electronic invoices, notifications and Var Hub outcomes from work folders, and handles
 * each message raised by the IMAP invoice-mailbox download. InsertDataFromDir checks three folders
 * in a fixed order and hands each existing one to _insertDataFromDir with a kind string.
 * imapServer_OnDownloadMessage splits messages on the X-Ricevuta header. Receipt messages update
 * the email record found by the original Message-ID; receipt types other than acceptance, handling
 * or delivery also mark the invoice as failed and write a history row in one transaction. Other
 * messages have their attachments matched by name and passed to ImapGestioneEmail. The
 * continueDelMessage and keepMessage flags then decide whether the message is marked seen, and
 * possibly deleted, at onExit timing.
 */
#region IMPORT
using System;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Net.Security;
using System.Data;

using DevExpress.XtraEditors;
using DevExpress.Pdf;
using DevExpress.XtraPdfViewer;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraPrinting;
using DevExpress.XtraCharts.Designer;
using DevExpress.Spreadsheet;

using CsvHelper;
using MailKit.Net.Imap;
using MailKit.Net.Pop3;
using MailKit.Search;
using MailKit;
using MailKit.Security;
using MimeKit;
using MimeKit.Text;
using Ionic.Zip;


using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
#endregion IMPORT

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainForm : RibbonForm
    {
        // Inserimento di fatture, notifiche ed esiti Var Hub da cartelle
        private void InsertDataFromDir(string pathFR, string pathNotif, string pathEsitoVarHub, string restore_path = "")
        {
            // Each of the three folders is optional: a path that does not exist is skipped with no
            // error, so any subset can be loaded. Every step is traced both to DPSLogger and to
            // Trace.
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Start function");

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "pathFR = " + pathFR);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - Start");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - pathFR = " + pathFR);
            if (Directory.Exists(pathFR))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inserimento fatture");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - Inserimento fatture");
                // Invoices and notifications both receive the caller's restore_path unchanged.
                _insertDataFromDir(pathFR, "fattura", restore_path);
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "pathNotif = " + pathNotif);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - pathNotif = " + pathNotif);
            if (Directory.Exists(pathNotif))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inserimento notifiche");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - Inserimento notifiche");
                _insertDataFromDir(pathNotif, "notifica", restore_path);
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "pathEsitoVarHub = " + pathEsitoVarHub);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - pathEsitoVarHub = " + pathEsitoVarHub);
            if (Directory.Exists(pathEsitoVarHub))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inserimento esiti Var Hub");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - Inserimento esiti Var Hub");
                // Var Hub outcomes ignore restore_path and always use VARHUBSelfNotifPath from the
                // configuration.
                _insertDataFromDir(pathEsitoVarHub, "esito_varhub", MainDllUtl.dataModule.ConfigData.VARHUBSelfNotifPath);
            }


            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "End function");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InsertDataFromDir - End");
        }
        //  EVENTI DOWNLOAD MESSAGE
        void imapServer_OnDownloadMessage(object sender, SolraLix.IMAPServer.OnDownlMessageEventArgs e)
        {
            // Both flags feed the final marking step. continueDelMessage holds the verdict for the
            // current receipt or body part, and ImapGestioneEmail may clear it through its ref
            // parameter.
            bool continueDelMessage = true;       //  Controlla se procedere con la cancellazione del messaggio
            // keepMessage only ever goes from false to true. It remembers that an earlier body
            // part cleared continueDelMessage, because the loop resets that flag for each new
            // part.
            bool keepMessage = false;
            // Counted for every message raised, receipt or not, before anything is checked.
            imapServer.ImapDownlResults.MailDownlOk++;

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Download msg : " + e.mailMessage.eMailMsg.Subject + " del " + e.mailMessage.eMailMsg.Date.ToString("dd-MM-yyyy HH:mm"));
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] imapServer_OnDownloadMessage - Download msg : " + e.mailMessage.eMailMsg.Subject + " del " + e.mailMessage.eMailMsg.Date.ToString("dd-MM-yyyy HH:mm"));

            // The header indexer yields null when the header is absent, so only messages carrying
            // X-Ricevuta take the receipt path.
            if (e.mailMessage.eMailMsg.Headers["X-Ricevuta"]  != null) //se vero è una e-mail di stato
            {
                continueDelMessage = false; // non cancelliamo le email di stato 
                string IDTESTATA = "";
                string strTipoRicevuta = "";
                string strDataRicevuta = "";
                string strIDOriginale = "";
                string NoteRicever = "";
                // Each read has its own try, so a failure leaves that one value as an empty string
                // and the later reads still run.
                try
                {
                    strTipoRicevuta = e.mailMessage.eMailMsg.Headers["X-Ricevuta"].ToString().Trim();
                }
                catch
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura tipoRicevuta");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] imapServer_OnDownloadMessage - errore lettura tipoRicevuta");
                }
                try
                {
                    // Stored as eight digits, year then month then day, in the DTRICEV field.
                    strDataRicevuta = e.mailMessage.eMailMsg.Date.ToString("yyyyMMdd");
                }
                catch
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura dataRicevuta");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] imapServer_OnDownloadMessage - errore lettura dataRicevuta");
                }
                try
                {
                    // A missing X-Riferimento-Message-ID header throws here, so strIDOriginale
                    // stays empty and the lookup below searches for an empty IDMSG.
                    strIDOriginale = e.mailMessage.eMailMsg.Headers["X-Riferimento-Message-ID"].ToString().Trim();
                }
                catch
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura IDMsgOriginale");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] imapServer_OnDownloadMessage - errore lettura IDMsgOriginale");
                }
                try
                {
                    NoteRicever = e.mailMessage.eMailMsg.TextBody;
                }
                catch
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura NoteRicevuta");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] imapServer_OnDownloadMessage - errore lettura NoteRicevuta");
                }

                // This overwrites the false set above. The receipt message becomes eligible for
                // marking and deletion only when its plain-text body mentions pec.fatturapa.it. A
                // message with no plain-text part is treated as not mentioning it.
                continueDelMessage = (e.mailMessage.eMailMsg.GetTextBody(TextFormat.Plain) ?? "").ToLower().Contains("pec.fatturapa.it");
                

                // Two lookups are made: the header value as it is, and the same value with its
                // first and last characters removed, so a stored IDMSG matches whether or not it
                // kept its enclosing brackets. A value shorter than two characters, such as the
                // empty value left when the header read fails, is used as it is for both lookups.
                CDataCursor cursor = dmodule.dbTableFepEml.Select2("IDMSG = '" + strIDOriginale.Replace("'", "''") + "' OR IDMSG = '" + (strIDOriginale.Length >= 2 ? strIDOriginale.Substring(1, strIDOriginale.Length - 2) : strIDOriginale).Replace("'", "''") + "'", null, false);
                // Only the first row returned is used, even if both lookup forms match different
                // rows.
                if (!cursor.Eof)
                {
                    IDTESTATA = cursor.GetCurrentItem().GetFieldValue("IDTESTATA", false).ToString();
                }
                // With no matching email record, IDTESTATA stays empty and the receipt changes
                // nothing in the database.
                if (!string.IsNullOrEmpty(IDTESTATA))
                {
                    dmodule.dbTableFepEml.SetFieldValue("RICEVUTA", strTipoRicevuta);
                    dmodule.dbTableFepEml.SetFieldValue("DTRICEV", strDataRicevuta);
                    dmodule.dbTableFepEml.SetFieldValue("NOTERIC", NoteRicever);
                    // The filter uses the IDMSG stored in the matched row rather than the header
                    // value, so the row is updated in whichever form matched. A non-zero return is
                    // a failure, which is only logged, and processing goes on.
                    if (dmodule.dbTableFepEml.Update("IDMSG = '" + cursor.GetCurrentItem().GetFieldValue("IDMSG", false).ToString().Replace("'", "''") + "'") != 0)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore update tablefepeml");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] imapServer_OnDownloadMessage - Errore update tablefepeml");
                    }
                    // An acceptance, handling or delivery receipt only updates the email record.
                    // Every other receipt type is recorded as a failed delivery on the invoice.
                    if (!new[] { "accettazione", "presa-in-carico", "avvenuta-consegna" }.Contains(strTipoRicevuta.ToLower()))
                    {
                        dmodule.dbTableTestaXml.ClearAllFieldsValue();
                        CDataCursor cursorStatoFat = dmodule.dbTableTestaXml.Select2("IDTESTATA = " + IDTESTATA, null, false);
                        // When no invoice head row exists, the old status defaults to eight zero
                        // characters.
                        string oldStatoFATTEST = !cursorStatoFat.Eof ? cursorStatoFat.GetCurrentItem().GetFieldValue("STATOFAT", false).ToString().Trim() : "00000000";
                        // The new status is derived from the old one by setting InvioEsitoFallito
                        // at the InCounter position, leaving the rest of the status string as it
                        // was.
                        string StatoFat2 = AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus.SetStatus(oldStatoFATTEST, InvoiceStatus.ValoreStato.InvioEsitoFallito, InvoiceStatus.StatoFatturaIndex.InCounter);
                        // One transaction covers the TESTAXML status update and the RIGHEXML
                        // history insert, so both are committed or both rolled back.
                        IDbTransaction transaction = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                        try
                        {
                            // Cleared again after the select so the update carries just the three
                            // fields set next.
                            dmodule.dbTableTestaXml.ClearAllFieldsValue();
                            dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", StatoFat2);
                            dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                            //aggiornamento statofatt
                            if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + IDTESTATA, transaction) == 0)
                            {
                                //aggiornamento storico
                                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", IDTESTATA);
                                // The new row number is taken inside the same transaction as the
                                // two writes.
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, transaction));
                                // The history row keeps both the status before and the status
                                // after the change.
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", oldStatoFATTEST);
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", StatoFat2);
                                // The operation code is stored as two uppercase hex digits of the
                                // enum value; a value of 10 gives "0A".
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)AlmeDex.OBVARIX.DashBoard.Common.Utility.enumOperazioniInvoices.InvioFallito).ToString("X2"));
                                dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                // The row carries no XML or zip content, so the file and name
                                // fields get fixed minimal values.
                                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Invio email fallito (" + strTipoRicevuta + ").");
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                if (dmodule.dbTableRigheXml.Insert(transaction) == 0)
                                {
                                    // Commit happens only after both writes returned 0. The
                                    // failure is then added to XmlReadError with the message Uid,
                                    // receipt type, subject, date and body text.
                                    dmodule.dbTableTestaXml.dbConnection.DoCommit(ref transaction);
                                    imapServer.ImapDownlResults.XmlReadError.Add(new SolraLix.CXmlError(e.Uid, strTipoRicevuta, e.mailMessage.eMailMsg.Subject, e.mailMessage.eMailMsg.Date.ToString("dd/MM/yyyy HH:mm:ss"), false, NoteRicever, -1));
                                }
                                else
                                {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore inserimento RIGHEXML : " + dmodule.lastSqlError);
                                    dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref transaction);
                                }
                            }
                            else
                            {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento TESTAXML : " + dmodule.lastSqlError);
                                dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref transaction);
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any exception in either write rolls back the whole transaction, and
                            // the error is only logged.
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento dati : " + ex.Message);
                            dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref transaction);
                        }
                    }
                }
            }
            else
            {
                // Holds the current part's name and is overwritten for each part that supplies
                // one.
                string allnames = "";
                foreach (MimeEntity attach in e.mailMessage.eMailMsg.BodyParts)
                {
                    // Each body part resets the flag to true. A part that cleared it keeps the
                    // message from marking and deletion.
                    keepMessage = keepMessage || !continueDelMessage;
                    continueDelMessage = true;      //  Riabilito la cancellazione per ogni allegato
                    // A name in the Content-Type header takes precedence over a MimePart file
                    // name.
                    if (!string.IsNullOrEmpty(attach.ContentType.Name))
                    {
                        allnames = attach.ContentType.Name;
                    }
                    else
                    {
                        // Only a MimePart can supply a file name here. Any other part without a
                        // content-type name is skipped.
                        if (attach is MimePart && !string.IsNullOrEmpty(((MimePart)attach).FileName))
                        {
                            allnames = ((MimePart)attach).FileName; 
                        }
                        else
                            continue; // non è un testo e non è un file, non può essere la fattura
                            
                    }
                    if (!string.IsNullOrEmpty(allnames))
                    {
                        //  Se l'allegato è una  NOTIFICA una FATTURA lo processa
                        if (Utility.regex_fattura.Match(allnames).Success || Utility.regex_fatturaP7M.Match(allnames).Success || Utility.regex_fattura2P7M.Match(allnames).Success || Utility.regex_notifica.Match(allnames).Success || Utility.regex_notifica2.Match(allnames).Success || Utility.regex_notif_cf.Match(allnames).Success || Utility.regex_fatt_cf.Match(allnames).Success || Utility.regex_fatt_cfP7M.Match(allnames).Success || Utility.regex_fatt_cf2.Match(allnames).Success || Utility.regex_fatt_cf2P7M.Match(allnames).Success || Utility.regex_notif_cf2.Match(allnames).Success)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Lettura email " + e.mailMessage.eMailMsg.Subject);
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] RiceviEmail - lettura email " + e.mailMessage.eMailMsg.Subject);
                            // The part is cast to MimePart for the handler, which can clear
                            // continueDelMessage and so keep the message on the server.
                            ImapGestioneEmail(e, (MimePart)attach, ref continueDelMessage);
                        }                        
                        else if (attach.ContentType.Name != null && attach.ContentType.Name.ToLower().Equals("postacert.eml"))
                        {
                            // A part named postacert.eml is read as an embedded message, and its
                            // attachments are passed on without checking their names against the
                            // patterns.
                            foreach (var item in ((MessagePart)attach).Message.Attachments)
                            {
                                // Only MimePart attachments are processed. A nested message
                                // part is skipped.
                                if (!(item is MimePart))
                                    continue;
                                MimePart att = (MimePart)item;
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Lettura email " + e.mailMessage.eMailMsg.Subject);
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] RiceviEmail - lettura email " + e.mailMessage.eMailMsg.Subject);
                                // All attachments of the embedded message share the same
                                // continueDelMessage flag through the ref parameter.
                                ImapGestioneEmail(e, att, ref continueDelMessage);
                            }
                        }
                    }
                }

            }

            //  Marca il messaggio come letto ed eventualmente lo cancella dal server
            if (imapServer.MarkingOperation == TimingMarkingOperation.onExit && continueDelMessage && !keepMessage)
            {
                // Marking is done here only at onExit timing. For a receipt, keepMessage is still
                // false, so only the fatturapa check decides. For other messages, the last part's
                // flag is checked directly and earlier parts through keepMessage. With three parts
                // where the second clears the flag, the third iteration sets keepMessage, and the
                // message is left unmarked.
                imapServer.ifolder.AddFlags(e.Uid, MessageFlags.Seen, true);
                if (imapServer.DeleteMsgFromServer)
                {
                    // Deletion is only a flag added after Seen, and only when DeleteMsgFromServer
                    // is enabled.
                    imapServer.ifolder.AddFlags(e.Uid, MessageFlags.Deleted, true);
                }
            }

        }

        /// <summary>
        /// The end of the invoice mailbox's download: stores the invoices and notifications it left in the work
        /// folders and shows the report, as the NSO mailbox's does (StoreMailDownload).
        /// </summary>
        void imapServer_OnDownloadComplete(object sender, SolraLix.IMAPServer.OnDownloadCompleteEventArgs e)
        {
            // All the work is delegated to StoreMailDownload with this mailbox's report title.
            StoreMailDownload(imapServer, e, "Fattura Elettronica Pro - Report ricezione email");
        }
    }
}
