/*
 * Restores an electronic invoice XML file from its database copy to disk and marks the stored
 * header record as restored. The XML parameter string supplies the target path, a position, an
 * optional document number and an optional external key. Exactly one TESTAXML row must match the
 * file name, position and STATO 'S', and it must pass the optional key checks and the
 * restorability check. Its blob is then written to disk, and one transaction sets the header STATO
 * to 'N' and inserts a history row. Negative codes mark failures, 0 and 1 mark success, and open
 * invoice grids are refreshed at the end.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.Xml;

using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    /// <summary>
    /// Classe contenente le funzioni pubbliche disponibili alla shell per le
    /// fatture elettroniche
    /// </summary>
    public partial class MainDll
    {
        /// <summary>
        /// Funzione per ripristinare le fatture
        /// </summary>
        /// <param name="parameter">parametri nel formato xml della fattura da ripristinare</param>
        /// <returns>risultato operazione</returns>
        public static int InvoiceRestoreFromDB(string parameter)
        {
            // Defaults used when a tag is absent from the parameter XML; the position defaults to
            // 1, the other values to empty, which disables their checks.
            string fileXmlPath = "";
            int posizXml = 1;
            string numTeDoc = "";
            string extKey = "";

            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Inizio esecuzione"));
            Trace.WriteLine(string.Format("[{0}] {1} - Inizio esecuzione", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB"));
            // Every return path below calls Trace.Unindent before its final trace line, so each
            // call leaves the trace indentation where it found it.
            Trace.Indent();

            // A null or empty parameter is rejected before any parsing; the log reports -1101
            // while the returned value comes from FncRetCodeClass.EmptyParameterString.
            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Stringa xml dei parametri nulla"));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -1101));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Stringa xml dei parametri nulla"));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -1101));
                return FncRetCodeClass.EmptyParameterString;
            }

            XmlDocument xDoc = new XmlDocument();

            try
            {
                // Expected shape is a PARAM root with FILE, POS, TNUM and EXTKEY children.
                // Malformed XML, or a POS that Convert.ToInt32 cannot parse (empty text, letters,
                // out of Int32 range), throws and lands in the catch below.
                xDoc.LoadXml(parameter);

                XmlNode xNode = xDoc.SelectSingleNode("/PARAM/FILE");
                fileXmlPath = xNode != null ? xNode.InnerText.Trim() : "";

                xNode = xDoc.SelectSingleNode("/PARAM/POS");
                // Example: POS containing " 3 " gives 3 after Trim; a missing POS node gives 1.
                posizXml = xNode != null ? Convert.ToInt32(xNode.InnerText.Trim()) : 1;

                xNode = xDoc.SelectSingleNode("/PARAM/TNUM");
                numTeDoc = xNode != null ? xNode.InnerText.Trim() : "";

                xNode = xDoc.SelectSingleNode("/PARAM/EXTKEY");
                extKey = xNode != null ? xNode.InnerText.Trim() : "";
            }
            catch (Exception ex)
            {
                // Any failure while reading the parameters ends the call; the whole raw parameter
                // string is logged to help find the bad value.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Eccezione in lettura dei parametri: {0}", ex.Message));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Param: {0}", parameter));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -1100));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Eccezione in lettura dei parametri: {0}", ex.Message));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Param: {0}", parameter));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -1100));
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            // FILE is the only mandatory value: an empty or whitespace-only path returns -1.
            if (fileXmlPath.Length == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Nome file xml nullo"));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -1));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Nome file xml nullo"));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -1));
                return -1;
            }

            // An existing file is never overwritten; this returns -2 before the database is
            // queried.
            if (File.Exists(fileXmlPath))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Il file xml {0} esiste già.", fileXmlPath));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -2));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Il file xml {0} esiste già.", fileXmlPath));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -2));
                return -2;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Ripristino file: {0}", fileXmlPath));
            Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Ripristino file: {0}", fileXmlPath));

            // The header table object on the shared dataModule is reset before the lookup.
            MainDllUtl.dataModule.dbTableTestaXml.ClearAllFieldsValue();

            // POS values -1 and 0 both select position 0; every other value, including other
            // negatives, is used as given. Example: -1 becomes 0, 2 stays 2.
            int pos = (posizXml == -1 || posizXml == 0) ? 0 : posizXml;
            // The logged query text is built without doubling apostrophes, so it can differ from
            // the filter actually passed to Select.
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "SELECT * FROM TESTAXML NOMEXML = '" + Path.GetFileNameWithoutExtension(fileXmlPath) + "' AND POSIZXML = " + pos.ToString() + " AND STATO = 'S'");
            Trace.WriteLine("InvoiceRestoreFromDB - SELECT * FROM TESTAXML NOMEXML = '" + Path.GetFileNameWithoutExtension(fileXmlPath) + "' AND POSIZXML = " + pos.ToString() + " AND STATO = 'S'");
            // Rows match on the file name without folder and extension, e.g. out\FT_0001.xml gives
            // NOMEXML 'FT_0001'. Apostrophes are doubled to keep the name inside the SQL literal,
            // and only rows with STATO 'S' are considered.
            List<AlmeDex.OBVARIX.Database.DBTableObj> list = MainDllUtl.dataModule.dbTableTestaXml.Select("NOMEXML = '" + Path.GetFileNameWithoutExtension(fileXmlPath).Replace("'", "''") + "' AND POSIZXML = " + pos.ToString() + " AND STATO = 'S'", false, null);

            // A null result and an empty list are both reported as not found and return -3.
            if (list == null)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(fileXmlPath) + " posizione " + posizXml.ToString() + " non trovato nel db");
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -3));
                Trace.WriteLine("InvoiceRestoreFromDB - File " + Path.GetFileNameWithoutExtension(fileXmlPath) + " posizione " + posizXml.ToString() + " non trovato nel db");

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -3));
                return -3;
            }

            if (list.Count == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(fileXmlPath) + " posizione " + posizXml.ToString() + " non trovato nel db");
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -3));
                Trace.WriteLine("InvoiceRestoreFromDB - File " + Path.GetFileNameWithoutExtension(fileXmlPath) + " posizione " + posizXml.ToString() + " non trovato nel db");

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -3));
                return -3;
            }

            // More than one matching row also returns -3, so callers can tell a duplicate from a
            // missing row only by the log text.
            if (list.Count > 1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(fileXmlPath) + " posizione " + posizXml.ToString() + " duplicato nel db");
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -3));
                Trace.WriteLine("InvoiceRestoreFromDB - File " + Path.GetFileNameWithoutExtension(fileXmlPath) + " posizione " + posizXml.ToString() + " duplicato nel db");

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -3));
                return -3;
            }

            // The document number is checked only when TNUM was given. The row's trimmed NUMTEDOC
            // must then be non-empty and equal to it by exact, case-sensitive comparison. A
            // mismatch and a missing value both return -6.
            if (numTeDoc.Length > 0)
            {
                string numFromDB = list[0].GetFieldValue("NUMTEDOC", false).ToString().Trim();
                if (numFromDB.Length > 0)
                {
                    if (!numFromDB.Equals(numTeDoc))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Numero tesdocum incoerente, param: {0} db: {1}.", numTeDoc, numFromDB));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -6));
                        Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Numero tesdocum incoerente, param: {0} db: {1}.", numTeDoc, numFromDB));

                        Trace.Unindent();
                        Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -6));
                        return -6;
                    }
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Numero tesdocum ({0}) non presente nel db.", numTeDoc));
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -6));
                    Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Numero tesdocum ({0}) non presente nel db.", numTeDoc));

                    Trace.Unindent();
                    Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -6));
                    return -6;
                }
            }

            // Same rule for EXTKEY against the row's EXTKEY field, with the same -6 for a mismatch
            // or a missing value.
            if (extKey.Length > 0)
            {
                string extKeyFromDB = list[0].GetFieldValue("EXTKEY", false).ToString().Trim();
                if (extKeyFromDB.Length > 0)
                {
                    if (!extKeyFromDB.Equals(extKey))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Chiave esterna incoerente, param: {0} db: {1}.", extKey, extKeyFromDB));
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -6));
                        Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Chiave esterna incoerente, param: {0} db: {1}.", extKey, extKeyFromDB));

                        Trace.Unindent();
                        Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -6));
                        return -6;
                    }
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Chiave esterna ({0}) non presente nel db.", extKey));
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -6));
                    Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Chiave esterna ({0}) non presente nel db.", extKey));

                    Trace.Unindent();
                    Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -6));
                    return -6;
                }
            }

            // STATOFAT is read untrimmed and InvoiceStatus decides whether an invoice in that
            // state may be restored; otherwise -7.
            string statoFat = list[0].GetFieldValue("STATOFAT", false).ToString();

            if (!InvoiceStatus.IsInvoiceRestorable(statoFat))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Fattura non ripristinabile, status: {0}.", statoFat));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -7));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Fattura non ripristinabile, status: {0}.", statoFat));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -7));
                return -7;
            }

            // These values are captured before the row is modified. IDTESTATA keys both the header
            // update and the new history row, and NUMMOVCO is trimmed for the final comparison.
            string idTestata = list[0].GetFieldValue("IDTESTATA", false).ToString();
            string statoFatt = list[0].GetFieldValue("STATOFAT", false).ToString();
            string numMovCo = list[0].GetFieldValue("NUMMOVCO", false).ToString().Trim();

            // recupero il blob del file
            Byte[] bFile = (byte[])list[0].GetFieldValue("FILEXML", false);
            // The file is written before any database change, so a write failure (-4) leaves the
            // database untouched. A later database failure deletes this file again.
            try
            {
                File.WriteAllBytes(fileXmlPath, bFile);
            }
            catch (Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Errore in scrittura del file: {0}.", ex.Message));
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -4));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Errore in scrittura del file: {0}.", ex.Message));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -4));
                return -4;
            }

            // The row returned by Select is given the table name and connection, so its Update
            // targets TESTAXML on the connection that owns the transaction.
            list[0].TableName = MainDllUtl.dataModule.dbTableTestaXml.TableName;
            list[0].dbConnection = MainDllUtl.dataModule.dbTableTestaXml.dbConnection;
            // Setting STATO to 'N' takes the record out of the STATO = 'S' filter above, so
            // restoring the same file and position again finds no row and returns -3.
            list[0].SetFieldValue("STATO", "N");

            // The header update and the history insert share this transaction and are committed or
            // rolled back together.
            System.Data.IDbTransaction dbTrans = MainDllUtl.dataModule.dbTableTestaXml.dbConnection.StartTransaction();
            bool errors = false;
            // A negative Update result counts as failure, and the history row is then not
            // inserted.
            if (list[0].Update("IDTESTATA = '" + idTestata.Replace("'", "''") + "'", dbTrans) < 0)
            {
                errors = true;
            }
            else
            {
                // The new row id comes from GetNumber, called inside the same transaction.
                double newId = MainDllUtl.dataModule.GetNumber(1, dbTrans);

                MainDllUtl.dataModule.dbTableRigheXml.ClearAllFieldsValue();
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", newId);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", statoFatt);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", statoFatt);
                // OPERAZIONE stores the enum value as two uppercase hex digits, e.g. a value of 10
                // would be stored as "0A".
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.Ripristino).ToString("X2"));
                // DATA uses yyyyMMdd and ORA uses HH:mm:ss.fff; they come from separate
                // DateTime.Now calls.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                // The history row carries no file content: FILEXML gets a single byte and NOMEXML
                // is empty.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new Byte[1]);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Fattura ripristinata correttamente");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTE", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                if (MainDllUtl.dataModule.dbTableRigheXml.Insert(dbTrans) < 0)
                {
                    errors = true;
                }
            }

            // On failure the transaction is rolled back and the restored file is deleted, so no
            // file is left on disk without the matching database change. A failed deletion is only
            // logged, and the result is still -5.
            if (errors)
            {
                MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dbTrans);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Aggiornamento dei dati fallito: {0}", MainDllUtl.dataModule.lastSqlError));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Aggiornamento dei dati fallito: {0}", MainDllUtl.dataModule.lastSqlError));

                // se qualcosa è andato storto cancello il file
                try
                {
                    File.Delete(fileXmlPath);
                }
                catch (Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR,
                            string.Format("Eccezione in cancellazione del file: {0}.", ex.Message));
                    Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Eccezione in cancellazione del file: {0}.", ex.Message));
                }
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Esecuzione interrotta (RetVal = {0}).", -5));

                Trace.Unindent();
                Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione interrotta (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", -5));
                return -5;
            }

            // Commit happens only after both the update and the insert succeeded.
            MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DoCommit(ref dbTrans);

            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Aggiornamento testata ed inserimento riga completato con successo."));
            Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Aggiornamento testata ed inserimento riga completato con successo."));

            // From here the restore is committed. 0 means NUMMOVCO matches the file's
            // ProgressivoInvio, and 1 means success without that match.
            Int32 rValue = 0;
            // With no NUMMOVCO the restored file is not read at all, and the result is 1.
            if (numMovCo.Length == 0)
            {
                rValue = 1;
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Numero movco non presente."));
                Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Numero movco non presente."));
            }
            else
            {
                string progInvio = "";
                // cerco il tag progressivo invio
                XmlReaderClass xmlLettura = new XmlReaderClass();
                // The node is read only when OpenFile returns 0; otherwise progInvio stays empty.
                if (xmlLettura.OpenFile(fileXmlPath) == 0)
                {
                    progInvio = xmlLettura.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/ProgressivoInvio", "", "").ToString().Trim();
                }
                // An empty ProgressivoInvio gives 1. The comparison below still runs, and since
                // NUMMOVCO is non-empty here it also logs a difference.
                if (progInvio.Length == 0)
                {
                    rValue = 1;
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Elemento ProgressivoInvio nullo."));
                    Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Elemento ProgressivoInvio nullo."));
                }

                // The comparison is exact and ordinal: NUMMOVCO "00012" against ProgressivoInvio
                // "12" counts as different and gives 1.
                if (!numMovCo.Equals(progInvio))
                {
                    rValue = 1;
                    DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Numero MovCo ({0}) e elemento ProgressivoInvio ({1}) diversi.", numMovCo, progInvio));
                    Trace.WriteLine(string.Format("InvoiceRestoreFromDB - Numero MovCo ({0}) e elemento ProgressivoInvio ({1}) diversi.", numMovCo, progInvio));
                }
            }

            try
            {
                // Each openForm entry is turned into a control with Control.FromHandle and cast to
                // MainForm; only forms with MenuId 0, 1 or 2 get their grid refreshed.
                MainForm mainForm = null;
                foreach (var value in openForm)
                {
                    mainForm = (MainForm)Control.FromHandle(value); // cast e conversione del VALUE
                    if (mainForm.MenuId == 0 ||
                        mainForm.MenuId == 1 ||
                        mainForm.MenuId == 2
                        )
                    {
                        mainForm.RefreshGrid();
                    }

                }
            }
            catch (Exception ex)
            {
                // Any exception while refreshing, including a failed cast, is caught here. The
                // restore is already committed and the return value is unchanged; the user is only
                // asked to reapply the filter.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR,
                        string.Format("Eccezione refresh della griglia delle fatture: {0}", ex.Message));
                Trace.WriteLine(
                    string.Format("InvoiceConnect - Eccezione refresh della griglia delle fatture: {0}", ex.Message));
                WinControl.DPMessage("Premere il tasto <Applica filtro> per aggiornare la lista delle fatture.", "Fattura Elettronica Pro");
            }

            // Reached with 0 or 1 only; every failure returned earlier with its own negative code.
            DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, string.Format("Esecuzione completata con successo (RetVal = {0}).", rValue));

            Trace.Unindent();
            Trace.WriteLine(string.Format("[{0}] {1} - Esecuzione completata con successo (RetVal = {2}).", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff"), "InvoiceRestoreFromDB", rValue));
            return rValue;
        }
    }
}
