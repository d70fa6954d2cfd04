/*
 * Links a single order header row in the NSO table to a document number and protocol data passed
 * in as an XML string, and returns an integer status code. The parameters are parsed first. Header
 * rows are then looked up by endpoint type, endpoint, order number and order date. When nothing
 * matches and SHOW is "S", a manual association dialog opens. When exactly one row matches and
 * protocol data is present, the row is updated, UPDCOUNT is incremented and a history row is
 * inserted into the XML rows table, all in one transaction that is rolled back as a whole on any
 * failure. Both table objects on the shared data module are cleared before they are filled.
 */
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Logger;
using System;
using System.Data;
using System.Windows.Forms;
using System.Xml;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainDll
    {
        /// <summary>
        /// Returns 0 after a committed update. Otherwise it returns the parameter error codes, -11
        /// for a duplicated or rejected order, -10 or -9 when there is nothing to write, -3 when a
        /// protocol is already set, -1 when IDTESTATA is unreadable, -2 when nothing matched and no
        /// dialog is allowed, -4 when a write fails, or the dialog's own result. A parentHandle of
        /// 0 leaves the dialog without a parent window.
        /// </summary>
        public static int OrderConnect(string parameter, UInt32 parentHandle = 0)
        {
            string tdocnum, numprotoc, dataprotoc, tipoprotoc, numNSO, dataNSO, endpointSchema, endpointIPA;
            Boolean Show;
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inizio esecuzione");
            // controlla se la stringa di parametro non è nulla
            if (String.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Stringa xml dei parametri nulla (RetVal = -1101)");
                return FncRetCodeClass.EmptyParameterString;
            }
            // prova a leggere i parametri
            tdocnum = numprotoc = dataprotoc = tipoprotoc = numNSO = dataNSO = endpointSchema = endpointIPA = "";
            Show = false;
            var xmlDocument = new XmlDocument();
            try
            {
                // A malformed string makes LoadXml throw, and the catch below turns that into
                // ErrorReadingParameterString. Every element is optional, and a missing one yields
                // an empty string, so <PARAM><NUM> X </NUM></PARAM> gives tdocnum "X" and leaves
                // the rest empty.
                xmlDocument.LoadXml(parameter);
                var xmlNode = xmlDocument.SelectSingleNode("/PARAM/NUM");
                tdocnum = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/PNUM");
                numprotoc = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/PDAT");
                dataprotoc = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/TPROT");
                tipoprotoc = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/EPSC");
                endpointSchema = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/EPIPA");
                endpointIPA = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/NUMNSO");
                numNSO = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/DTNSO");
                dataNSO = xmlNode == null ? "" : xmlNode.InnerText.Trim();
                xmlNode = xmlDocument.SelectSingleNode("/PARAM/SHOW");
                // Only an exact "S" after trimming enables the dialog, so "s" or "SI" leave Show
                // false.
                Show = xmlNode == null ? false : xmlNode.InnerText.Trim().Equals("S");
            }
            catch (Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dei parametri: " + ex.Message);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Param: " + parameter + " (RetVal = -1100)");
                return FncRetCodeClass.ErrorReadingParameterString;
            }
            // verificate le condizioni per aver almeno tutti i dati per fare un update della riaga nso 
            Boolean updateData = !String.IsNullOrEmpty(numprotoc) && !String.IsNullOrEmpty(dataprotoc) &&
                                !String.IsNullOrEmpty(tipoprotoc) && !String.IsNullOrEmpty(tdocnum);

            // idTestata stays empty unless a single matching order provides one.
            string idTestata = "", stato = "";
            // azzera i campi della tabella nso
            MainDllUtl.dataModule.dbTableTestaNso.ClearAllFieldsValue();
            // apre flusso su TESTADOCNSO
            var dataCursor = MainDllUtl.dataModule.dbTableTestaNso.Select2("ENDPTYPE = '" + endpointSchema.Replace("'", "''") + "' AND ENDPOINT = '" + endpointIPA.Replace("'", "''") + "' AND NUMORD = '" + numNSO.Replace("'", "''") + "' AND DATAORD = '" + dataNSO.Replace("'", "''") + "'");
            // trovato un record con i parametri passati
            if (!dataCursor.Eof)
            {
                // verifica che l'ordine non sia duplicato nel db
                if (dataCursor.retList.Count != 1)
                {
                    // More than one row matched the four lookup values. The message rearranges
                    // dataNSO from year-month-day digits into day/month/year by taking characters
                    // 6–7, 4–5 and 0–3. This check runs before the query-mode exit, so duplicates
                    // return -11 even without protocol data.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Ordine " + numNSO + " del " + dataNSO.Substring(6, 2) + "/" + dataNSO.Substring(4, 2) + "/" + dataNSO.Substring(0, 4) + " (IPA " + endpointSchema + ":" + endpointIPA + ") duplicato nel db (RetVal = -2)");
                    return -11;
                }
                // se la funzione è stata chiamata senza i dati di protocollo (query) esce senza fare Update
                if (!updateData)
                { 
                    // Without NUM, PNUM, PDAT and TPROT the call is only a lookup, so a single
                    // match returns -10 and the row is left untouched.
                    return -10;
                }
                // legge il numero di protocollo associato all'ordine
                object s = dataCursor.GetCurrentItem().GetFieldValue("NUMPROT");
                // A non-blank NUMPROT means the order is already linked, so the call stops with
                // -3. A null or blank value lets it go on.
                if (s != null)
                {
                    try
                    {
                        // è stato trovato il numero di protocollo, esce
                        if (!String.IsNullOrEmpty(s.ToString().Trim()))
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Numero protocollo già assegnato alla all'ordine, n. assegnato: " + s.ToString().Trim() + " (RetVal = -3)");
                            return -3;
                        }
                    }
                    catch (Exception e)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura numero protocollo : " + e.Message + ".");
                        return -3;
                    }
                }
                // A NUMTEDOC that is already set does not stop the call. It is only logged and
                // then overwritten by the update below, and a read error here is logged without
                // returning.
                s = dataCursor.GetCurrentItem().GetFieldValue("NUMTEDOC");
                if (s != null)
                {
                    try
                    {
                        if (!String.IsNullOrEmpty(Convert.ToString(s).Trim()))
                        {
                            // previsto un aggiornamento del tesdocum del campo NUMERO anche se gia valorizzato, quindi solo scrive in log
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Numero tesdocum già attribuito all'ordine " + Convert.ToString(s).Trim() + ", si cambia con: " + tdocnum + " e si procede.");
                        }
                    }
                    catch (Exception e)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura del valore del campo tesdocum.numero : " + e.Message + ".");
                    }
                }
                try
                {
                    // IDTESTATA is required, because it keys the update, the UPDCOUNT statement
                    // and the history row. A null field value makes ToString throw, and the catch
                    // then returns -1, the same as a blank value.
                    idTestata = dataCursor.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim();
                    if (String.IsNullOrEmpty(idTestata))
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Letto valore del campo idtestata nullo");
                        return (-1);
                    }
                }
                catch (Exception e)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura del valore del campo idtestata : " + e.Message + ".");
                    return (-1);
                }
                try
                {
                    stato = dataCursor.GetCurrentItem().GetFieldValue("STATOORD").ToString().Trim();
                    // controlla se è un ordine modificato, annullato o di cancellazione
                    if (!String.IsNullOrEmpty(stato))
                    {
                        // The status is tested at its eighth character (index 7). '5', '1' or 'A'
                        // reject the link with -11, while any other character, or an empty status,
                        // lets it go ahead.
                        if (stato[7] == '5' || stato[7] == '1' || stato[7] == 'A')
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Ordine " + numNSO + " del " + dataNSO.Substring(6, 2) + "/" + dataNSO.Substring(4, 2) + "/" + dataNSO.Substring(0, 4) + " (IPA " + endpointSchema + ":" + endpointIPA + ") risulta modificato, annullato o di cancellazione. Operazione di associazione a documento OBVARIX fallita.");
                            return -11;
                        }
                    }
                }
                catch (Exception e)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in fase di lettura del valore del campo statoord : " + e.Message + ".");
                    // After a read failure the link still goes ahead, and the history row then
                    // stores an empty status in STATOFAT and STATOFAT2.
                    stato = "";
                }
            }
            // non trovato nessun ordine 
            else
            {
                // se non ci sono i dati di protocollo nei parametri e non si chiama l'apertura form esce senza fare
                if (!updateData && !Show) return -9;
                // The dialog is reached only when no row matched. When Show is false here,
                // updateData is true and the call returns -2.
                if (Show)
                {
                    // non trovato, chiama il form di associazione manuale
                    COrderNSOAssociation nsoFilter = new COrderNSOAssociation();
                    // The filter passes the document, protocol and endpoint values to the dialog.
                    // The order number and order date are not copied onto it.
                    nsoFilter.tdocnum = tdocnum;
                    nsoFilter.tipoprotoc = tipoprotoc;
                    nsoFilter.numprotoc = numprotoc;
                    nsoFilter.dataprotoc = dataprotoc;
                    nsoFilter.endpointSchema = endpointSchema;
                    nsoFilter.endpointIPA = endpointIPA;
                    var form = new FormAssociaOrdineNSO(MainDllUtl.dataModule, nsoFilter);
                    if(parentHandle > 0)
                    {
                        // Places the dialog's window under the caller's window when a handle is
                        // supplied. Reading form.Handle creates the window before ShowDialog is
                        // called.
                        SetParent(form.Handle, new IntPtr(parentHandle));
                    }
                    form.ShowDialog();
                    // RetVal is read before Dispose, because the form cannot be used afterwards.
                    var retVal = form.RetVal;
                    form.Dispose();
                    form = null;
                    // The dialog links the order the user picks itself (its fields, UPDCOUNT and
                    // the history row), so its RetVal is the outcome: 0 linked, or a negative
                    // code when it failed or was cancelled.
                    return retVal;
                }
                else
                {
                    // mancato aggancio
                    return -2;
                }
            }
            // manca il dato idtestata, esce
            if (String.IsNullOrEmpty(idTestata))
            {
                return 0;
            } // effettua update dei dati della riga nso e aggiornamento stato testata nso
            // Clears the field values left from the lookup, so only the five values set next are
            // staged for the update.
            MainDllUtl.dataModule.dbTableTestaNso.ClearAllFieldsValue();
            // The stored status becomes the fixed value "00000006". Its eighth character, '6', is
            // not among those rejected by the check above.
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("STATOORD", "00000006"); 
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("NUMTEDOC", tdocnum);            
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("TIPOPROT", tipoprotoc);
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("NUMPROT", numprotoc);
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("DATAPROT", dataprotoc);
            // The header update, the UPDCOUNT increment and the history insert all share this
            // transaction, so either all three commit or all are rolled back.
            IDbTransaction dbTransaction = MainDllUtl.dataModule.dbTableTestaNso.dbConnection.StartTransaction();
            // A return of 0 counts as success here. idTestata is placed unquoted in the WHERE
            // clause.
            if (MainDllUtl.dataModule.dbTableTestaNso.Update("IDTESTATA = " + idTestata, dbTransaction) == 0)
            {
                //Increment Updatecount
                if (MainDllUtl.dataModule.dbTableTestaNso.ExecuteNoQuery("UPDATE " + MainDllUtl.dataModule.dbTableTestaNso.TableName.ToUpper() + " SET UPDCOUNT = UPDCOUNT + 1 WHERE IDTESTATA = " + idTestata, true, dbTransaction) != 0)
                {
                    // A failed increment rolls back the header update made just before it.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                    MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dbTransaction);
                    return -4;
                }
                // The history row's IDRIGA comes from GetNumber, called inside the same
                // transaction.
                double riga = MainDllUtl.dataModule.GetNumber(1, dbTransaction);
                MainDllUtl.dataModule.dbTableRigheXml.ClearAllFieldsValue();
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestata);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", riga);
                // Stores the status read before this change, or an empty string if reading the
                // status failed.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", stato);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", stato);
                // The operation code is the enum's integer value written as two uppercase hex
                // digits, so a value of 10 is stored as "0A".
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.AssociazioneNSO).ToString("X2"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                // Time is written with milliseconds, for example "14:05:09.123". DATA, ORA and
                // ULT_AGG each read the clock separately.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                // FILEXML receives a one-byte array rather than XML content. NOMEXML and IDNEMAIL
                // are empty, and NOMEZIP is a single space.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Ordine registrato correttamente");
                // The same configured user is written to both UTENTEOP and UTENTE.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTE", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                // The commit happens only after the insert succeeds. Both commit and rollback go
                // through the header table's connection, which opened the transaction.
                if (MainDllUtl.dataModule.dbTableRigheXml.Insert(dbTransaction) == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento dati eseguito.");
                    MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoCommit(ref dbTransaction);
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                    MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dbTransaction);
                    return -4;
                }
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dbTransaction);
                return -4;
            }
            // Reached only after the commit at the end of the successful write path.
            return 0;
        }
    }
}
