/*
 * Records the accounting of one electronic invoice. It reads an XML parameter string and finds the
 * single matching invoice header row. It refuses the call if that row already has a protocol
 * number, or if the movco number belongs to another active header. Otherwise, in one transaction,
 * it writes the movco number, protocol number, protocol date, VAT register and updated status into
 * the header and inserts a history row. After the commit it refreshes any open received-invoice
 * grid. The result is 0 on success and a negative code for each kind of failure.
 */
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Invoice.DashBoard.WinControls;
using AlmeDex.OBVARIX.Logger;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainDll
    {
        /// <summary>
        /// Returns -1101 for an empty parameter, -1100 for a parameter that cannot be read, -1 for
        /// a missing file name, and -2 when the header is not found, not unique or its id cannot be
        /// read. It returns -3 when a protocol is already assigned, -5 when the movco number is
        /// used by another header, -4 when the database write fails, and 0 otherwise.
        /// </summary>
        public static int InvoiceConnect(string parameter)
        {
            string fileName = ""; // Nome del file xml della fattura elettronica (solo il nome, senza percorso e senza estensione .xml)
            string numMovCo = ""; // Numero movco del documento contabile generato in automatico da applica movco
            string numProt = ""; // Numero di protocollo assegnato al documento e da visualizzare nella griglia delle fatture
            string dataProt = ""; // Data del protocollo nel formato yyyymmdd
            string regIva = ""; // Registro iva del documento contabile
            int posizXml = 0; // Posizione del file xml da elaborare all'interno delle tabelle caricate con i dati delle fatture elettronici contenute nel file zip
            string tprg = "A"; // Tipo di registrazione: A Acquisto, V Vendita
            string tnum = ""; // Numero registrazione protocollo

            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Inizio esecuzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceConnect - Inizio esecuzione");
            if (String.IsNullOrEmpty(parameter))
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Stringa xml dei parametri nulla (RetVal = -1101)");
                Trace.WriteLine("InvoiceConnect - Stringa xml dei parametri nulla (RetVal = -1101).");
                return FncRetCodeClass.EmptyParameterString;
            }
            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                // The parameter is expected as a PARAM root with child elements; malformed XML
                // throws here and ends in the catch below with -1100.
                xmlDoc.LoadXml(parameter);
                XmlNode nodo = xmlDoc.SelectSingleNode("/PARAM/FILE");
                // Each missing element leaves its value empty; only FILE is checked afterwards, so
                // the other values may reach the database empty.
                fileName = (nodo != null ? nodo.InnerText.Trim() : "");
                nodo = xmlDoc.SelectSingleNode("/PARAM/NUM");
                numMovCo = (nodo != null ? nodo.InnerText.Trim() : "");
                nodo = xmlDoc.SelectSingleNode("/PARAM/PNUM");
                numProt = (nodo != null ? nodo.InnerText.Trim() : "");
                nodo = xmlDoc.SelectSingleNode("/PARAM/PDAT");
                dataProt = (nodo != null ? nodo.InnerText.Trim() : "");
                nodo = xmlDoc.SelectSingleNode("/PARAM/REG");
                regIva = (nodo != null ? nodo.InnerText.Trim() : "");
                nodo = xmlDoc.SelectSingleNode("/PARAM/POS");
                // Without a POS element the position is 1; a non-numeric value such as "abc" makes
                // Convert.ToInt32 throw, which returns -1100.
                posizXml = (nodo != null ? Convert.ToInt32(nodo.InnerText.Trim()) : 1);
                nodo = xmlDoc.SelectSingleNode("/PARAM/TPRG");
                // Without a TPRG element the registration type stays "A", the same as its initial
                // value.
                tprg = (nodo != null ? nodo.InnerText.Trim() : "A");
                nodo = xmlDoc.SelectSingleNode("/PARAM/TNUM");
                tnum = (nodo != null ? nodo.InnerText.Trim() : "");
            }
            catch(Exception ex)
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Eccezione in lettura dei parametri: " + ex.Message);
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Param: " + parameter + " (RetVal = -1100)");
                Trace.WriteLine("InvoiceConnect - Eccezione in lettura dei parametri: " + ex.Message);
                Trace.WriteLine("InvoiceConnect - Param: " + parameter + " (RetVal = -1100).");
                return FncRetCodeClass.ErrorReadingParameterString;
            }
            // A FILE element containing only spaces also lands here, because the value was
            // trimmed.
            if(fileName.Length == 0)
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Nome file xml nullo (RetVal = -1)");
                Trace.WriteLine("InvoiceConnect - Nome file xml nullo (RetVal = -1).");
                return (-1);
            }
            // Only the bare file name is matched, so "C:\in\IT012.xml" searches NOMEXML = 'IT012';
            // single quotes are doubled to keep the text a valid SQL literal, and only rows with
            // STATO = 'S' count.
            List<DBTableObj> res = MainDllUtl.dataModule.dbTableTestaXml.Select("NOMEXML = '" + Path.GetFileNameWithoutExtension(fileName).Replace("'", "''") + "' AND POSIZXML = " + posizXml.ToString() + " AND TIPOREG = '" + tprg.Replace("'", "''") + "' AND STATO = 'S'", false, null);
            if(res == null)
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(fileName) + " posizione " + posizXml.ToString() + " non trovato nel db (RetVal = -2)");
                Trace.WriteLine("InvoiceConnect - File " + Path.GetFileNameWithoutExtension(fileName) + " posizione " + posizXml.ToString() + " non trovato nel db (RetVal = -2)");
                return (-2);
            }
            // An empty list also lands here, so both zero rows and several rows return -2 with the
            // same "duplicate" message.
            if(res.Count != 1)
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "File " + Path.GetFileNameWithoutExtension(fileName) + " posizione " + posizXml.ToString() + " duplicato nel db (RetVal = -2)");
                Trace.WriteLine("InvoiceConnect - File " + Path.GetFileNameWithoutExtension(fileName) + " posizione " + posizXml.ToString() + " duplicato nel db (RetVal = -2)");
                return (-2);
            }
            string oldProtNum = "";
            // The eight-character default status is used when STATOFAT is null or cannot be
            // converted, and becomes the base for the new status.
            string oldStato = "00000000";
            string idTestata = "";
            object fldVal = null;
            // A protocol number is assigned only once: any non-empty NUMPROT stops the call with
            // -3, while a value that fails conversion counts as empty and lets processing
            // continue.
            fldVal = res[0].GetFieldValue("NUMPROT", false);
            if(fldVal != null)
            {
                try
                {
                    oldProtNum = Convert.ToString(fldVal).Trim();
                }
                catch(Exception ex)
                {
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Eccezione in lettura numero protocollo: " + ex.Message + ".");
                    Trace.WriteLine("InvoiceConnect - Eccezione in lettura numero protocollo: " + ex.Message + ".");
                    oldProtNum = "";
                }
                if(!String.IsNullOrEmpty(oldProtNum))
                {
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Protocollo già assegnato alla fattura, n. prot. assegnato: " + oldProtNum + " (RetVal = -3)");
                    Trace.WriteLine("InvoiceConnect - Protocollo già assegnato alla fattura, n. prot. assegnato: " + oldProtNum + " (RetVal = -3).");
                    return (-3);
                }
            }
            fldVal = res[0].GetFieldValue("STATOFAT", false);
            if(fldVal != null)
            {
                try
                {
                    oldStato = Convert.ToString(fldVal).Trim();
                }
                catch(Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dello stato della fattura: " + ex.Message + ".");
                    Trace.WriteLine("InvoiceConnect - Eccezione in lettura dello stato della fattura: " + ex.Message + ".");
                    oldStato = "00000000";
                }
            }
            // An existing movco number does not block the call; it is only logged and is
            // overwritten by the update below.
            fldVal = res[0].GetFieldValue("NUMMOVCO", false);
            if(fldVal != null)
            {
                string oldNumMovCo = "";
                try
                {
                    oldNumMovCo = Convert.ToString(fldVal).Trim();
                }
                catch(Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura del valore del campo nummovco: " + ex.Message + ".");
                    Trace.WriteLine("InvoiceConnect - Eccezione in lettura del valore del campo nummovco: " + ex.Message + ".");
                    oldNumMovCo = "";
                }
                if(!String.IsNullOrEmpty(oldNumMovCo))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Numero movco già attribuito alla fattura: " + oldNumMovCo + ", si cambia con: " + numMovCo + " e si procede.");
                    Trace.WriteLine("InvoiceConnect - Numero movco già attribuito alla fattura: " + oldNumMovCo + ", si cambia con: " + numMovCo + " e si procede.");
                }
            }
            // A conversion failure on the header id returns -2, because the id is needed for both
            // the duplicate check and the update condition.
            fldVal = res[0].GetFieldValue("IDTESTATA", false);
            if (fldVal != null)
            {
                try
                {
                    idTestata = Convert.ToString(fldVal).Trim();
                }
                catch (Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dell'id della fattura: " + ex.Message + ".");
                    Trace.WriteLine("InvoiceConnect - Eccezione in lettura dell'id della fattura: " + ex.Message + ".");
                    idTestata = "";
                    return (-2);
                }
            }
            fldVal = null;
            List<DBTableObj> res2 = null;
            // The current header is excluded, so assigning the same movco again to the same
            // invoice passes; for example, numMovCo "123" and id 45 give NUMMOVCO = '123' AND
            // IDTESTATA <> 45 AND STATO = 'S'.
            string condition = "NUMMOVCO = '" + numMovCo.Replace("'", "''") + "' AND IDTESTATA <> " + idTestata + " AND STATO = 'S'";
            res2 = MainDllUtl.dataModule.dbTableTestaXml.Select(condition, false, null);
            if(res2 != null && res2.Count > 0)
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Numero di Movco " + numMovCo + " già assegnato ad altra fattura nel db (RetVal = -5)");
                Trace.WriteLine("InvoiceConnect - Numero di Movco " + numMovCo + " già assegnato ad altra fattura nel db (RetVal = -5)");
                return (-5);
            }
            // The row returned by Select is given the header table's name and connection so that
            // it can run its own Update against that table.
            res[0].TableName = MainDllUtl.dataModule.dbTableTestaXml.TableName;
            res[0].dbConnection = MainDllUtl.dataModule.dbTableTestaXml.dbConnection;
            res[0].ClearAllFieldsValue();
            res[0].SetFieldValue("NUMMOVCO", numMovCo);
            res[0].SetFieldValue("NUMPROT", numProt);
            res[0].SetFieldValue("DATAPROT", dataProt);
            res[0].SetFieldValue("REGIVA", regIva);
            // The new status is the old one with the Contabilizzata position switched on; the old
            // value is kept for the history row.
            string newStato = InvoiceStatus.SetStatus(oldStato, InvoiceStatus.ValoreStato.SetOn, InvoiceStatus.StatoFatturaIndex.Contabilizzata);
            res[0].SetFieldValue("STATOFAT", newStato);
            // The header update and the history insert share this transaction, so both are
            // committed together or both are rolled back.
            IDbTransaction dTrans = MainDllUtl.dataModule.dbTableTestaXml.dbConnection.StartTransaction();
            bool bErr = false;
            // A negative result from Update means failure; the update is limited to the single
            // header found above.
            if (res[0].Update("IDTESTATA = " + idTestata, dTrans) < 0)
            {
                bErr = true;
            }
            else
            {
                // The new history row id is drawn inside the same transaction as the update and
                // insert.
                double newIdRiga = MainDllUtl.dataModule.GetNumber(1, dTrans);
                MainDllUtl.dataModule.dbTableRigheXml.ClearAllFieldsValue();
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", newIdRiga);
                // The history row keeps the status before and after this operation, so the change
                // can be traced.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", oldStato);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", newStato);
                // The operation code is written as two uppercase hex digits, so an enum value of
                // 10 would be stored as "0A".
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.Contabilizzazione).ToString("X2"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                // The history row stores no file content: FILEXML gets a single zero byte and
                // NOMEZIP a single space instead of empty values.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Fattura contabilizzata correttamente");
                // Both the operating user and the record user are taken from the configured user
                // of the data module.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTE", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                if (MainDllUtl.dataModule.dbTableRigheXml.Insert(dTrans) < 0)
                    bErr = true;
            }
            // Either failed step rolls back the header update too; the last SQL error from the
            // data module is logged before returning -4.
            if(bErr)
            {
                MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DoRollBack(ref dTrans);
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                Trace.WriteLine("InvoiceConnect - Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4).");
                return (-4);
            }
            // The commit happens before the grid refresh, so the refreshed grid reads the
            // committed data and a refresh failure cannot undo the write.
            MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DoCommit(ref dTrans);
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Aggiornamento testata ed inserimento riga completati con successo");
            Trace.WriteLine("InvoiceConnect - Aggiornamento testata ed inserimento riga completati con successo.");
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Inizio fase refresh griglia");
            try
            {
                MainForm form = null;
                Control ctl = null;
                // Each stored window handle is resolved to its control; Control.FromHandle gives
                // null for handles with no live control, and those are skipped.
                foreach (IntPtr p in openForm)
                {
                    ctl = Control.FromHandle(p);
                    if (ctl == null)
                    {
                        Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Handle non valido : " + p.ToString());
                        continue;
                    }
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Verifica form : tipo = " + ctl.GetType().ToString());
                    // The check is on the exact type, so a form derived from MainForm would be
                    // skipped; only forms opened on the received-invoices menu have their grid
                    // refreshed.
                    if (ctl.GetType() == typeof(MainForm))
                    {
                        form = (MainForm)Control.FromHandle(p);
                        if (form.MenuId == (int)MainForm.Menu.FATTURE_RIC)
                        {
                            form.RefreshGrid();
                            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Refresh griglia fatture eseguito con successo");
                            Trace.WriteLine("InvoiceConnect - Refresh griglia fatture eseguito con successo.");
                        }
                    }
                    else
                    {
                        Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Form skipped ");
                    }
                }
            }
            catch (Exception ex)
            {
                // A refresh failure is reported to the user with a hint to reapply the filter, but
                // the call still returns 0 because the data is already committed.
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Eccezione refresh della griglia delle fatture: " + ex.Message);
                Trace.WriteLine("InvoiceConnect - Eccezione refresh della griglia delle fatture: " + ex.Message);
                WinControl.DPMessage("Premere il tasto <Applica filtro> per aggiornare la lista delle fatture.", "Fattura Elettronica Pro");
            }
            // Reached after a successful commit, whether or not any grid was found or refreshed.
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.DEBUG, "Esecuzione terminata con successo (RetVal = 0)");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] InvoiceConnect - Esecuzione terminata con successo (RetVal = 0).");
            return (0);
        }
    }
}
