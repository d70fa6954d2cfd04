/*
 * Signs the invoices checked in the signing tree, one at a time, and records each outcome in the
 * database. For each checked node it loads the stored invoice header, writes the XML to a
 * temporary file and calls signTools to sign it. It then updates the header and, on success, the
 * signed bytes in the first detail row, and appends an audit row, all inside one transaction per
 * invoice. Outcomes are collected into an HTML report shown in a modal dialog before the grid is
 * refreshed. Two mail helpers send MailAttachName through the shared mailMessage and smtpServer,
 * and delete that same file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Linq;
using System.Windows.Forms;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraLayout;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;
using SolraLix;
using static SolraLix.MailExtraData;
using static AlmeDex.OBVARIX.DashBoard.Common.InvoiceStatus;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
   public partial class MainForm
   {
      /// <summary>
      /// Click handler for the sign button. Each invoice gets its own transaction, so a database
      /// failure on one invoice rolls back only that invoice and the loop continues with the next
      /// checked node.
      /// </summary>
      private void barButtonFirma_ItemClick(object sender, ItemClickEventArgs e)
      {
         // Buffer passed by ref to SignFileZapCard and reused across iterations; after a
         // successful call it is the value written into FILEXML of the first detail row.
         byte[]             sptr      = new byte[0];
         string             newstatus;
         string             oldstatus;
         string             numfat2   = "";
         string             dataora   = "";
         string             nomexml   = "";
         // Read from the header row's IDN field for each invoice.
         int                iduid     = 0;
         // Signing return code: 0 means success, -2 flags the signature step as an error in the
         // status, and any other value leaves the status as it was.
         int                retsign   = 0;

         // With nothing checked, the else branch only shows the NoNodeSelected message and no
         // signing or database work happens.
         if (treeListFirmaFatt.GetAllCheckedNodes().Count > 0)
         {
            string tempfatt = "";
            bool retval = true;
            List<DBTableObj> dblfatt;
            // The signing helper is created on first use and kept in the field, so later clicks
            // reuse the same instance and its lastError.
            if (signTools == null)
               signTools = new CSignTools(null);
            CSignOutCome tmpcome;
            // One outcome per processed node, used only to build the report table after the loop.
            List<CSignOutCome> signText = new List<CSignOutCome>();
            // signs counts invoices signed and saved; errsign counts signing failures plus signed
            // invoices whose database update then failed.
            int signs = 0;
            int errsign = 0;
            Cursor = Cursors.WaitCursor;
            IDbTransaction dbTransazione;
            foreach (TreeListNode item in treeListFirmaFatt.GetAllCheckedNodes())
            {
               tmpcome = new CSignOutCome();
               // The last tree column holds the header key, and its trimmed text is concatenated
               // into the IDTESTATA filter.
               dblfatt = dmodule.dbTableTestaXml.Select("IDTESTATA = " + item.GetValue(treeListFirmaFatt.Columns.Count - 1).ToString().Trim());
               if (dblfatt != null)
               {
                  // Exactly one matching header is required; zero or several rows go to the else
                  // branch and are reported without signing.
                  if (dblfatt.Count == 1)
                  {
                     // FILEXML is cast directly to a byte array, so the column must hold binary
                     // content.
                     byte[] filexmlb = (byte[])dblfatt[0].GetFieldValue("FILEXML");
                     nomexml = dblfatt[0].GetFieldValue("NOMEXML").ToString();
                     oldstatus = dblfatt[0].GetFieldValue("STATOFAT").ToString();
                     iduid = Convert.ToInt32(dblfatt[0].GetFieldValue("IDN").ToString());
                     numfat2 = dblfatt[0].GetFieldValue("IDTESTATA").ToString();
                     dataora = item.GetValue(treeListFirmaFatt.Columns["Numero"].AbsoluteIndex).ToString().Trim() + " " + Properties.Resources.ResourceManager.GetString("InvoiceOfDate",cul).Replace(@"\r\n","\r\n") + " " + item.GetValue(treeListFirmaFatt.Columns["Data"].AbsoluteIndex).ToString();
                     // A temp name from GetTempFileName with the .tmp extension turned into .xml
                     // gives the signer a file with an XML extension.
                     tempfatt = Path.GetTempFileName().Replace(".tmp", ".xml");
                     tmpcome.Numfat = item.GetValue(treeListFirmaFatt.Columns["Numero"].AbsoluteIndex).ToString().Trim();
                     tmpcome.DataFat = item.GetValue(treeListFirmaFatt.Columns["Data"].AbsoluteIndex).ToString();
                     try
                     {
                        // On a write failure retval turns false and the invoice is skipped before
                        // any signing or database work.
                        File.WriteAllBytes(tempfatt, filexmlb);
                        retval = true;
                     }
                     catch (Exception geterr)
                     {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + nomexml + ", errore in scrittura del file temporaneo: " + tempfatt);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione: " + geterr.Message);
                        Trace.Indent();
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - File " + nomexml + ", errore in scrittura del file temporaneo: " + tempfatt);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - Eccezione: " + geterr.Message);
                        Trace.Unindent();
                        retval = false;
                     }
                     if (!retval)
                     {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + nomexml + " saltato, si passa alla successiva fattura");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - File " + nomexml + " saltato, si passa alla successiva fattura");
                        continue;
                     }
                     DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Esecuzione chiamata per firma");
                     Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - Esecuzione chiamata per firma ");
                     // The assignment captures the return code for logging while the comparison
                     // against 0 picks the branch.
                     if ((retsign = signTools.SignFileZapCard(tempfatt, ref sptr)) == 0)
                     {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SignFileZapCard retval = " + retsign.ToString());
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - SignFileZapCard retval = " + retsign.ToString());
                        // Success: the new status is derived from oldstatus with the Firma
                        // position set to Abilitato.
                        newstatus = InvoiceStatus.SetStatus(oldstatus, ValoreStato.Abilitato, StatoFatturaIndex.Firma);
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "newstatus = " + newstatus);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - newstatus = " + newstatus);
                        tmpcome.Signed = true;
                        signs++;
                     }
                     else
                     {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "SignFileZapCard retval = " + retsign.ToString() + " LastError = " + signTools.lastError);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - SignFileZapCard retval = " + retsign.ToString() + " LastError = " + signTools.lastError);
                        // Example: retsign = -2 marks Firma as Errore; retsign = -1 keeps
                        // newstatus equal to oldstatus, so only the audit row records the attempt.
                        if (retsign == -2)
                        {
                           newstatus = InvoiceStatus.SetStatus(oldstatus, ValoreStato.Errore, StatoFatturaIndex.Firma);
                        }
                        else
                           newstatus = oldstatus;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "oldstatus = " + oldstatus + ", *newstatus = " + newstatus);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - oldstatus = " + oldstatus + ", *newstatus = " + newstatus);
                        tmpcome.Signed = false;
                        // The signer's error text becomes the report's error column for this
                        // invoice.
                        tmpcome.SignError = signTools.lastError;
                        errsign++;
                     }
                     DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio scrittura db");
                     Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - inizio scrittura db");
                     // The transaction opens only after signing, so a signature already produced
                     // is not undone by a later rollback; only the database writes are.
                     dbTransazione = dmodule.dbTableTestaXml.dbConnection.StartTransaction();
                     // Field values on the shared table object are cleared first so that values
                     // left from the previous invoice are not written into this update.
                     dmodule.dbTableTestaXml.ClearAllFieldsValue();
                     dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", newstatus);
                     // FIRMA records P7M when signing succeeded and xml otherwise.
                     if (tmpcome.Signed)
                        dmodule.dbTableTestaXml.SetFieldValue("FIRMA", "P7M");
                     else
                        dmodule.dbTableTestaXml.SetFieldValue("FIRMA", "xml");
                     // ULT_AGG is stored as a yyyyMMdd string, e.g. 20240305, the same format used
                     // for the detail rows below.
                     dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                     dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                     try
                     {
                        // A return value of 0 is treated as success here and for the other Update,
                        // Insert and ExecuteQuery calls.
                        if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + numfat2, dbTransazione) == 0)
                        {
                           if (tmpcome.Signed)
                           {
                              // aggiorno i dati della riga di FILEXML
                              bool resupdriga = true;
                              IDataReader sqlrd = null;
                              // Only on success: the lowest IDRIGA for this header identifies the
                              // detail row whose FILEXML receives the signed bytes, inside the
                              // same transaction.
                              if (dmodule.dbTableRigheXml.ExecuteQuery("SELECT MIN(IDRIGA) AS RIGA FROM RIGHEXML WHERE IDTESTATA = " + numfat2, ref sqlrd, true, dbTransazione) == 0)
                              {
                                 if (sqlrd.Read())
                                 {
                                    dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                    dmodule.dbTableRigheXml.SetFieldValue("FILEXML", sptr);
                                    dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                    dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                    dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                    // The update is keyed on both IDRIGA and IDTESTATA, so it
                                    // cannot touch a row belonging to another header.
                                    if (dmodule.dbTableRigheXml.Update("IDRIGA = " + sqlrd.GetValue(0).ToString() + " AND IDTESTATA = " + numfat2, dbTransazione) != 0)
                                       resupdriga = false;
                                 }
                                 else
                                    resupdriga = false;
                                 // The reader is closed before the insert below reuses
                                 // dbTableRigheXml on the same transaction.
                                 sqlrd.Close();
                                 sqlrd.Dispose();
                              }
                              else
                                 resupdriga = false;
                              // If the detail row could not be found or updated, the header change
                              // is rolled back too and the invoice moves from the signed count to
                              // the error count.
                              if (!resupdriga)
                              {
                                 dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransazione);
                                 if (tmpcome.Signed)
                                 {
                                    errsign++;
                                    signs--;
                                 }
                                 // Appended with += so that any error text already present in
                                 // SignError is kept.
                                 tmpcome.SignError += "Aggiornamento dati db fallito : " + dmodule.lastSqlError;
                                 DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                                 Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                                 continue;
                              }
                           }
                           // inserisco i dati dell'operazione nel DB
                           dmodule.dbTableRigheXml.ClearAllFieldsValue();
                           // The audit row is inserted whether or not signing succeeded, recording
                           // the transition from oldstatus to newstatus.
                           dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", numfat2);
                           // The new row key comes from dmodule.GetNumber inside the same
                           // transaction, so a rollback also discards this insert.
                           dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, dbTransazione));
                           dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", oldstatus);
                           dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", newstatus);
                           // The operation code is stored as two uppercase hex digits of the enum
                           // value, e.g. 10 becomes "0A".
                           dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.Firma).ToString("X2"));
                           dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                           dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                           dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                           dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", nomexml.Trim());
                           // The audit row stores a one-byte placeholder instead of the invoice
                           // file, and a single space as NOMEZIP.
                           dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[] { 0x0 });
                           dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                           if (tmpcome.Signed)
                              dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Firma file xml");
                           else
                              dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Firma file xml [Errore]");
                           dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                           dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                           dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                           // Commit happens only here, after header update, optional detail update
                           // and audit insert have all returned 0.
                           if (dmodule.dbTableRigheXml.Insert(dbTransazione) == 0)
                           {
                              dmodule.dbTableTestaXml.dbConnection.DoCommit(ref dbTransazione);
                              DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento db eseguito");
                              Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - aggiornamento db eseguito");
                           }
                           else
                           {
                              // A failed audit insert undoes the header and detail changes; a
                              // signed invoice is moved from signs to errsign so the report counts
                              // match the database.
                              dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransazione);
                              if (tmpcome.Signed)
                              {
                                 errsign++;
                                 signs--;
                              }
                              tmpcome.SignError += "Aggiornamento dati db fallito : " + dmodule.lastSqlError;
                              DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                              Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                           }
                        }
                        else
                        {
                           // The header update failed, so nothing is written for this invoice, and
                           // the counters are corrected the same way.
                           dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransazione);
                           if (tmpcome.Signed)
                           {
                              errsign++;
                              signs--;
                           }
                           tmpcome.SignError += "Aggiornamento dati db fallito : " + dmodule.lastSqlError;
                           DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                           Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                        }
                     }
                     catch (Exception)
                     {
                        // Any exception during the database steps is caught here, so it rolls back
                        // and the loop continues rather than aborting the remaining invoices.
                        dmodule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTransazione);
                        if (tmpcome.Signed)
                        {
                           errsign++;
                           signs--;
                        }
                        tmpcome.SignError += "Aggiornamento dati db fallito : " + dmodule.lastSqlError;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - aggiornamento db fallito : " + dmodule.lastSqlError);
                     }
                  }
                  else
                  {
                     // Duplicate match: the outcome is recorded as unsigned with
                     // MultipleInvoiceFound, and errsign is not incremented.
                     tmpcome.Numfat = item.GetValue(treeListFirmaFatt.Columns["Numero"].AbsoluteIndex).ToString().Trim();
                     tmpcome.DataFat = item.GetValue(treeListFirmaFatt.Columns["Data"].AbsoluteIndex).ToString();
                     tmpcome.Signed = false;
                     tmpcome.SignError = MultipleInvoiceFound;
                     DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento db fallito : " + dmodule.lastSqlError);
                     Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - più di una fattura tovata per i dati selezionati");
                  }
               }
               else
               {
                  // No result from Select: recorded as unsigned with InvoiceNotFound, again
                  // without touching errsign.
                  tmpcome.Numfat = item.GetValue(treeListFirmaFatt.Columns["Numero"].AbsoluteIndex).ToString().Trim();
                  tmpcome.DataFat = item.GetValue(treeListFirmaFatt.Columns["Data"].AbsoluteIndex).ToString();
                  tmpcome.Signed = false;
                  tmpcome.SignError = InvoiceNotFound;
                  DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Fattura non trovata");
                  Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - fattura non trovata");
               }
               // Every path that reaches this point adds exactly one outcome for the node.
               signText.Add(tmpcome);
            }
            // The wait cursor set before the loop is reset only here, once all invoices are
            // processed.
            Cursor = Cursors.Default;
            // genero output da mostrare a video
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio scrittura dati per log a video");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - Inizio scrittura dati per log a video");
            // Header of the error table; rows are appended only for outcomes whose Signed flag is
            // false.
            string signp1 = "<table style=\"height: 49px;\" border=\"0\" width=\"100%\" cellspacing=\"3\" cellpadding=\"3\">" +
                            "<tr>" +
                            "<td style=\"text-align: left;\"><strong>Numero fattura</strong></td>" +
                            "<td style=\"text-align: left;\"><strong>Data</strong></td>" +
                            "<td style=\"text-align: left;\"><strong>Errore</strong></td>" +
                            "</tr>";
            string signp2;
            foreach (CSignOutCome item in signText)
            {
               // Signed invoices contribute an empty string, so the table lists only failures
               // together with their accumulated error text.
               if (!item.Signed)
                  signp2 = "<tr><td>" + item.Numfat + "</td><td>" + item.DataFat + "</td><td>" + item.SignError + "</td></tr>";
               else
                  signp2 = "";
               signp1 += signp2;
            }
            signp1 += "</table>";
            string signtext = "<p style = \"text-align: center;\"><strong>Report firma fatture</strong></p>";
            // Both totals are always shown; e.g. 5 checked, 4 signed and 1 rolled back gives 3
            // correct and 1 with error.
            signtext += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture correttamente firmate : " + signs.ToString() + ".<br/></span></p>";
            signtext += "<p style=\"text-align: left;\"><span style=\"color: #000000;\">Fatture firmate con errore: " + errsign.ToString() + ".<br/></span></p>";
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fine scrittura dati per log a video");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "barButtonFirma_ItemClick - Fine scrittura dati per log a video");
            // The error table is attached only when errsign is above zero, so outcomes for
            // not-found or duplicate invoices appear in it only when some other failure also
            // occurred.
            if (errsign > 0)
               signtext += signp1;
            // l'unica variabile da popolare prima della chiamata è: signtext
            ViewValidateResultForm vrfm = new ViewValidateResultForm(signtext, dmodule, this);
            vrfm.Text = "Fattura Elettronica Pro - Report firma fatture";
            vrfm.ShowDialog(this);

            // When a parent window handle was supplied, that window is brought back to the
            // foreground after the modal report closes.
            if (ParentHandle > 0)
               SetForegroundWindow(Convert.ToInt32(ParentHandle));

            // The dialog is disposed explicitly because a form shown with ShowDialog is not
            // disposed automatically when it closes.
            vrfm.Dispose();
            signText.Clear();
            // aggiorno la visione dei dati per vedere le modifiche effettuate
            btApplyFilter_ItemClick(btApplyFilter, e);
         }
         else
            WinControl.DPErrorMessage(NoNodeSelected, WinCaption);

      }

      /// <summary>
      /// Rebuilds the shared mailMessage on each call and returns the code from
      /// smtpServer.SendMessage, tagged with the dashboard caller.
      /// </summary>
      private int SendTheMail()
      {
         mailMessage.MailFromName = "";
         mailMessage.MailFromAddress = MailFrom;
         mailMessage.Subject = "Invio fatture";
         // Recipients and attachments are cleared first so that repeated calls on the shared
         // message send exactly one address and one file rather than accumulating earlier entries.
         mailMessage.MailTo.Clear();
         mailMessage.MailTo.Add(new SolraLix.eMailAddress("", SendMailTo));
         mailMessage.Attachments.Clear();
         // The attachment is the file at MailAttachName, the same path DeleteAttachFile removes,
         // so deleting it should follow sending.
         mailMessage.Attachments.Add(MailAttachName);
         return smtpServer.SendMessage(CallerAppl.FEP_DASHBOARD);
      }
      /// <summary>
      /// Removes the attachment file if it is present; failures are logged and swallowed, so
      /// callers never see an exception from this method.
      /// </summary>
      private void DeleteAttachFile()
      {
         try
         {
            // The existence check makes a second call, or a call when no attachment was created, a
            // no-op.
            if (File.Exists(MailAttachName))
               File.Delete(MailAttachName);
         }
         catch (Exception err)
         {
            // Only the exception message is logged, to both DPSLogger and Trace, matching the
            // logging style used throughout the signing handler.
            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Cancellazione allegato fallita : " + err.Message);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy" + "u" + " HH:mm:ss.fff") + "] " + "DeleteAttachFile - Cancellazione allegato fallita : " + err.Message);
         }
      }

   }
}
