/*
 * Detaches an NSO order header from its protocol data, driven by an XML parameter string. The
 * header row is found either by an alternative document number or by order number, date, endpoint
 * type and endpoint, always restricted to STATO = 'S'. Its status is read and may be reset. The
 * protocol fields are blanked. In one transaction the header is updated, its UPDCOUNT is
 * incremented and a history row is inserted into the XML-rows table. Any failed database step
 * rolls back the transaction and returns -4.
 */
using System;
using System.Data;
using System.IO;
using System.Xml;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;
using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;
using AlmeDex.OBVARIX.Logger;


namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public partial class MainDll
    {
       

        /// <summary>
        /// Returns 0 on success. Failures return a negative code: the FncRetCodeClass constants for
        /// an empty or unparsable parameter, -1 for missing keys, -2 for no match or several
        /// matches, -3 for an unreadable IDTESTATA and -4 for a database failure. The parameter
        /// must be XML with a PARAM root. Absent child nodes read as empty strings, not as errors.
        /// </summary>
        public static int OrderDisconnect(string parameter)
        {
            string endpPiva = "";
            string endType = "";
            string numeroOrdine = "";
            string dateOrdine = "";
            string statoOrdineOriginaleNSO = "";
            string idTestataNSO = "";
            string numteDoc = "";

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUGINFO, "Inizio esecuzione");

            if (string.IsNullOrEmpty(parameter))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Stringa xml dei parametri nulla (RetVal = -1101)");
                return FncRetCodeClass.EmptyParameterString;
            }


            XmlDocument readXmlParams = new XmlDocument();

            try
            {
                readXmlParams.LoadXml(parameter);

                XmlNode xNode = readXmlParams.SelectSingleNode("/PARAM/NORD");
                numeroOrdine = (xNode != null ? xNode.InnerText.Trim(): "");

                xNode = readXmlParams.SelectSingleNode("/PARAM/DTORD");
                dateOrdine = (xNode != null ? xNode.InnerText.Trim(): "");

                xNode = readXmlParams.SelectSingleNode("/PARAM/ENDPSCH");
                endType = (xNode != null ? xNode.InnerText.Trim() : "");

                xNode = readXmlParams.SelectSingleNode("/PARAM/ENDPIPA");
                endpPiva = (xNode != null ? xNode.InnerText.Trim() : "");

                //SENEZIONE - NUMERO DOCUMENTO ALTERNATIVO
                xNode = readXmlParams.SelectSingleNode("/PARAM/NUM");
                numteDoc = (xNode != null ? xNode.InnerText.Trim(): "");
            }
            catch (Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dei parametri: " + ex.Message);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Param: " + parameter);
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -1100)");
                return FncRetCodeClass.ErrorReadingParameterString;
            }

            // The check is nested, so the call goes on when all four order keys are present or
            // when NUM is given. For example, NORD alone plus NUM "A1" passes, while NORD alone
            // without NUM returns -1.
            if (numeroOrdine.Length == 0 || dateOrdine.Length == 0 || endType.Length == 0 || endpPiva.Length == 0)
                if (numteDoc.Length == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Uno o più valori di senezione nullo (RetVal = -1)");
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -1)");
                    return -1;
                }

            // A non-empty NUM takes precedence, even when all four order keys were also supplied.
            // Single quotes in each value are doubled before being concatenated into the filter,
            // so O'K becomes O''K inside the literal.
            CDataCursor cInvMaster = (!string.IsNullOrEmpty(numteDoc)) ? MainDllUtl.dataModule.dbTableTestaNso.Select2("NUMTEDOC = '" + numteDoc.Replace("'", "''") + "' AND STATO = 'S'", null, false) : MainDllUtl.dataModule.dbTableTestaNso.Select2("NUMORD = '" + numeroOrdine.Replace("'", "''") + "' AND DATAORD = '" + dateOrdine.Replace("'", "''") + "'" + "AND ENDPTYPE = '" + endType.Replace("'", "''") + "' AND ENDPOINT = '" + endpPiva.Replace("'", "''") + "' AND STATO = 'S'", (string)null, false);

            if (cInvMaster.Eof)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Ordine NSO non trovato nel db");
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -2)");
                return -2;
            }

            // A match on the filter must be unique. Several rows with STATO = 'S' are treated as
            // an error rather than picking one.
            if (cInvMaster.retList.Count != 1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Riferimenti ordine NSO duplicati nel db");
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -2)");
                return -2;
            }

            object fieldVal = null;
            // If STATOORD is null, the status stays empty and is later written back as an empty
            // string. If it cannot be converted, it falls back to the fixed value set in the catch
            // and the call goes on.
            if ((fieldVal = cInvMaster.GetCurrentItem().GetFieldValue("STATOORD", false)) != null)
            {
                try
                {
                    statoOrdineOriginaleNSO = System.Convert.ToString(fieldVal).Trim();
                }
                catch (System.Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dello stato della fattura: " + ex.Message);
                    statoOrdineOriginaleNSO = "00000000";
                }
            }

            // Unlike the status, a failure to convert IDTESTATA stops the call. The value is
            // concatenated unquoted into the UPDATE and UPDCOUNT statements below.
            if ((fieldVal = cInvMaster.GetCurrentItem().GetFieldValue("IDTESTATA", false)) != null)
            {
                try
                {
                    idTestataNSO = System.Convert.ToString(fieldVal).Trim();
                }
                catch (System.Exception ex)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Eccezione in lettura dell'idtestata dell'ordine NSO : " + ex.Message);
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Esecuzione interrotta  (RetVal = -3).");
                    idTestataNSO = "";
                    return -3;
                }
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUGINFO, "Aggiornamento idtestata: " + idTestataNSO);

            // Clears the table object's field buffer so that the later Update writes only the
            // fields set after this point. The read values come from cInvMaster, not from this
            // buffer, so clearing here does not affect them.
            MainDllUtl.dataModule.dbTableTestaNso.ClearAllFieldsValue();

 

            // FILEXML is cast to byte[] when it is not null. The status adjustment below happens
            // only when this stored XML exists and OpenFile returns 0.
            fieldVal = cInvMaster.GetCurrentItem().GetFieldValue("FILEXML", false);

            if (fieldVal != null)
            {
                XmlReaderClass xmlReader = new XmlReaderClass();

                if (xmlReader.OpenFile(new MemoryStream( (byte[]) fieldVal)) == 0)
                {
                    var tempval = xmlReader.GetNodeValue("*[local-name() = 'Order']/*[local-name() = 'SellerSupplierParty']/*[local-name() = 'Party']/*[local-name() = 'EndpointID']", "", "");
                    if (tempval != null)
                        System.Convert.ToString(tempval).Trim();

                    tempval = xmlReader.GetNodeAttribute("*[local-name() = 'Order']/*[local-name() = 'SellerSupplierParty']/*[local-name() = 'Party']/*[local-name() = 'EndpointID']", "schemeID", "", "");
                    if (tempval != null)
                        System.Convert.ToString(tempval).Trim();

                    // The Length > 7 guard avoids indexing a short or empty status. For example,
                    // "00000016" has '6' at index 7 and is replaced with "00000003", while
                    // "00000012" is kept as is.
                    if (statoOrdineOriginaleNSO.Length > 7 && statoOrdineOriginaleNSO[7] == '6')
                        statoOrdineOriginaleNSO = "00000003";
                }

            }

            // These fields are written to the buffer and persisted by the Update on IDTESTATA
            // below. The protocol number, type and date and the alternative document number are
            // all set to empty strings.
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("STATOORD", statoOrdineOriginaleNSO);

            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("NUMTEDOC", "");
            
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("TIPOPROT", "");
            
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("NUMPROT", "");
            
            MainDllUtl.dataModule.dbTableTestaNso.SetFieldValue("DATAPROT", "");
           
            IDbTransaction dataTransaction = MainDllUtl.dataModule.dbTableTestaNso.dbConnection.StartTransaction();

            // Update and Insert report success with 0. ExecuteNoQuery is treated as failed when it
            // returns non-zero. Each of the three failure branches rolls back the same transaction
            // before returning -4.
            if (MainDllUtl.dataModule.dbTableTestaNso.Update(string.Concat("IDTESTATA = ", idTestataNSO), dataTransaction) == 0)
            {
                // The counter is raised with a separate statement in the same transaction, so it
                // is committed or rolled back together with the field update and the history row.
                if (MainDllUtl.dataModule.dbTableTestaNso.ExecuteNoQuery("UPDATE " + MainDllUtl.dataModule.dbTableTestaNso.TableName.ToUpper() + " SET UPDCOUNT = UPDCOUNT + 1 WHERE IDTESTATA = " + idTestataNSO, true, dataTransaction) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                    MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dataTransaction);
                    return -4;
                }

                // The new row id is obtained inside the transaction, before any field of the
                // history row is set.
                double idRiga = MainDllUtl.dataModule.GetNumber(1, dataTransaction);

                MainDllUtl.dataModule.dbTableRigheXml.ClearAllFieldsValue();
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDTESTATA", idTestataNSO);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDRIGA", idRiga);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT", statoOrdineOriginaleNSO);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("STATOFAT2", statoOrdineOriginaleNSO);
                // Formats the operation enum as two uppercase hexadecimal digits; for example, a
                // value of 10 would be stored as "0A".
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.DisassociazioneNSO).ToString("X2"));

                
                // Date and time come from separate DateTime.Now calls. DATA is stored as yyyyMMdd
                // and ORA is stored with milliseconds, as in 14:03:07.125.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                // No XML document belongs to this history entry. A one-byte zero array and a
                // single space fill FILEXML and NOMEZIP instead of leaving them unset.
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Dati protocollo OBVARIX rimossi correttamente");
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTEOP", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("UTENTE", MainDllUtl.dataModule.ConfigData.User);
                MainDllUtl.dataModule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));

                // The commit happens only here, after the header update, the counter increment and
                // the history insert have all succeeded. Otherwise none of them is kept.
                if (MainDllUtl.dataModule.dbTableRigheXml.Insert(dataTransaction) == 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUGINFO, "Aggiornamento dati eseguito.");
                    MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoCommit(ref dataTransaction);
                }
                else
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                    MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dataTransaction);
                    return -4;
                }
            }
            else //errore sql aggiorna stato
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento dei dati fallito: " + MainDllUtl.dataModule.lastSqlError + " (RetVal = -4)");
                MainDllUtl.dataModule.dbTableTestaNso.dbConnection.DoRollBack(ref dataTransaction);
                return -4;
            }


            // Reached only after a successful commit. The early-return branches never start the
            // transaction, so no rollback is needed there.
            return 0;
        }
    }
}
