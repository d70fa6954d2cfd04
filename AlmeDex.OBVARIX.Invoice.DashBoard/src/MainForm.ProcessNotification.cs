/*
 * Processes one received invoice notification. It reads the NOTEXML record, rewrites an EC record
 * as NE with its outcome stored, finds the TESTAXML invoice header or headers the notification
 * refers to, and recomputes the invoice status string. For each header it writes the new status, a
 * RIGHEXML log row and the notification's processed state in one transaction. Field values are
 * staged on the data module's shared table objects between SetFieldValue and Update or Insert, and
 * the header lookups go through MainDllUtl.dataModule rather than dmodule. The counters and the
 * report list are passed by reference, so a caller can run this over many notifications and sum
 * the results.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using DevExpress.XtraEditors;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraCharts;

using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.DashBoard.Common;

using AlmeDex.OBVARIX.Invoice.DashBoard.Utilities;

namespace AlmeDex.OBVARIX.Invoice.DashBoard {
    public partial class MainForm : RibbonForm {
        /// <summary>
        /// Makes a value fit inside a single-quoted SQL literal by doubling each quote, so a'b
        /// becomes a''b; null becomes an empty string. It is applied to file names taken from
        /// records before they are spliced into WHERE clauses.
        /// </summary>
        private static string EscapeSqlLiteral(string value) {
            return (value == null ? "" : value.Replace("'", "''"));
        }

        /// <summary>
        /// idnotif goes unquoted and unescaped into IDNOTIF filters, so it must be a bare numeric
        /// key; dataric and descrnotif only label log lines and report entries. totElaborate rises
        /// once per call, while totErrori rises once per failing step, and for a zip notification
        /// once per failing file, so over a run it can exceed totElaborate. A zip notification
        /// whose name matches no sent invoice adds no report entry and no error.
        /// </summary>
        public void ElaboraNotifica(string idnotif, string dataric, string descrnotif, ref int totElaborate, ref int totErrori, ref List<CNotificaReport> notifReport) {
            int idriga = 0;
            bool isZipFile = false;
            // The notification file name. For EC records it is rewritten to its NE form, and its
            // underscore-separated parts drive the invoice lookups below.
            string nomeXml = "";
            string idHub = "";
            string codNotif = "";
            // When non-empty, it names the invoice file directly and takes priority over the name
            // built from nomeXml.
            string ftXmlName = "";
            string idSDI = "";

            // The raw notification XML, loaded only for EC records; it stays empty in every other
            // case.
            byte[] fileXml = new byte[0];
            // The invoice file names to process: one entry for a single notification, or one per
            // matching row for a zip notification.
            List<string> filelist = new List<string>();

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Inizio funzione");
            // Counted before any check, so notifications that fail still count as processed.
            totElaborate++;

            dmodule.ClearAllTableData();
            // Only the current item is read below; with several matching rows, the first one the
            // cursor yields is used.
            CDataCursor cursor = dmodule.dbTableNoteXml.Select2("IDNOTIF = " + idnotif, null, true);
            // A missing record ends the call at once with one failing report entry and one error.
            if (cursor.Eof) {
                notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Record della notifica non trovato.", "", "", ""));
                totErrori++;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Record della notifica non trovato (dt. " + dataric + " tipo " + descrnotif + ")");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Record della notifica non trovato (dt. " + dataric + " tipo " + descrnotif + ")");
                return;
            }

            #region Lettura del record della notifica
            try {
                // IDRIGA points to the notification's own RIGHEXML row, which serves both as the
                // source of the EC body and as the place where the EC outcome is stored.
                idriga = Convert.ToInt32(cursor.GetCurrentItem().GetFieldValue("IDRIGA", false));
                ftXmlName = cursor.GetCurrentItem().GetFieldValue("FTXMLNAME", false).ToString().Trim();
                idHub = cursor.GetCurrentItem().GetFieldValue("FTIDHUB", false).ToString().Trim();
                codNotif = cursor.GetCurrentItem().GetFieldValue("CODNOTIF", false).ToString().Trim();
                nomeXml = cursor.GetCurrentItem().GetFieldValue("NOMEXML", false).ToString().Trim();
                // Only S, in any case, marks a zip notification; any other value, including blank,
                // gives false.
                isZipFile = (cursor.GetCurrentItem().GetFieldValue("ISZIPFILE", false).ToString().ToUpper().Equals("S") ? true : false);
                idSDI = cursor.GetCurrentItem().GetFieldValue("IDSDI", false).ToString().Trim();
                // Only EC records need their XML body, which is parsed below for the outcome code.
                // If no RIGHEXML row matches, fileXml stays empty.
                if (codNotif.ToUpper().Equals("EC")) {
                    CDataCursor cursor2 = dmodule.dbTableRigheXml.Select2("IDRIGA = " + idriga.ToString(), null, false);
                    if (!cursor2.Eof) {
                        fileXml = (byte[])cursor2.GetCurrentItem().GetFieldValue("FILEXML", false);
                    }
                }
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - isZipFile: " + (isZipFile ? "true" : "false"));
            } catch (Exception ex) {
                notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore lettura dati (idriga): " + ex.Message, "", "", ""));
                totErrori++;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Errore lettura dati (idriga): " + ex.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Errore lettura dati (idriga): " + ex.Message);
                return;
            }
            #endregion

            // EC records are renamed to NE before the invoice lookup, so the loop below sees NE as
            // the third name part and handles them through the NE outcome branch. codNotif itself
            // keeps the value EC.
            if (codNotif.ToUpper().Equals("EC")) {
                #region Correzioni per le notifiche "EC"
                //  - modifica tipo in "NE" nome file notifica
                //  - modifica dati testata notifica
                //  - aggiornamento riga di log con l'esito "EC01" o "EC02"
                try {
                    // For example, X_Y_EC_001.xml becomes X_Y_NE_001.xml. The replacement is
                    // case-sensitive and needs the underscores on both sides.
                    nomeXml = nomeXml.Replace("_EC_", "_NE_");
                } catch (Exception ex) {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Eccezione replace EC->NE: " + ex.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Eccezione replace EC->NE: " + ex.Message);
                }

                // Stays empty when the XML cannot be opened or read. The annotation written below
                // is then just Esito:, and the NE branch later changes no delivery flag.
                string esito = "";
                try  {
                    MemoryStream fs = new MemoryStream(fileXml);
                    XmlReaderClass xmlReader = new XmlReaderClass();
                    // A zero return from OpenFile is treated as success; for any other value the
                    // outcome stays empty.
                    if (xmlReader.OpenFile(fs) == 0) {
                        // Reads the outcome code under EsitoCommittente/Esito; the NE branch later
                        // acts only on EC01 or EC02.
                        esito = xmlReader.GetNodeValue("EsitoCommittente/Esito", "", "").ToString().Trim();
                    }
                    fs.Dispose();
                } catch (Exception ex) {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore lettura notifica : " + ex.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - errore lettura notifica : " + ex.Message);
                }

                bool error = false;
                // Both updates share this transaction, so the renamed notification and its stored
                // outcome are committed together or not at all.
                IDbTransaction itran = dmodule.dbTableNoteXml.dbConnection.StartTransaction();
                try {
                    dmodule.dbTableNoteXml.ClearAllFieldsValue();
                    dmodule.dbTableNoteXml.SetFieldValue("NOMEXML", nomeXml);
                    dmodule.dbTableNoteXml.SetFieldValue("CODNOTIF", "NE");
                    // The description comes from the NE entry of InvoiceStatus.Notifications,
                    // matching the new code.
                    dmodule.dbTableNoteXml.SetFieldValue("TIPONOTIF", InvoiceStatus.Notifications["NE"].Description);
                    dmodule.dbTableNoteXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                    dmodule.dbTableNoteXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                    dmodule.dbTableNoteXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                    // Update and Insert are treated as successful only when they return zero,
                    // throughout this method. Any other value sets error, and the transaction is
                    // rolled back below.
                    if (dmodule.dbTableNoteXml.Update("IDNOTIF = " + idnotif, itran) == 0) {
                        dmodule.dbTableRigheXml.ClearAllFieldsValue();
                        dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", nomeXml);
                        // The outcome is stored as Esito:<code> on the notification's own row. The
                        // NE branch in the loop reads it back by IDRIGA and compares it exactly
                        // with Esito:EC01 and Esito:EC02.
                        dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Esito:" + esito);
                        dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                        dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                        dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                        if (dmodule.dbTableRigheXml.Update("IDRIGA = " + idriga.ToString(), itran) == 0) {
                            // The commit happens only after both updates have returned zero.
                            dmodule.dbTableNoteXml.dbConnection.DoCommit(ref itran);
                        } else {
                            error = true;
                        }
                    } else {
                        error = true;
                    }
                } catch (Exception ex1) {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Eccezione aggiornamento dati notifica EC->NE: " + ex1.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Eccezione aggiornamento dati notifica EC->NE: " + ex1.Message);
                    dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran);
                    notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore aggiornamento dati notifica EC->NE: " + ex1.Message, "", "", ""));
                    totErrori++;
                    return;
                }
                // A non-zero return from either update ends the call, reporting the data module's
                // last SQL error.
                if (error) {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Errore aggiornamento dati notifica EC->NE: " + dmodule.lastSqlError);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Errore aggiornamento dati notifica EC->NE: " + dmodule.lastSqlError);
                    dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran);
                    notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore aggiornamento dati notifica EC->NE: " + dmodule.lastSqlError, "", "", ""));
                    totErrori++;
                    return;
                }
                #endregion
            }

            #region Lettura lista file da elaborare
            try {
                if (isZipFile) {
                    // Only the first two underscore-separated parts name the zip; for example,
                    // A_B_RC_001.xml gives A_B. A name with no underscore makes fileparts[1]
                    // throw, and the catch below reports it.
                    string[] fileparts = nomeXml.Split(new char[] { '_' });
                    // Joins headers to their log rows on IDTESTATA and keeps only headers in state
                    // S whose log row carries that zip name.
                    string sql = "SELECT " + dmodule.dbJoinTesta_RigheXML.GetFieldListForSelect() + " FROM TESTAXML, RIGHEXML WHERE RIGHEXML.NOMEZIP = '" + EscapeSqlLiteral(fileparts[0]) + "_" + EscapeSqlLiteral(fileparts[1]) + "'" +
                                 " AND TESTAXML.IDTESTATA = RIGHEXML.IDTESTATA AND TESTAXML.STATO = 'S'";
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "jSql: " + sql);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - jSql: " + sql);
                    List<DBTableObj> lobj = dmodule.dbJoinTesta_RigheXML.SelectBySql(sql, true);
                    // A null or empty result leaves filelist empty, so the loop does nothing and
                    // the call ends silently.
                    if (lobj != null) {
                        for (int i = 0; i < lobj.Count; i++) {
                            // Each matching join row adds its TESTAXMLNOMEXML value as one file to
                            // process.
                            filelist.Add(lobj[i].GetFieldValue("TESTAXMLNOMEXML", false).ToString().Trim().Trim());
                        }
                        lobj.Clear();
                    }
                } else {
                    // A single notification refers to one invoice, which is found through the
                    // notification's own name.
                    filelist.Add(nomeXml);
                }
            } catch (Exception ex) {
                notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore lettura dati : " + ex.Message, "", "", ""));
                totErrori++;
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Errore lettura dati: " + ex.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Errore lettura dati: " + ex.Message);
                return;
            }
            #endregion

            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Notifica numero: " + totElaborate.ToString() + " numero file: " + filelist.Count.ToString());
            Trace.WriteLine("[" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") + "] btElaboraNotifica - notifica numero: " + totElaborate.ToString() + " numero file: " + filelist.Count.ToString());
            // Each file gets its own lookup, status change and transaction, so one failing invoice
            // in a zip does not undo the others.
            foreach (string nomeFile in filelist) {
                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Elaborazione file: " + nomeFile);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") + "] btElaboraNotifica - elaborazione file: " + nomeFile);
                string[] fileparts;
                if (isZipFile) {
                    // Zip entries are full invoice file names, so they are looked up directly by
                    // NOMEXML in state S.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Sql : NOMEXML = '" + nomeFile + "' AND STATO = 'S'");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") + "] btElaboraNotifica - sql : NOMEXML = '" + nomeFile + "' AND STATO = 'S'");
                    cursor = dmodule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(nomeFile) + "' AND STATO = 'S'", null, true);
                    // Fixed parts with NS in the type position. The flag logic then reaches the
                    // zip branch, because NS is not NE, and the trace shows NS.
                    fileparts = new string[] { "", "", "NS", "" };
                } else {
                    // The name needs at least three underscore-separated parts: fileparts[2] is
                    // read without a bounds check, and this loop has no catch, so a shorter name
                    // throws out of the method.
                    fileparts = nomeFile.Split(new char[] { '_' });
                    // Type MT, in any case, selects register A, and every other type selects
                    // register V. For example, X_Y_MT_001.xml gives A, and X_Y_RC_001.xml gives V.
                    string tipoReg = (fileparts[2].ToUpper().Trim().Equals("MT") ? "A" : "V");
                    // A non-empty FTXMLNAME from the notification record names the invoice file
                    // directly. Otherwise the first two name parts joined by an underscore are
                    // used.
                    if (!string.IsNullOrEmpty(ftXmlName)) {
                        // The NOMEXML comparison is forced to be case-sensitive only when
                        // ForcedCSinSelect is set and a case-insensitive collation is in use on
                        // SQL Server, MySQL or MariaDB. Every other combination runs the plain
                        // filter.
                        if (MainDllUtl.dataModule.ConfigData.ForcedCSinSelect) {
                            if (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server") ||
                                MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mysql") ||
                                MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mariadb")) {
                                // The collation counts as case-insensitive when its lower-cased
                                // name contains ci.
                                if (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("ci")) {
                                    if (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Database SQL Server CI");
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "NOMEXML = '" + ftXmlName + "' COLLATE " + MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Replace("ci", "cs") + " AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                        // On SQL Server, the database collation with ci replaced
                                        // by cs is applied to the comparison, so
                                        // sql_latin1_general_cp1_ci_as becomes
                                        // sql_latin1_general_cp1_cs_as.
                                        cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(ftXmlName) + "' COLLATE " + MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Replace("ci", "cs") + " AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                                    } else {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Database MySql/MariaDB CI");
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "NOMEXML COLLATE '" + (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("utf") ? "utf8_nopad_bin" : "latin1_general_cs") + "'= '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                        // On MySQL and MariaDB, the column is compared under
                                        // utf8_nopad_bin when the collation name contains utf, and
                                        // under latin1_general_cs otherwise.
                                        cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML COLLATE '" + (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("utf") ? "utf8_nopad_bin" : "latin1_general_cs") + "'= '" + EscapeSqlLiteral(ftXmlName) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                                    }
                                } else {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                    // A case-sensitive collation needs no override, so the plain
                                    // filter already compares the name exactly.
                                    cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(ftXmlName) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                                }
                            } else {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                // Other database systems always get the plain filter, whatever
                                // their collation.
                                cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(ftXmlName) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                            }
                        } else {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                            // Without ForcedCSinSelect, the comparison follows the database's own
                            // collation.
                            cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(ftXmlName) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                        }
                    } else {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Notifica " + fileparts[2].ToUpper().Trim() + " - Sql : NOMEXML = '" + fileparts[0] + "_" + fileparts[1] + "' AND TIPOREG = '" + tipoReg + "' AND STATO = 'S'");
                        // The same collation choice as above, applied to the name built from the
                        // first two parts; for example, X_Y_RC_001.xml is looked up as X_Y.
                        if (MainDllUtl.dataModule.ConfigData.ForcedCSinSelect) {
                            if (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server") ||
                                MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mysql") ||
                                MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mariadb")) {
                                if (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("ci")) {
                                    if (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server")) {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Database SQL Server CI");
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "NOMEXML = '" + fileparts[0] + "_" + fileparts[1] + "' COLLATE " + MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Replace("ci", "cs") + " AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                        cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(fileparts[0]) + "_" + EscapeSqlLiteral(fileparts[1]) + "' COLLATE " + MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Replace("ci", "cs") + " AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                                    } else {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Database MySql/MariaDB CI");
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "NOMEXML COLLATE '" + (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("utf") ? "utf8_nopad_bin" : "latin1_general_cs") + "'= '" + fileparts[0] + "_" + fileparts[1] + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                        cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML COLLATE '" + (MainDllUtl.dataModule.dbTableTestaXml.dbConnection.DBInfo.CollateSeq.ToLower().Contains("utf") ? "utf8_nopad_bin" : "latin1_general_cs") + "'= '" + EscapeSqlLiteral(fileparts[0]) + "_" + EscapeSqlLiteral(fileparts[1]) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                                    }
                                } else {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                    cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(fileparts[0]) + "_" + EscapeSqlLiteral(fileparts[1]) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                                }
                            } else {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                                cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(fileparts[0]) + "_" + EscapeSqlLiteral(fileparts[1]) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                            }
                        } else {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "SELECT * FROM NOTEXML WHERE NOMEXML = '" + ftXmlName + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'");
                            cursor = MainDllUtl.dataModule.dbTableTestaXml.Select2("NOMEXML = '" + EscapeSqlLiteral(fileparts[0]) + "_" + EscapeSqlLiteral(fileparts[1]) + "' AND STATO = 'S' AND TIPOREG = '" + tipoReg + "'", null, false);
                        }
                    }
                }

                // Only the first matching header is used.
                if (!cursor.Eof) {
                    // statofat keeps the status as read, for the log row and the sent check.
                    // statofat2 receives every flag change below and is what gets written to the
                    // header.
                    string statofat = cursor.GetCurrentItem().GetFieldValue("STATOFAT", false).ToString();
                    string statofat2 = statofat;
                    string idHubRec = cursor.GetCurrentItem().GetFieldValue("IDHUB", false).ToString().Trim();
                    // The position in FlagNewValues, advanced in step with FlagToModifyIndex.
                    int appPos = 0;

                    #region Modifica flag stato
                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Tipo notifica: " + fileparts[2].ToUpper() + " (da file name)");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") + "] btElaboraNotifica - tipo notifica: " + fileparts[2].ToUpper() + " (da file name)");
                    // NE includes the EC notifications renamed above. The delivery flag changes
                    // only for the stored outcomes EC01 (negative) and EC02 (positive); any other
                    // annotation leaves the status as read.
                    if (fileparts[2].ToUpper().Equals("NE")) {
                        // Reads back the annotation written by the EC step, through the
                        // notification record's IDRIGA.
                        CDataCursor cursor2 = dmodule.dbTableRigheXml.Select2("IDRIGA = " + idriga.ToString(), null, false);
                        if (!cursor2.Eof) {
                            if (cursor2.GetCurrentItem().GetFieldValue("ANNOTAZIONI", false).ToString().Trim().Equals("Esito:EC01")) {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Notifica NE, esito: EC01");
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") + "] btElaboraNotifica - notifica NE, esito: EC01");
                                statofat2 = InvoiceStatus.SetStatus(statofat2, InvoiceStatus.ValoreStato.Negativo, InvoiceStatus.StatoFatturaIndex.Recapito);
                            } else if (cursor2.GetCurrentItem().GetFieldValue("ANNOTAZIONI", false).ToString().Trim().Equals("Esito:EC02")) {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Notifica NE, esito: EC02");
                                Trace.WriteLine("[" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") + "] btElaboraNotifica - notifica NE, esito: EC02");
                                statofat2 = InvoiceStatus.SetStatus(statofat2, InvoiceStatus.ValoreStato.Positivo, InvoiceStatus.StatoFatturaIndex.Recapito);
                            }
                        }
                    } else if (isZipFile) {
                        // Zip notifications only mark transmission as positive, whatever their
                        // type.
                        statofat2 = InvoiceStatus.SetStatus(statofat2, InvoiceStatus.ValoreStato.Positivo, InvoiceStatus.StatoFatturaIndex.Trasmissione);
                    } else {
                        bool doModifica = true;
                        // AT applies its flag changes only when the transmission flag is currently
                        // 4, 7 or 1; for any other value the status stays as read.
                        if (fileparts[2].Trim().ToUpper().Equals("AT")) {
                            doModifica = ( (InvoiceStatus.GetStatus(statofat2, InvoiceStatus.StatoFatturaIndex.Trasmissione) == '4') ||
                                           (InvoiceStatus.GetStatus(statofat2, InvoiceStatus.StatoFatturaIndex.Trasmissione) == '7') ||
                                           (InvoiceStatus.GetStatus(statofat2, InvoiceStatus.StatoFatturaIndex.Trasmissione) == '1'));
                        }
                        if (doModifica) {
                            // Pairs the n-th index with the n-th new value: with indexes {i0, i1}
                            // and values {v0, v1}, flag i0 becomes v0 and flag i1 becomes v1. The
                            // type key is the file-name part as written, not upper-cased.
                            foreach (int i in InvoiceStatus.Notifications[fileparts[2]].FlagToModifyIndex) {
                                statofat2 = InvoiceStatus.SetStatus(statofat2, (InvoiceStatus.ValoreStato)InvoiceStatus.Notifications[fileparts[2]].FlagNewValues[appPos], (InvoiceStatus.StatoFatturaIndex)i);
                                appPos++;
                            }
                        }
                    }
                    #endregion Modifica flag stato

                    // codNotif is the raw code from the record and is compared case-sensitively;
                    // an EC record keeps EC and never enters this branch.
                    if (codNotif.Equals("NS") || codNotif.Equals("MC")) {
                        // Checks the status as read, not statofat2. When it is 3, the notification
                        // is only logged as not handled, the header is left untouched and the loop
                        // moves to the next file.
                        if (InvoiceStatus.GetSentStatus(statofat) == '3') {
                            #region Fattura già inviata, la notifica non viene gestita
                            dmodule.dbTableNoteXml.ClearAllFieldsValue();
                            IDbTransaction itran = dmodule.dbTableNoteXml.dbConnection.StartTransaction();
                            try {
                            // The notification gets the same STATONOT value 3 as on the normal
                            // path below, even though the invoice status does not change.
                            dmodule.dbTableNoteXml.SetFieldValue("STATONOT", 3);
                            dmodule.dbTableNoteXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                            dmodule.dbTableNoteXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                            dmodule.dbTableNoteXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                            if (dmodule.dbTableNoteXml.Update("IDNOTIF = " + idnotif, itran) == 0) {
                                dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                // GetNumber supplies the new IDRIGA inside the same transaction,
                                // so a rollback also drops the row that uses it.
                                Double idriga2 = dmodule.GetNumber(1, itran);
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", idriga2);
                                // Both the before and after columns hold the status as read,
                                // recording that nothing changed.
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", statofat);
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", statofat);
                                // The operation code is stored as two upper-case hex digits; for
                                // example, 10 becomes 0A.
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.NotificaNonGestita).ToString("X2"));
                                dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                // The log row carries a one-byte zero body and a single space as
                                // its zip name; IDTESTATA is not set on this row.
                                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Notifica non gestita per duplicato (RC presente)");
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                if (dmodule.dbTableRigheXml.Insert(itran) == 0) {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Notifica gestita senza modifica dello stato (fattura già in stato 'Spedita'");
                                    dmodule.dbTableNoteXml.dbConnection.DoCommit(ref itran);
                                    notifReport.Add(new CNotificaReport(dataric, descrnotif, true, "Notifica gestita senza modifica dello stato (fattura già in stato 'Spedita'", "", "", ""));
                                    // continue skips the header update below for this file.
                                    continue;
                                } else {
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore gestione notifica senza modifica dello stato. " + dmodule.dbTableRigheXml.GetLastSqlError());
                                    dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran);
                                    notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Record della fattura da associare alla notifica non trovato.", "", "", ""));
                                    totErrori++;
                                    continue;
                                }
                            } else {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore gestione notifica senza modifica dello stato. " + dmodule.dbTableRigheXml.GetLastSqlError());
                                dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran);
                                notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Record della fattura da associare alla notifica non trovato.", "", "", ""));
                                totErrori++;
                                continue;
                            }
                            } catch (Exception ex1) {
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore gestione notifica senza modifica dello stato. " + ex1.Message);
                                dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran);
                                notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore gestione notifica senza modifica dello stato: " + ex1.Message, "", "", ""));
                                totErrori++;
                                continue;
                            }
                            #endregion
                        }
                    }
                    // Called before the writes below. The NOTEXML fields are then set without the
                    // ClearAllFieldsValue call used before the other writes, and cursor is still
                    // read after this call.
                    dmodule.ClearAllTableData();

                    bool error = false;
                    // One transaction per file links the notification to the header, writes the
                    // new status and inserts the log row, so all three commit or roll back
                    // together.
                    IDbTransaction itran2 = dmodule.dbTableNoteXml.dbConnection.StartTransaction();
                    try {
                        dmodule.dbTableNoteXml.SetFieldValue("STATONOT", 3);
                        // Links the notification to the invoice header it was matched to.
                        dmodule.dbTableNoteXml.SetFieldValue("IDTESTATA", cursor.GetCurrentItem().GetFieldValue("IDTESTATA", false));
                        dmodule.dbTableNoteXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                        dmodule.dbTableNoteXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                        dmodule.dbTableNoteXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                        if (dmodule.dbTableNoteXml.Update("IDNOTIF = " + idnotif, itran2) == 0) {
                            dmodule.dbTableTestaXml.ClearAllFieldsValue();
                            dmodule.dbTableTestaXml.SetFieldValue("STATOFAT", statofat2);
                            // The hub id from the notification fills IDHUB only when the header
                            // has none, so an existing value is never overwritten.
                            if (string.IsNullOrEmpty(idHubRec) && !string.IsNullOrEmpty(idHub)) dmodule.dbTableTestaXml.SetFieldValue("IDHUB", idHub);
                            // IDSDI, and with it UTENTE and ULT_AGG, is set on the header only
                            // when the notification carries an IDSDI.
                            if (!string.IsNullOrEmpty(idSDI)) {
                                dmodule.dbTableTestaXml.SetFieldValue("IDSDI", idSDI);
                                dmodule.dbTableTestaXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                            }
                            // The header row is addressed by its IDTESTATA value rendered as text.
                            if (dmodule.dbTableTestaXml.Update("IDTESTATA = " + cursor.GetCurrentItem().GetFieldValue("IDTESTATA", false)?.ToString(), itran2) == 0) {
                                dmodule.dbTableRigheXml.ClearAllFieldsValue();
                                Double idriga2 = dmodule.GetNumber(1, itran2);
                                dmodule.dbTableRigheXml.SetFieldValue("IDTESTATA", cursor.GetCurrentItem().GetFieldValue("IDTESTATA", false));
                                dmodule.dbTableRigheXml.SetFieldValue("IDRIGA", idriga2);
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT", statofat);
                                // The before and after status let the log row show what this
                                // notification changed.
                                dmodule.dbTableRigheXml.SetFieldValue("STATOFAT2", statofat2);
                                dmodule.dbTableRigheXml.SetFieldValue("OPERAZIONE", ((int)Utility.enumOperazioniInvoices.NotificaElaborata).ToString("X2"));
                                dmodule.dbTableRigheXml.SetFieldValue("DATA", DateTime.Now.ToString("yyyyMMdd"));
                                dmodule.dbTableRigheXml.SetFieldValue("ORA", DateTime.Now.ToString("HH:mm:ss.fff"));
                                dmodule.dbTableRigheXml.SetFieldValue("IDNEMAIL", "");
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEXML", "");
                                dmodule.dbTableRigheXml.SetFieldValue("FILEXML", new byte[1]);
                                dmodule.dbTableRigheXml.SetFieldValue("NOMEZIP", " ");
                                dmodule.dbTableRigheXml.SetFieldValue("ANNOTAZIONI", "Notifica gestita correttamente");
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTEOP", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("UTENTE", dmodule.ConfigData.User);
                                dmodule.dbTableRigheXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                if (dmodule.dbTableRigheXml.Insert(itran2) == 0) {
                                    string datafat = "";
                                    // DATAFAT is stored as yyyyMMdd and reported as dd/MM/yyyy by
                                    // taking characters 6–7, 4–5 and 0–3. A non-empty value
                                    // shorter than eight characters throws, and the catch rolls
                                    // the transaction back.
                                    if ((cursor.GetCurrentItem().GetFieldValue("DATAFAT", false) != null) && !string.IsNullOrEmpty(cursor.GetCurrentItem().GetFieldValue("DATAFAT", false).ToString().Trim())) {
                                        datafat = cursor.GetCurrentItem().GetFieldValue("DATAFAT", false).ToString().Trim().Substring(6, 2) + "/" +
                                                  cursor.GetCurrentItem().GetFieldValue("DATAFAT", false).ToString().Trim().Substring(4, 2) + "/" +
                                                  cursor.GetCurrentItem().GetFieldValue("DATAFAT", false).ToString().Trim().Substring(0, 4);

                                    }
                                    // NUMFAT and REGIVA are reported trimmed, or as empty strings
                                    // when null.
                                    notifReport.Add(new CNotificaReport(dataric, descrnotif, true, "Notifica gestita correttamente",
                                                                        (cursor.GetCurrentItem().GetFieldValue("NUMFAT", false) != null ? cursor.GetCurrentItem().GetFieldValue("NUMFAT", false).ToString().Trim() : ""),
                                                                        datafat,
                                                                        (cursor.GetCurrentItem().GetFieldValue("REGIVA", false) != null ? cursor.GetCurrentItem().GetFieldValue("REGIVA", false).ToString().Trim() : "")));
                                    // The commit comes after the success entry has been added to
                                    // the report.
                                    dmodule.dbTableNoteXml.dbConnection.DoCommit(ref itran2);
                                } else {
                                    error = true;
                                }
                            } else {
                                error = true;
                            }
                        } else {
                            error = true;
                        }
                    } catch (Exception ex1) {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Eccezione registrazione dati notifica: " + ex1.Message);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Eccezione registrazione dati notifica: " + ex1.Message);
                        notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore registrazione dati notifica : " + ex1.Message, "", "", ""));
                        totErrori++;
                        dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran2);
                    }
                    // A non-zero return from any of the three writes rolls back this file's
                    // changes and reports the data module's last SQL error.
                    if (error) {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Errore registrazione dati notifica: " + dmodule.lastSqlError);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Errore registrazione dati notifica: " + dmodule.lastSqlError);
                        notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Errore registrazione dati notifica : " + dmodule.lastSqlError, "", "", ""));
                        totErrori++;
                        dmodule.dbTableNoteXml.dbConnection.DoRollBack(ref itran2);
                    }
                } else {
                    // No header in state S matched the name and register, so nothing is written
                    // for this file and it counts as one error.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Dt. " + dataric + " tipo " + descrnotif + ", Record della fattura da associare alla notifica non trovato.");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] btElaboraNotifica - Dt. " + dataric + " tipo " + descrnotif + ", Record della fattura da associare alla notifica non trovato.");
                    notifReport.Add(new CNotificaReport(dataric, descrnotif, false, "Record della fattura da associare alla notifica non trovato.", "", "", ""));
                    totErrori++;
                }
            }
        }
    }
}
