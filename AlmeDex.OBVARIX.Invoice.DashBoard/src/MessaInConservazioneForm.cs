/*
 * Lets the user pick a register (sales or purchases) and a period, loads the matching invoice
 * rows, and sends them as one storage batch. DoSendToStoreVH takes the rows and keeps each
 * document once by IDN. It then picks a batch number and has BuildPackage write a zip in the temp
 * folder, reading every stored file through ReadFile and filling both the XML index and the HTML
 * report rows. Next it writes the batch, invoice, notification and history rows in a single
 * transaction and copies the zip into the deposit folder before committing. After a commit,
 * WriteReport turns the report rows into a PDF; failures before that return distinct negative
 * codes from -1 to -5.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;
using Ionic.Zip;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Sending of invoices to substitutive storage through the Var Hub. A batch is one zip, erp_pack_ID.zip,
    /// deposited in the storage folder of the configuration (VARHUBConseSostOUTPath), where the Var Hub takes it; its
    /// outcomes come back later as PdV/RdV files, read by FormGrigliaConsSost.
    /// </summary>
    public class MessaInConservazioneForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Used only by Invia; the static DoSendToStoreVH receives its data module as a parameter,
        /// so other callers can pass their own.
        /// </summary>
        private readonly DataModule dmodule;
        /// <summary>
        /// The items' values "V" and "A" are what Invia passes on as tipoReg.
        /// </summary>
        private readonly DevExpress.XtraEditors.RadioGroup rgTipoReg = new DevExpress.XtraEditors.RadioGroup();
        private readonly DevExpress.XtraEditors.DateEdit edDaData = new DevExpress.XtraEditors.DateEdit();
        private readonly DevExpress.XtraEditors.DateEdit edAData = new DevExpress.XtraEditors.DateEdit();

        /// <summary>
        /// The window of a new send (MainDll.DoInvoiceStorageVH): the register (sales by invoice date, purchases
        /// by receipt date) and the period, then "Invia" sends what GetInvoiceToStorageList (and, for purchases,
        /// GetInvoiceAnotMTtoList) finds with DoSendToStoreVH.
        /// </summary>
        public MessaInConservazioneForm(DataModule dm)
        {
            dmodule = dm;
            base.Text = "Fattura Elettronica Pro - Invio in conservazione";
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            ClientSize = new System.Drawing.Size(360, 170);
            rgTipoReg.Properties.Items.Add(new DevExpress.XtraEditors.Controls.RadioGroupItem("V", "Fatture emesse"));
            rgTipoReg.Properties.Items.Add(new DevExpress.XtraEditors.Controls.RadioGroupItem("A", "Fatture ricevute"));
            rgTipoReg.SelectedIndex = 0;
            rgTipoReg.SetBounds(12, 12, 336, 30);
            // The default period is the whole previous month. If today is in March, the start is
            // the first of February and the end is the first of March minus one day, so month
            // lengths and leap years need no special case.
            DateTime month = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1).AddMonths(-1);
            edDaData.EditValue = month;
            edAData.EditValue = month.AddMonths(1).AddDays(-1);
            edDaData.SetBounds(100, 54, 120, 22);
            edAData.SetBounds(100, 84, 120, 22);
            var btInvia = new DevExpress.XtraEditors.SimpleButton { Text = "Invia" };
            var btChiudi = new DevExpress.XtraEditors.SimpleButton { Text = "Chiudi" };
            btInvia.SetBounds(176, 128, 80, 28);
            btChiudi.SetBounds(268, 128, 80, 28);
            btInvia.Click += (s, e) => Invia();
            btChiudi.Click += (s, e) => Close();
            Controls.AddRange(new System.Windows.Forms.Control[] { rgTipoReg,
                new DevExpress.XtraEditors.LabelControl { Text = "Dalla data", Location = new System.Drawing.Point(12, 57) }, edDaData,
                new DevExpress.XtraEditors.LabelControl { Text = "Alla data", Location = new System.Drawing.Point(12, 87) }, edAData, btInvia, btChiudi });
            // Whatever the close path (Chiudi or the window's own close box), the handle is passed
            // to MainDll.CloseWindowsForm.
            FormClosing += (s, e) => MainDll.CloseWindowsForm(Handle);
        }

        private void Invia()
        {
            // EditValue is the value of the selected item, "V" or "A", not its caption.
            string tipoReg = (string)rgTipoReg.EditValue;
            DateTime from = (DateTime)edDaData.EditValue, to = (DateTime)edAData.EditValue;
            DataSet invoices = null, annot = null;
            string message = "";
            Cursor = System.Windows.Forms.Cursors.WaitCursor;
            // -1 is an empty list: received invoices without a notification may still be there to send, and with both
            // lists empty DoSendToStoreVH answers that there is nothing to send.
            int ret = dmodule.GetInvoiceToStorageList(ref invoices, tipoReg, from.ToString("yyyyMMdd"), to.ToString("yyyyMMdd"));
            // Math.Min keeps the lower of the two codes: invoices 0 and annotations -1 gives -1,
            // which still sends, while an annotation code of -3 turns the result into an error
            // even when the invoice list loaded.
            if (ret >= -1 && tipoReg == "A")
                ret = Math.Min(ret, dmodule.GetInvoiceAnotMTtoList(ref annot, tipoReg, from.ToString("yyyyMMdd"), to.ToString("yyyyMMdd")));
            // Only codes below -1 are read errors; in that case nothing is sent and the code is
            // shown to the user.
            if (ret < -1)
                message = "Errore reperimento dati fatture (codice " + ret + ").";
            else
                ret = DoSendToStoreVH(dmodule, invoices, tipoReg, from, to, false, ref message, annot, "", (uint)Handle.ToInt64(), dmodule.ConfigData.SkinName);
            Cursor = System.Windows.Forms.Cursors.Default;
            // Only 0 means the zip was deposited and the rows committed; every negative code has
            // its reason in message.
            if (ret == 0)
                WinControls.WinControl.DPMessage("Documenti inviati in conservazione.", "Fattura Elettronica Pro");
            else
                WinControls.WinControl.DPErrorMessage(message, "Fattura Elettronica Pro");
        }

        /// <summary>
        /// Sends the documents of dsInvoices (the INVOICEINDEX table of GetInvoiceToStorageList or
        /// GetInvoiceToStorageListFromIDCons: invoices joined to their notifications) and of dsAnnot (the
        /// INVOICENOMT table of GetInvoiceAnotMTtoList: received invoices without a notification, may be null).
        /// The zip holds each invoice and notification file as stored, and erp_pack_index_ID.xml listing them. In one
        /// transaction: the batch row of FEPCONSERVH (inserted, or updated when resend re-sends the batch idCons) with
        /// STATOCONS 4 (waiting for the outcome) and the zip, TESTAXML.IDCONSOST/CONSOSTSTATO 4 of the invoices,
        /// NOTEXML.IDCONSOST of the notifications, a RIGHEXML history row (operation 111) and the zip put in the
        /// folder. The list of the documents sent is then kept as ConsSostReport\ID.pdf under the program data folder.
        /// Returns 0 when sent, otherwise a negative code with the reason in message. hwnd and skinName are not used.
        /// </summary>
        public static int DoSendToStoreVH(DataModule dmodule, DataSet dsInvoices, string tipoReg, DateTime fromDate, DateTime toDate, bool resend,
                                          ref string message, DataSet dsAnnot, string idCons, uint hwnd, string skinName)
        {
            // Cleared first, so a caller sees an empty message on success.
            message = "";
            string outPath = dmodule.ConfigData.VARHUBConseSostOUTPath;
            // Checked before anything else, so a missing folder consumes no batch number and
            // writes nothing.
            if (string.IsNullOrEmpty(outPath) || !Directory.Exists(outPath))
            {
                message = "Cartella di deposito documenti conservazione non impostata o inesistente.";
                return -1;
            }

            // The documents, once each: invoices by TESTAXML.IDN, notifications by NOTEXML.IDN.
            string testa = dmodule.dbTableTestaXml.TableName.ToUpper();
            string note = dmodule.dbTableNoteXml.TableName.ToUpper();
            Dictionary<long, DataRow> invoices = new Dictionary<long, DataRow>();
            Dictionary<long, DataRow> notifications = new Dictionary<long, DataRow>();
            // Both data sets are walked the same way. Every table in them must have the invoice
            // IDN column, or reading that column throws.
            foreach (DataSet ds in new DataSet[] { dsInvoices, dsAnnot })
            {
                if (ds == null)
                    continue;
                foreach (DataTable table in ds.Tables)
                {
                    foreach (DataRow row in table.Rows)
                    {
                        // Column names are the upper-case table name followed directly by the
                        // field name, as the joined queries return them.
                        long idn = Convert.ToInt64(row[testa + "IDN"]);
                        // The first row seen for an invoice is kept. An invoice joined to several
                        // notifications appears in several rows but is packed once.
                        if (!invoices.ContainsKey(idn))
                            invoices.Add(idn, row);
                        // Rows from tables without the notification column add only their invoice,
                        // and a null notification IDN means an invoice with no notification yet.
                        // Each notification keeps its own row, which also carries the invoice
                        // columns the index and report read.
                        if (table.Columns.Contains(note + "IDN") && row[note + "IDN"] != DBNull.Value)
                        {
                            long nidn = Convert.ToInt64(row[note + "IDN"]);
                            if (!notifications.ContainsKey(nidn))
                                notifications.Add(nidn, row);
                        }
                    }
                }
            }
            // Every row yields an invoice, so this count is zero only when both sets are null or
            // have no rows.
            if (invoices.Count == 0)
            {
                message = "Nessun documento da inviare in conservazione.";
                return -2;
            }

            // A new batch takes the next number of the storage counter; a batch sent again keeps its number, so its
            // outcomes still match its row.
            long id;
            if (resend)
            {
                // A null idCons is treated as empty text, fails the parse and returns -3 like any
                // non-numeric value.
                if (!long.TryParse((idCons ?? "").Trim(), out id))
                {
                    message = "Identificativo pacchetto di conservazione non valido: " + idCons;
                    return -3;
                }
            }
            else if ((id = dmodule.GetNumber(4)) < 0)
            {
                message = "Impossibile assegnare l'identificativo del pacchetto di conservazione.";
                return -3;
            }

            // For batch 57 the names are erp_pack_57.zip here and erp_pack_index_57.xml inside it.
            string packName = "erp_pack_" + id.ToString() + ".zip";
            // The zip is built in the temp folder first, so the deposit folder only ever receives
            // a finished file.
            string tmpZip = Path.Combine(Path.GetTempPath(), packName);
            string outZip = Path.Combine(outPath, packName);
            StringBuilder report = new StringBuilder();
            try
            {
                // A missing or empty stored file makes BuildPackage throw; at that point no row
                // has been written.
                BuildPackage(dmodule, id, tipoReg, fromDate, toDate, invoices, notifications, tmpZip, report);
            }
            catch (Exception ex)
            {
                message = "Errore nella preparazione del pacchetto di conservazione: " + ex.Message;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, message);
                // Removes a partly written zip so a later attempt with the same name starts clean.
                if (File.Exists(tmpZip))
                    File.Delete(tmpZip);
                return -4;
            }

            // Only the day goes into the date fields; the history row's time is taken separately
            // with milliseconds.
            string now = DateTime.Now.ToString("yyyyMMdd");
            bool copied = false;
            // The transaction is opened on the batch table's connection. Every following write
            // passes tr, so all of them commit or roll back together.
            IDbTransaction tr = dmodule.dbTableConserVH.dbConnection.StartTransaction();
            try
            {
                DBTableObj cons = dmodule.dbTableConserVH;
                // The table objects are shared by the data module, so fields are cleared before
                // each write to keep values of an earlier use out of this one.
                cons.ClearAllFieldsValue();
                cons.SetFieldValue("IDCONSOST", id.ToString());
                cons.SetFieldValue("VHUUID", "");
                cons.SetFieldValue("TIPOREG", tipoReg);
                cons.SetFieldValue("DATAINIZSELEZ", fromDate.ToString("yyyyMMdd"));
                cons.SetFieldValue("DATAFINESELEZ", toDate.ToString("yyyyMMdd"));
                // With 3 invoices and 2 notifications, NUMTOT is 5 and NUMTOTFAT is 3.
                cons.SetFieldValue("NUMTOT", invoices.Count + notifications.Count);
                cons.SetFieldValue("NUMTOTFAT", invoices.Count);
                cons.SetFieldValue("DTCREAZ", now);
                cons.SetFieldValue("STATOCONS", "4");
                cons.SetFieldValue("ESITO", "In attesa esito Var Hub");
                cons.SetFieldValue("NOMEPACK", packName);
                // The zip's bytes are read into the row here, before the finally block deletes the
                // temp file.
                cons.SetBlobFromFile("FILEPACK", tmpZip);
                cons.SetFieldValue("STATO", "S");
                cons.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                cons.SetFieldValue("ULT_AGG", now);
                // A resend updates only the row with this IDCONSOST and STATO 'S'. Any non-zero
                // result throws, which rolls back the transaction.
                if ((resend ? cons.Update("IDCONSOST = '" + id.ToString() + "' AND STATO = 'S'", tr) : cons.Insert(tr)) != 0)
                    throw new Exception("scrittura riepilogo conservazione fallita " + dmodule.lastSqlError);

                // Each invoice gets the batch number and the same state 4 as the batch row.
                foreach (long idn in invoices.Keys)
                {
                    dmodule.dbTableTestaXml.ClearAllFieldsValue();
                    dmodule.dbTableTestaXml.SetFieldValue("IDCONSOST", id.ToString());
                    dmodule.dbTableTestaXml.SetFieldValue("CONSOSTSTATO", "4");
                    dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                    dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", now);
                    if (dmodule.dbTableTestaXml.Update("IDN = " + idn.ToString(), tr) != 0)
                        throw new Exception("aggiornamento fattura fallito " + dmodule.lastSqlError);
                }
                // Notifications only get the batch number; they have no storage state of their own
                // here.
                foreach (long idn in notifications.Keys)
                {
                    dmodule.dbTableNoteXml.ClearAllFieldsValue();
                    dmodule.dbTableNoteXml.SetFieldValue("IDCONSOST", id.ToString());
                    dmodule.dbTableNoteXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                    dmodule.dbTableNoteXml.SetFieldValue("ULT_AGG", now);
                    if (dmodule.dbTableNoteXml.Update("IDN = " + idn.ToString(), tr) != 0)
                        throw new Exception("aggiornamento notifica fallito " + dmodule.lastSqlError);
                }

                // The batch's history row, like the outcome rows of FormGrigliaConsSost (IDTESTATA -2).
                dmodule.dbTableRigheXml.ClearAllFieldsValue();
                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", "-2");
                // The row number is drawn inside the transaction, on the same connection as the
                // other writes.
                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", dmodule.GetNumber(1, tr));
                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", packName);
                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", "");
                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", "");
                // The enum value is written as two upper-case hexadecimal digits.
                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.ConservazioneInviata).ToString("X2"));
                dmodule.dbTableRigheXml.SetFieldValue("DATA", now);
                dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", (resend ? "Nuovo invio" : "Invio") + " in conservazione pacchetto " + packName +
                                                      " (" + invoices.Count.ToString() + " fatture, " + notifications.Count.ToString() + " notifiche)");
                dmodule.dbTableRigheXml.SetFieldValue("IDCONSOST", id.ToString());
                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", now);
                if (dmodule.dbTableRigheXml.Insert(tr) != 0)
                    throw new Exception("scrittura storico fallita " + dmodule.lastSqlError);

                // Copied only after every row is written and before the commit. Overwriting lets a
                // resend replace an earlier zip of the same name.
                File.Copy(tmpZip, outZip, true);
                copied = true;
                // If the commit itself throws, copied is already true, so the catch removes the
                // deposited zip and no batch is left without its rows.
                dmodule.dbTableConserVH.dbConnection.DoCommit(ref tr);
            }
            catch (Exception ex)
            {
                dmodule.dbTableConserVH.dbConnection.DoRollBack(ref tr);
                // The copied flag keeps a failure before the copy from deleting a zip of the same
                // name left by an earlier send of this batch.
                if (copied && File.Exists(outZip))
                    File.Delete(outZip);
                message = "Invio in conservazione non riuscito: " + ex.Message;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, message);
                return -5;
            }
            finally
            {
                // Runs on every path out of the try, including the return of -5, so no temp zip is
                // left behind.
                if (File.Exists(tmpZip))
                    File.Delete(tmpZip);
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Pacchetto " + packName + " depositato in " + outPath);

            // Runs only after the commit; any failure inside it is logged, and the result stays 0.
            WriteReport(id, packName, tipoReg, fromDate, toDate, report.ToString());
            return 0;
        }

        /// <summary>Writes the zip: each document's stored file (a multi-invoice file once) and the index; adds a
        /// table row per document to report.</summary>
        private static void BuildPackage(DataModule dmodule, long id, string tipoReg, DateTime fromDate, DateTime toDate,
                                         Dictionary<long, DataRow> invoices, Dictionary<long, DataRow> notifications, string zipPath, StringBuilder report)
        {
            // Builds the same column prefixes that DoSendToStoreVH used to read the rows.
            string testa = dmodule.dbTableTestaXml.TableName.ToUpper();
            string note = dmodule.dbTableNoteXml.TableName.ToUpper();
            // The index lists every document, so it is built in memory and added to the zip only
            // after the loops end.
            MemoryStream index = new MemoryStream();
            using (ZipFile zip = new ZipFile())
            {
                // UTF-8 without a byte order mark. Leaving this using block flushes the writer,
                // which index.ToArray() needs to get the whole document.
                using (XmlWriter w = XmlWriter.Create(index, new XmlWriterSettings { Indent = true, Encoding = new UTF8Encoding(false) }))
                {
                    w.WriteStartElement("ErpPack");
                    w.WriteAttributeString("Id", id.ToString());
                    w.WriteAttributeString("TipoReg", tipoReg);
                    w.WriteAttributeString("DataInizio", fromDate.ToString("yyyyMMdd"));
                    w.WriteAttributeString("DataFine", toDate.ToString("yyyyMMdd"));
                    foreach (KeyValuePair<long, DataRow> invoice in invoices)
                    {
                        DataRow row = invoice.Value;
                        // For NOMEXML "ABC" the entry is "ABC.xml.p7m" when FIRMA is "p7m" in any
                        // case, and "ABC.xml" otherwise.
                        string name = Text(row, testa + "NOMEXML") + (Text(row, testa + "FIRMA").ToLower() == "p7m" ? ".xml.p7m" : ".xml");
                        // Invoices from one multi-invoice file share a name, so the file is added
                        // once. Each invoice still gets its own Fattura element, told apart by
                        // Posizione.
                        if (!zip.ContainsEntry(name))
                            zip.AddEntry(name, ReadFile(dmodule.dbTableTestaXml, invoice.Key));
                        string party = Text(row, testa + "RAGIONESOC");
                        // Without a company name, surname and first name are used; if both are
                        // empty, the party is empty text.
                        if (party.Length == 0)
                            party = (Text(row, testa + "COGNOME") + " " + Text(row, testa + "NOME")).Trim();
                        w.WriteStartElement("Fattura");
                        w.WriteAttributeString("File", name);
                        w.WriteAttributeString("Posizione", Text(row, testa + "POSIZXML"));
                        w.WriteAttributeString("Tipo", Text(row, testa + "TIPO"));
                        w.WriteAttributeString("Numero", Text(row, testa + "NUMFAT"));
                        w.WriteAttributeString("Data", Text(row, testa + "DATAFAT"));
                        w.WriteAttributeString("IdPaese", Text(row, testa + "IDPAESE"));
                        w.WriteAttributeString("PartitaIva", Text(row, testa + "PIVA"));
                        w.WriteAttributeString("Denominazione", party);
                        w.WriteAttributeString("IdSdI", Text(row, testa + "IDSDI"));
                        w.WriteEndElement();
                        // Every value is HTML-encoded, and the invoice date is shown as dd/MM/yyyy
                        // when it has eight characters.
                        report.Append("<tr><td>Fattura</td><td>" + Html(Text(row, testa + "NUMFAT")) + "</td><td>" + Html(ShowDate(Text(row, testa + "DATAFAT"))) +
                                      "</td><td>" + Html(party) + "</td><td>" + Html(name) + "</td></tr>");
                    }
                    foreach (KeyValuePair<long, DataRow> notification in notifications)
                    {
                        DataRow row = notification.Value;
                        string name = Text(row, note + "NOMEXML");
                        // "N1" becomes "N1.xml", while "N1.XML" is left as it is, because the
                        // check ignores case.
                        if (!name.ToLower().EndsWith(".xml"))
                            name += ".xml";
                        // The same file is not added twice, even when two notification rows carry
                        // the same name.
                        if (!zip.ContainsEntry(name))
                            zip.AddEntry(name, ReadFile(dmodule.dbTableNoteXml, notification.Key));
                        w.WriteStartElement("Notifica");
                        w.WriteAttributeString("File", name);
                        w.WriteAttributeString("Codice", Text(row, note + "CODNOTIF"));
                        w.WriteAttributeString("Descrizione", Text(row, note + "TIPONOTIF"));
                        // The invoice number comes from the invoice columns of the joined row the
                        // notification was kept with.
                        w.WriteAttributeString("Fattura", Text(row, testa + "NUMFAT"));
                        w.WriteAttributeString("IdSdI", Text(row, note + "IDSDI"));
                        w.WriteEndElement();
                        report.Append("<tr><td>Notifica " + Html(Text(row, note + "CODNOTIF")) + "</td><td>" + Html(Text(row, testa + "NUMFAT")) + "</td><td>" +
                                      Html(ShowDate(Text(row, testa + "DATAFAT"))) + "</td><td>" + Html(Text(row, note + "TIPONOTIF")) + "</td><td>" + Html(name) + "</td></tr>");
                    }
                    // Closes the ErpPack root element that holds all the Fattura and Notifica
                    // elements.
                    w.WriteEndElement();
                }
                // Added after the writer is disposed, so the bytes hold the complete index.
                zip.AddEntry("erp_pack_index_" + id.ToString() + ".xml", index.ToArray());
                zip.Save(zipPath);
            }
        }

        /// <summary>The stored file (FILEXML) of the row IDN = idn.</summary>
        private static byte[] ReadFile(DBTableObj table, long idn)
        {
            // Only the first row the cursor returns is read.
            CDataCursor cursor = table.Select2("IDN = " + idn.ToString(), null, true);
            if (cursor == null || cursor.Eof)
                throw new Exception("documento " + idn.ToString() + " non trovato in " + table.TableName);
            byte[] file = cursor.GetCurrentItem().GetFieldValue("FILEXML", false) as byte[];
            // A missing or empty file throws, which stops the whole package rather than leaving a
            // document out.
            if (file == null || file.Length == 0)
                throw new Exception("documento " + idn.ToString() + " di " + table.TableName + " senza file");
            return file;
        }

        /// <summary>The list of the documents sent, as ConsSostReport\ID.pdf (the file "Lista documenti inviati" of
        /// FormGrigliaConsSost shows); a report that cannot be made is only logged, the batch is sent.</summary>
        private static void WriteReport(long id, string packName, string tipoReg, DateTime fromDate, DateTime toDate, string rows)
        {
            // The temp names depend only on the batch number, and the PDF takes the same name with
            // the .pdf extension.
            string html = Path.Combine(Path.GetTempPath(), "ConsSost_" + id.ToString() + ".html");
            string pdf = Path.ChangeExtension(html, ".pdf");
            try
            {
                File.WriteAllText(html, "<html><head><meta charset=\"utf-8\"></head><body><p style=\"text-align: center;\"><strong>Documenti inviati in conservazione sostitutiva</strong></p>" +
                    "<p>Pacchetto : " + Html(packName) + " del " + DateTime.Now.ToString("dd/MM/yyyy") + "</p><p>Registro : " + (tipoReg == "A" ? "acquisti" : "vendite") +
                    " - periodo dal " + fromDate.ToString("dd/MM/yyyy") + " al " + toDate.ToString("dd/MM/yyyy") + "</p>" +
                    "<table border=\"1\" cellspacing=\"0\" cellpadding=\"3\" width=\"100%\"><tr><th>Documento</th><th>Numero</th><th>Data</th><th>Soggetto / descrizione</th><th>File</th></tr>" +
                    rows + "</table></body></html>", new UTF8Encoding(false));
                // Any non-zero code from the converter is treated as failure and ends in the
                // warning below.
                int ret = WkHtmlWrapper.WkHtmlDoConversion(html, pdf);
                if (ret != 0)
                    throw new Exception("conversione in PDF fallita (code " + ret.ToString() + ")");
                // Written where FormGrigliaConsSost reads it, with the same path text.
                string reportDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + DataModule.SubDataFolder + @"\ConsSostReport\";
                Directory.CreateDirectory(reportDir);
                // Overwriting lets a resend replace the earlier list of the same batch.
                File.Copy(pdf, reportDir + id.ToString() + ".pdf", true);
            }
            catch (Exception ex)
            {
                // Logged only as a warning; the caller has already committed and still returns 0.
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Lista documenti inviati del pacchetto " + packName + " non creata: " + ex.Message);
            }
            finally
            {
                // Both temp files are removed whether the conversion worked or not.
                if (File.Exists(html))
                    File.Delete(html);
                if (File.Exists(pdf))
                    File.Delete(pdf);
            }
        }

        /// <summary>
        /// Gives empty text for a column the row's table lacks or for a DBNull value, and trimmed
        /// text otherwise. This lets the same code read rows from tables with different columns.
        /// </summary>
        private static string Text(DataRow row, string column)
        {
            return row.Table.Columns.Contains(column) && row[column] != DBNull.Value ? Convert.ToString(row[column]).Trim() : "";
        }

        /// <summary>yyyyMMdd as dd/MM/yyyy; other text as it is.</summary>
        private static string ShowDate(string date)
        {
            // Characters 7 and 8 become the day, 5 and 6 the month, and 1 to 4 the year. Any
            // eight-character text is rearranged this way without checking that it holds digits.
            return date.Length == 8 ? date.Substring(6, 2) + "/" + date.Substring(4, 2) + "/" + date.Substring(0, 4) : date;
        }

        private static string Html(string text)
        {
            // Encodes characters such as <, >, & and quotes, so document values cannot break the
            // report's table markup.
            return WebUtility.HtmlEncode(text);
        }
    }
}
