/*
 * Creates or upgrades the database to the expected release and migrates existing data to match.
 * CreateTables reads the stored release number and passes it to each table's CreateTable in a
 * fixed order. It then calls DoUpdateRel and applies numbered data-migration blocks, each gated by
 * a comparison with that starting release. Any failing stage returns its own FncRetValDataModule
 * code at once and skips everything after it; 0 means the whole run completed. Each gated block
 * ends by storing its release number, so a later run skips it. Stand-alone mode adds the users
 * table, an admin user and three company settings.
 */
#region "IMPORT"
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.FEP;
using AlmeDex.OBVARIX.Logger;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
#endregion

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Contenitore dati.
    /// </summary>
    public partial class DataModule : System.Windows.Forms.UserControl
    {

        #region "METODI PUBBLICI"

        #region "CreateTables"

        /// <summary>
        /// Crea dei database e delle tabelle.
        /// </summary>
        /// <param name="isStandAlone">indica se si sta eseguendo Stand-Alone o Server.</param>
        public int CreateTables(bool isStandAlone = false)
        {
            // Start and end are written both to the DPS log and to the Trace listeners. Every
            // Trace line in this method builds its own dd-MM-yyyy HH:mm:ss.fff timestamp from
            // DateTime.Now.
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "CreateTables : start");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : start");

            // -1 means no stored release: the configuration table is missing or has no release
            // row. Because -1 is below every threshold tested later, a fresh database runs every
            // gated block, and the release-update check admits -1 explicitly.
            int DBReleaseBefore = -1;

            // TableExists returns 0 when the table exists, as the log text below shows. Only then
            // can the release row be read, because the configuration table itself is created
            // further down.
            if (dbTableCfg.TableExists() == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "CFGFATEL esistente. Sql : SELECT * FROM CFGFATEL");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable,  SELECT * FROM CFGFATEL");

                // The release is kept in the NDATA column of the configuration row whose CODICE
                // equals DBRELEASE, and only the cursor's first row is read. For example, a stored
                // NDATA of 14 gives DBReleaseBefore 14: the blocks for 8, 13 and 14 are skipped,
                // DoUpdateRel is skipped, and the blocks for 15, 52 and 54 run.
                CDataCursor Data = dbTableCfg.Select2("CODICE = " + DBRELEASE.ToString());
                if (!Data.Eof)
                {
                    DBReleaseBefore = Convert.ToInt32(Data.GetCurrentItem().GetFieldValue("NDATA"));
                }
            }

            // The shared connection's UpdRelSql collection is emptied before any CreateTable call.
            // Whatever it holds when DoUpdateRel runs was therefore added during the table
            // creation below, in this same call.
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Clear();

            // Each table receives DBReleaseBefore, and the first non-zero result returns that
            // table's error code, leaving every later table uncreated. The configuration table
            // comes last in this sequence even though it was read above.
            if (dbTablePECCfg.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreatePecCfgError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Peccfg creazione ok");

            if (dbTableTestaXml.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateTestaXmlError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Testaxml creazione ok");

            if (dbTableRigheXml.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateRigheXmlError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Righexml creazione ok");

            if (dbTableFepEml.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateFepEmailError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fepeml creazione ok");

            if (dbTableNoteXml.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateNoteXmlError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Notexml creazione ok");

            if (dbTableFEImpotLog.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateFepImpFeError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fepimpfe creazione ok");
            
            if (dbTableConserVH.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateFepConserVhError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FEPCONSERVH creazione ok");

            if (dbTableTestaNso.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateFepTestaNsoError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "FepTestaNso creazione ok");

            if (dbTableCfg.CreateTable(DBReleaseBefore) != 0)
            {
                return FncRetValDataModule.CreateCfgFatElError;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Cfgfatel creazione ok");

            // The users table is created and seeded only in stand-alone mode. In server mode it is
            // skipped here, but its connection is still the one used for the schema refresh below.
            if (isStandAlone == true)
            {
                if (dbTableUsers.CreateTable(DBReleaseBefore) != 0)
                {
                    return FncRetValDataModule.CreateFepUsersError;
                }
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Fepusers creazione ok");
            }

            // DoUpdateRel runs for a fresh database (-1) or for a stored release of 16 or more.
            // Stored releases 0 to 15 skip it entirely.
            if ((DBReleaseBefore == -1 || DBReleaseBefore >= 16) == true)
            {
                // For stored releases 17 to 25 inclusive, entry 30 is removed from UpdRelSql
                // before DoUpdateRel runs, while release 16 and -1 keep it. For example, release
                // 20 removes it and release 26 does not.
                if ((DBReleaseBefore > 16 && DBReleaseBefore <= 25) == true)
                {
                    dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Remove(30);
                }

                dbTableTestaXml.dbConnection.WriteUpdateInLog(String.Format("Inizio esecuzione aggiornamento release (release database iniziale {0})", DBReleaseBefore), true, false);

                bool ConfigBeforeStepExecution = false;
                // UPDDBRELBEFORESTEP maps a library version number to a flag. DoUpdateRel receives
                // true only when the running version is a key mapped to true. The Keys check keeps
                // the indexer from throwing KeyNotFoundException for a version that is not listed.
                if (UPDDBRELBEFORESTEP.Keys.Contains(DPFEPlibrary.GetVersionNumber()) == true && UPDDBRELBEFORESTEP[DPFEPlibrary.GetVersionNumber()] == true)
                {
                    ConfigBeforeStepExecution = true;
                }

                // A non-zero result from DoUpdateRel returns StepExecuteError before the schema
                // refresh and before any data step below.
                if (dbTableCfg.dbConnection.DoUpdateRel(ConfigBeforeStepExecution) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Fepusers creazione ok");
                    return FncRetValDataModule.StepExecuteError;
                }
            }

            // The schema refresh comes after every create and release-update call and before
            // CheckCfgTable and every data read or write that follows.
            dbTableUsers.dbConnection.RefreshSchema();

            // A non-zero result from CheckCfgTable ends the run with CheckCfgFatElError, in both
            // stand-alone and server mode.
            if (CheckCfgTable() != 0)
            {
                return FncRetValDataModule.CheckCfgFatElError;
            }
            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Checkcfgfatel ret.code = 0 (ok)");

            if (isStandAlone == true)
            {
                if (dbTableUsers.TableExists() == 0) // Verifico l'utente FEPADMIN solo se esiste la tabella Fepusers
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "SELECT * FROM FEPUSERS WHERE CODICE='FEPADMIN'");
                    // The admin user is inserted only when no row with CODICE FEPADMIN exists, so
                    // an existing admin row is never overwritten. The new row gets NUMMESI 0,
                    // STATO S and today's date as yyyyMMdd in ULT_AGG.
                    CDataCursor Data = dbTableUsers.Select2("CODICE = 'FEPADMIN'");
                    if (Data.Eof)
                    {
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Utente FEPADMIN non trovato : creazione utente");
                        dbTableUsers.SetFieldValue("CODICE", @"FEPADMIN");
                        dbTableUsers.SetFieldValue("SPPPWD", @"FEPADMIN");
                        dbTableUsers.SetFieldValue("DESCRIZIONE", @"Utente amministratore FEP");
                        dbTableUsers.SetFieldValue("NUMMESI", 0);
                        dbTableUsers.SetFieldValue("STATO", @"S");
                        dbTableUsers.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                        if (dbTableUsers.Insert() != 0)
                        {
                            return FncRetValDataModule.CreateFepAdminUserError;
                        }
                        
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Utente FEPADMIN creato");
                    }
                }

                // All configuration rows are read once, and this one list serves the three
                // existence checks below. Rows inserted by those checks are not added to it, which
                // does not matter here because each check looks for a different CODICE.
                List<DBTableObj> CfgCodAziendaleList = dbTableCfg.Select();
                // Each company setting is upserted: when CheckRecInTable reports a row with this
                // CODICE in the list, it is updated, otherwise a row is inserted. Repeated runs
                // therefore overwrite the three values with the current ConfigData instead of
                // adding duplicates. A failure in either branch returns the same error code.
                if (dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", STNDALNCODDITTA, CfgCodAziendaleList)))
                {
                    // Here the value comes from ConfigData and the numeric argument is 0. The
                    // release updates further down pass null as the value and the release number
                    // instead.
                    if (UpdateCfgRec(STNDALNCODDITTA, ConfigData.CodDitta, 0) != 0)
                    {
                        return FncRetValDataModule.InsertUpdateCodDittaStdAloneError;
                    }
                }
                else
                {
                    if (InsertCfgRec(STNDALNCODDITTA, ConfigData.CodDitta, 0) != 0)
                    {
                        return FncRetValDataModule.InsertUpdateCodDittaStdAloneError;
                    }
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Stand Alone : codice ditta impostato correttamente");

                if (dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", STNDALNRAGSOC, CfgCodAziendaleList)))
                {
                    if (UpdateCfgRec(STNDALNRAGSOC, ConfigData.RagSociale, 0) != 0)
                    {
                        return FncRetValDataModule.InsertUpdateRagSocStdAloneError;
                    }
                }
                else
                {
                    if (InsertCfgRec(STNDALNRAGSOC, ConfigData.RagSociale, 0) != 0)
                    {
                        return FncRetValDataModule.InsertUpdateRagSocStdAloneError;
                    }
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Stand Alone : ragione sociale ditta impostato correttamente");

                if (dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", STNDALNIDFISC, CfgCodAziendaleList)))
                {
                    if (UpdateCfgRec(STNDALNIDFISC, ConfigData.IdFisc, 0) != 0)
                    {
                        return FncRetValDataModule.InsertUpdateIdFiscStdAloneError;
                    }
                }
                else
                {
                    if (InsertCfgRec(STNDALNIDFISC, ConfigData.IdFisc, 0) != 0)
                    {
                        return FncRetValDataModule.InsertUpdateIdFiscStdAloneError;
                    }
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Stand Alone : id fiscale impostato correttamente");
            }

            // This block runs for a fresh database (-1) or a stored release of 7 or lower. Its
            // statements run in order, and the first failure returns its own code, leaving the
            // later fixes undone.
            if (DBReleaseBefore == -1 || DBReleaseBefore < 8)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento database versioni fino alla 7 compresa");

                // UPDATE TABLE TESTAXML FIELD STATOFAT
                string Sql = "UPDATE TESTAXML SET STATOFAT = ";
                // The STATOFAT rewrite keeps characters 1–3 and 5–8 and puts '3' in position 4,
                // but only on TIPOREG 'A' rows whose fourth character is '6'. For example,
                // '1236ABCD' becomes '1233ABCD'. The DBMS name picks the syntax: SUBSTRING with +
                // for SQL Server, SUBSTR with || for SQLite, and nested two-argument CONCAT for
                // any other DBMS.
                if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
                {
                    Sql += "SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 1, 3) + '3' + SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 4) WHERE TIPOREG = 'A' AND (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '6') ";
                }
                else if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sqlite"))
                {
                    Sql += "SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 1, 3) || '3' || SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 4) WHERE TIPOREG = 'A' AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '6') ";
                }
                else
                {
                    Sql += "CONCAT(CONCAT(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 1, 3), '3'), SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 4)) WHERE TIPOREG = 'A' AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '6') ";
                }
                // Each statement in this block is logged in full at DEBUG level before it runs.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);

                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateFRStatusError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'DTRICFAT' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET DTRICFAT = '" + "" + "' WHERE DTRICFAT = " + "''''''";
                // In SQL the literal '''''' is a string of exactly two quote characters. The
                // statement just built therefore turns a DTRICFAT holding only those two
                // characters into an empty string, and the fields that follow use the same
                // pattern. Values with quotes among other text do not match.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateDtRicFatApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'REGIVA' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET REGIVA = '" + "" + "' WHERE REGIVA = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateRegIvaApexDefaultError;
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);

                // UPDATE TABLE TESTAXML FIELDS 'RAGIONESOC' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET RAGIONESOC = '" + "" + "' WHERE RAGIONESOC = " + "''''''";
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateRagSocApexDefaultError;
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);

                // UPDATE TABLE TESTAXML FIELDS 'COGNOME','NOME' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET COGNOME = '', NOME = '' WHERE(COGNOME = '''''' OR NOME = '''''')";
                // Both COGNOME and NOME are cleared when either one equals two quote characters. A
                // row where only COGNOME matched therefore loses its NOME as well.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateCognomeNomeApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'PEC' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET PEC = '" + "" + "' WHERE PEC = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdatePecApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'PROGINV' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET PROGINV = '" + "" + "' WHERE PROGINV = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateProgInvApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'NUMTEDOC' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET NUMTEDOC = '" + "" + "' WHERE NUMTEDOC = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateNumTeDocApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'NUMMOVCO' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET NUMMOVCO = '" + "" + "' WHERE NUMMOVCO = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateNumMovCoApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'NUMPROT','DATAPROT' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET NUMPROT = '" + "" + "', DATAPROT = '" + "" + "' WHERE NUMPROT = " + "''''''";
                // Only NUMPROT is tested, and DATAPROT is cleared on the same rows whatever it
                // holds.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateNumProtDataProtApexDefaultError;
                }
                
                // UPDATE TABLE TESTAXML FIELDS 'FIRMA' SET DEFAULT = 'xml' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET FIRMA = '" + "xml" + "' WHERE FIRMA = " + "''''''";
                // Unlike the other fields, FIRMA is set to 'xml' instead of an empty string.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateFirmaApexDefaultError;
                }

                // UPDATE TABLE TESTAXML FIELDS 'EXTKEY' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET EXTKEY = '" + "" + "' WHERE EXTKEY = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateExtKeyApexDefaultError;
                }
                
                // UPDATE TABLE TESTAXML FIELDS 'IDHUB' SET DEFAULT = '' WHERE CURRENT VALUE = ''''''
                Sql = "UPDATE TESTAXML SET IDHUB = '" + "" + "' WHERE IDHUB = " + "''''''";
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql = " + Sql);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : sql = " + Sql);
                if (dbTableTestaXml.ExecuteNoQuery(Sql, true) != 0)
                {
                    return FncRetValDataModule.UpdateIdHubApexDefaultError;
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Allineamento FTXMLNAME (NoteXml) con NOMEXML (TestaXml) per i record con STATO = 'S' (nei casi di riattivazione e reinvio)");
                try
                {
                    CDataCursor dbDataCursorNote;
                    CDataCursor dbDataCursorTX;
                    CDataCursor dbDataCursorTX2;
                    // Notes with IDTESTATA -1 are visited in descending IDNOTIF order. For each
                    // one, the header whose NOMEXML equals the note's FTXMLNAME with STATO 'N' is
                    // looked up. Then a header with the same NUMFAT, DATAFAT and TIPO and STATO
                    // 'S' is looked up. When both exist, the note's FTXMLNAME is set to that
                    // second header's NOMEXML. Only the first row of each lookup is used, and
                    // quotes are doubled so the values form valid SQL literals.
                    dbDataCursorNote = dbTableNoteXml.Select2("IDTESTATA = -1", "IDNOTIF DESC", true);
                    while (!dbDataCursorNote.Eof)
                    {
                        dbDataCursorTX = dbTableTestaXml.Select2("NOMEXML = '" + dbDataCursorNote.GetCurrentItem().GetFieldValue("FTXMLNAME").ToString().Trim().Replace("'", "''") + "' AND STATO = 'N'", null, true);
                        if (!dbDataCursorTX.Eof)
                        {
                            dbDataCursorTX2 = dbTableTestaXml.Select2("NUMFAT = '" + dbDataCursorTX.GetCurrentItem().GetFieldValue("NUMFAT").ToString().Trim().Replace("'", "''") + "' AND DATAFAT = '" + dbDataCursorTX.GetCurrentItem().GetFieldValue("DATAFAT").ToString().Trim().Replace("'", "''") + "' AND TIPO = '" + dbDataCursorTX.GetCurrentItem().GetFieldValue("TIPO").ToString().Trim().Replace("'", "''") + "' AND STATO = 'S'", null);
                            if (!dbDataCursorTX2.Eof)
                            {
                                // ClearAllFieldsValue resets the values held by the shared table
                                // object before the three fields below are set. The update then
                                // targets the single note by its IDNOTIF.
                                dbTableNoteXml.ClearAllFieldsValue();
                                dbTableNoteXml.SetFieldValue("FTXMLNAME", dbDataCursorTX2.GetCurrentItem().GetFieldValue("NOMEXML").ToString().Trim());
                                dbTableNoteXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                dbTableNoteXml.SetFieldValue("UTENTE", ConfigData.User);
                                dbTableNoteXml.Update("IDNOTIF = " + dbDataCursorNote.GetCurrentItem().GetFieldValue("IDNOTIF").ToString().Trim());
                            }
                        }
                        dbDataCursorNote.MoveNext();
                    }
                }
                catch (Exception Ex)
                {
                    // Any exception while aligning notes ends the whole run with
                    // UpdateAlignFtXmlNameDefaultError. Notes updated in earlier iterations are
                    // not reverted by this handler.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento notexml (ftxmlname) = " + Ex.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : errore aggiornamento notexml (ftxmlname) = " + Ex.Message);
                    return FncRetValDataModule.UpdateAlignFtXmlNameDefaultError;
                }
                
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento campo PEC (TESTAXML) dove null o vuota con il valore letto da dentro lo xml della fattura.");
                try
                {
                    // Headers with an empty or null PEC are refilled from their stored invoice
                    // XML. Rows whose FILEXML is null are skipped.
                    CDataCursor dbDataCursorTX = dbTableTestaXml.Select2("PEC = '' OR PEC IS NULL", null, true);
                    MemoryStream MS = null;

                    while (!dbDataCursorTX.Eof)
                    {
                        if (dbDataCursorTX.GetCurrentItem().GetFieldValue("FILEXML") != null)
                        {
                            XmlReaderClass XR = new XmlReaderClass();
                            // FILEXML is cast to a byte array and wrapped in a MemoryStream for
                            // XmlReaderClass. The stream is closed after the row has been handled,
                            // whether or not the XML opened.
                            MS = new System.IO.MemoryStream((Byte[])dbDataCursorTX.GetCurrentItem().GetFieldValue("FILEXML"));

                            // OpenFile returning 0 means the XML was loaded; only then is the
                            // header changed. A row whose XML fails to open keeps its empty PEC.
                            if (XR.OpenFile(MS) == 0)
                            {
                                dbTableTestaXml.ClearAllFieldsValue();

                                // Controllo se il campo CodiceDestinatario della sezione DatiTrasmissione è valorizzato :
                                // , se non lo è recupero il campo PECDestinatario della sezione DatiTrasmissione
                                // , se è valorizzato controllo se il campo CodiceDestinatario è la stringa '0000000' : se lo è recupero il campo PECDestinatario della sezione DatiTrasmissione, altrimenti il CodiceDestinatario
                                if (XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario", "", "") != null)
                                {
                                    if (XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario", "", "").ToString().Trim().Equals("0000000")) // per compatibilità formale
                                    {
                                        // Campo CodiceDestinatario = '0000000' : prendo la pec dal campo PECDestinatario della sezione DatiTrasmissione
                                        dbTableTestaXml.SetFieldValue("PEC", XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/PECDestinatario", "", ""));
                                    }
                                    else
                                    {
                                        // Campo CodiceDestinatario diverso da '0000000' : prendo il valore del CodiceDestinatario nel campo PEC
                                        dbTableTestaXml.SetFieldValue("PEC", XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/CodiceDestinatario", "", ""));
                                    }
                                }
                                else
                                {
                                    // Il campo CodiceDestinatario non è stato trovato : prendo il valore del campo PECDestinatario della sezione DatiTrasmissione
                                    dbTableTestaXml.SetFieldValue("PEC", XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/PECDestinatario", "", ""));
                                }
                                dbTableTestaXml.SetFieldValue("ULT_AGG", DateTime.Now.ToString("yyyyMMdd"));
                                dbTableTestaXml.SetFieldValue("UTENTE", ConfigData.User);
                                // The update is keyed on the header's IDTESTATA, so each visited
                                // row is changed at most once. ULT_AGG and UTENTE record the date
                                // and user of the change.
                                dbTableTestaXml.Update("IDTESTATA = " + dbDataCursorTX.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim());
                            }

                            MS.Close();
                            MS.Dispose();
                        }

                        dbDataCursorTX.MoveNext();

                    }
                }
                catch (Exception Ex)
                {
                    // Any exception while reading XML or updating headers ends the run with
                    // UpdatePecNullValDefaultError.
                    DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento testaxml (pec) = " + Ex.Message);
                    return FncRetValDataModule.UpdatePecNullValDefaultError;
                }
            }
            
            // The release row is set to 8 for a fresh database or any stored release below 8, once
            // the block above has succeeded. The later blocks likewise store 13, 14, 15, 52 and 54
            // as they complete.
            if (DBReleaseBefore < 8)
            {
                if (UpdateCfgRec(DBRELEASE, null, 8) != 0)
                {
                    return FncRetValDataModule.UpdateCfgFatElReleaseDBError;
                }
            }

            // Step 13 runs for stored releases below 13, including -1. The DPSLogger folder under
            // CommonApplicationData is created first because any failure in this step writes
            // FEPDBUpdate.err there.
            if (DBReleaseBefore < 13)
            {
                // Passo 13 : imposta LOTTO_SN = 'S' per i record con POSIZXML >= 2
                if (!System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger"))
                {
                    System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger");
                }

                string ErrorFepDBUpdate = "";

                // FILEXML is left out of this select, since the loop reads only NOMEXML.
                dbTableTestaXml.SetSelectExcludedFields("FILEXML");
                CDataCursor dbCrs = dbTableTestaXml.Select2("POSIZXML = 2");

                bool FounPosxml = false;
                if (!dbCrs.Eof)
                {
                    FounPosxml = true;
                }
                while (!dbCrs.Eof)
                {
                    // A null NOMEXML becomes an empty string, and that row is skipped.
                    string tmpNameXml = dbCrs.GetCurrentItem().GetFieldValue("NOMEXML") != null ? dbCrs.GetCurrentItem().GetFieldValue("NOMEXML").ToString().Trim() : "";
                    if (!string.IsNullOrEmpty(tmpNameXml))
                    {
                        // Each position-2 file name is turned into its position-1 sibling by
                        // swapping L0002_ for L0001_, and that sibling gets LOTTO_SN 'S', because
                        // the bulk update below covers only POSIZXML >= 2. For example,
                        // ABC_L0002_7.xml flags the row named ABC_L0001_7.xml. A name without
                        // L0002_ stays unchanged and flags its own row.
                        tmpNameXml = tmpNameXml.Replace("L0002_", "L0001_");
                        dbTableTestaXml.ClearAllFieldsValue();
                        dbTableTestaXml.SetFieldValue("LOTTO_SN", "S");
                        if (dbTableTestaXml.Update("NOMEXML = " + "'" + tmpNameXml.Replace("'", "''") + "'") == 0)
                        {
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento campo LOTTO_SN per file '" + tmpNameXml + "' eseguito");
                        }
                        else
                        {
                            // A failed update does not stop the loop. Each message is appended to
                            // ErrorFepDBUpdate on its own line and written out after the bulk
                            // update.
                            ErrorFepDBUpdate += "Aggiornamento campo LOTTO_SN per file '" + tmpNameXml + "' fallito : " + dbTableTestaXml.GetLastSqlError() + Environment.NewLine;
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Aggiornamento campo LOTTO_SN per file '" + tmpNameXml + "' fallito : " + dbTableTestaXml.GetLastSqlError());
                        }
                    }
                    dbCrs.MoveNext();
                }

                // The bulk update runs only when at least one POSIZXML = 2 row was found. A
                // database with no such row leaves LOTTO_SN untouched in this step.
                if(FounPosxml == true)
                {
                    dbTableTestaXml.ClearAllFieldsValue();
                    dbTableTestaXml.SetFieldValue("LOTTO_SN", "S");
                    if (dbTableTestaXml.Update("POSIZXML >= 2") != 0)
                    {
                        ErrorFepDBUpdate += "Aggiornamento campo LOTTO_SN per POSIZXML >= 2 fallito : " + dbTableTestaXml.GetLastSqlError() + Environment.NewLine;
                    }
                }

                // Any collected error overwrites FEPDBUpdate.err with this step's messages and
                // returns before the release is advanced to 13, so the next run repeats step 13.
                if (!string.IsNullOrEmpty(ErrorFepDBUpdate))
                {
                    System.IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger\\FEPDBUpdate.err", ErrorFepDBUpdate);
                    return FncRetValDataModule.UpdateLottoSNvalueError;
                }

                //**********************NUOVO PASSO 13 (serve per i record nulli non aggiornati con il codice precedente già nel db sistemi precedenti)**********
                ErrorFepDBUpdate = "";
                // The second part of step 13 fills an empty or null PIVA on rows with TIPOREG 'V'
                // and STATO 'S' from their stored XML. One XmlReaderClass serves every row, and
                // VPiva is reset on each pass so no value carries over from the previous record.
                XmlReaderClass XR = new XmlReaderClass();
                MemoryStream MS = null;
                string VPiva = "";
                bool isFSM = false;
                dbCrs = dbTableTestaXml.Select2("(PIVA = \'\' OR PIVA IS NULL)" + " AND TIPOREG = 'V' AND STATO='S'");
                while (!dbCrs.Eof)
                {
                    VPiva = "";
                    MS = new MemoryStream((byte[])dbCrs.GetCurrentItem().GetFieldValue("FILEXML"));
                    if (XR.OpenFile(MS) == 0)
                    {
                        // A FormatoTrasmissione starting with FSM (case-insensitive) selects the
                        // IdentificativiFiscali paths under CessionarioCommittente; any other
                        // value selects the DatiAnagrafici paths.
                        isFSM = XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "").ToString().Trim().ToUpper().StartsWith("FSM");
                        try
                        {
                            XR.GetNodeValue(isFSM == false ? "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdPaese" : "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdPaese", "", "").ToString().Trim();
                            // IdCodice under IdFiscaleIVA is tried first, and CodiceFiscale is
                            // tried when that yields an empty value or reading it throws. For
                            // example, a buyer with no IdCodice but a CodiceFiscale gets the
                            // CodiceFiscale stored in PIVA.
                            VPiva = XR.GetNodeValue(isFSM == false ? "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice" : "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdCodice", "", "").ToString().Trim();
                        }
                        catch (Exception ex)
                        {
                            VPiva = "";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile reperire dal file xml la partita iva del cessionario/committente.");
                        }
                        if (string.IsNullOrEmpty(VPiva))
                        {
                            // Provo a vedere se c'è il codice fiscale
                            try
                            {
                                VPiva = XR.GetNodeValue(isFSM == false ? "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/CodiceFiscale" : "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/CodiceFiscale", "", "").ToString().Trim();
                            }
                            catch (Exception ex)
                            {
                                VPiva = "";
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile reperire dal file xml il codice fiscale del cessionario/committente.");
                            }
                        }

                        MS.Close();
                        MS.Dispose();
                    }
                    // A row whose XML does not open, or that yields neither value, is recorded as
                    // an error and left unchanged, and the loop moves on.
                    if (string.IsNullOrEmpty(VPiva))
                    {
                        ErrorFepDBUpdate += "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : impossibile reperire PIVA/Cod.Fisc.";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : impossibile reperire PIVA/Cod.Fisc.");
                    }
                    else
                    {
                        dbTableTestaXml.ClearAllFieldsValue();
                        dbTableTestaXml.SetFieldValue("PIVA", VPiva);
                        if (dbTableTestaXml.Update("IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim()) != 0)
                        {
                            ErrorFepDBUpdate += "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : " + dbTableTestaXml.GetLastSqlError();
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : " + dbTableTestaXml.GetLastSqlError());
                        }
                    }
                    dbCrs.MoveNext();
                }

                // Either kind of failure writes FEPDBUpdate.err and returns UpdatePIvaVoidError,
                // leaving the stored release below 13.
                if (!string.IsNullOrEmpty(ErrorFepDBUpdate))
                {
                    System.IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger\\FEPDBUpdate.err", ErrorFepDBUpdate);
                    return FncRetValDataModule.UpdatePIvaVoidError;
                }

                if (UpdateCfgRec(DBRELEASE, null, 13) != 0)
                {
                    return FncRetValDataModule.UpdateCfgFatElReleaseDBError;
                }
            }

            // Step 14 repeats the PIVA fill of step 13 for stored releases below 14. A database at
            // release 13 runs only this pass. One below 13 runs both, and this pass then finds
            // only rows that are still empty.
            if (DBReleaseBefore < 14)
            {
                //*********** NUOVO PASSO 14 DI CONTROLLO/AGGIORNAMENTO DATI (serve per i record nulli non aggiornati con il codice precedente già nel db sistemi precedenti)********************
                if (!System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger"))
                {
                    System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger");
                }

                string ErrorFepDBUpdate = "";

                XmlReaderClass XR = new XmlReaderClass();
                MemoryStream MS = null;
                string VPiva = "";
                bool isFSM = false;
                CDataCursor dbCrs = dbTableTestaXml.Select2("(PIVA = \'\' OR PIVA IS NULL)" + " AND TIPOREG = 'V' AND STATO='S'");
                while (!dbCrs.Eof)
                {
                    VPiva = "";
                    MS = new MemoryStream((byte[])dbCrs.GetCurrentItem().GetFieldValue("FILEXML"));
                    if (XR.OpenFile(MS) == 0)
                    {
                        isFSM = XR.GetNodeValue("FatturaElettronicaHeader/DatiTrasmissione/FormatoTrasmissione", "", "").ToString().Trim().ToUpper().StartsWith("FSM");
                        try
                        {
                            XR.GetNodeValue(isFSM == false ? "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdPaese" : "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdPaese", "", "").ToString().Trim();
                            VPiva = XR.GetNodeValue(isFSM == false ? "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice" : "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/IdFiscaleIVA/IdCodice", "", "").ToString().Trim();
                        }
                        catch (Exception ex)
                        {
                            VPiva = "";
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile reperire dal file xml la partita iva del cessionario/committente.");
                        }
                        if (string.IsNullOrEmpty(VPiva))
                        {
                            // Provo a vedere se c'è il codice fiscale
                            try
                            {
                                VPiva = XR.GetNodeValue(isFSM == false ? "FatturaElettronicaHeader/CessionarioCommittente/DatiAnagrafici/CodiceFiscale" : "FatturaElettronicaHeader/CessionarioCommittente/IdentificativiFiscali/CodiceFiscale", "", "").ToString().Trim();
                            }
                            catch (Exception ex)
                            {
                                VPiva = "";
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Impossibile reperire dal file xml il codice fiscale del cessionario/committente.");
                            }
                        }

                        MS.Close();
                        MS.Dispose();
                    }
                    if (string.IsNullOrEmpty(VPiva))
                    {
                        ErrorFepDBUpdate += "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : impossibile reperire PIVA/Cod.Fisc.";
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : impossibile reperire PIVA/Cod.Fisc.");
                    }
                    else
                    {
                        dbTableTestaXml.ClearAllFieldsValue();
                        dbTableTestaXml.SetFieldValue("PIVA", VPiva);
                        if (dbTableTestaXml.Update("IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim()) != 0)
                        {
                            ErrorFepDBUpdate += "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : " + dbTableTestaXml.GetLastSqlError();
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore aggiornamento PIVA (TESTAXML) per record con IDTESTATA = " + dbCrs.GetCurrentItem().GetFieldValue("IDTESTATA").ToString().Trim() + " : " + dbTableTestaXml.GetLastSqlError());
                        }
                    }
                    dbCrs.MoveNext();
                }

                // As in step 13, any collected error overwrites FEPDBUpdate.err and returns before
                // the release is advanced to 14.
                if (!string.IsNullOrEmpty(ErrorFepDBUpdate))
                {
                    System.IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger\\FEPDBUpdate.err", ErrorFepDBUpdate);
                    return FncRetValDataModule.UpdatePIvaVoidError;
                }

                if (UpdateCfgRec(DBRELEASE, null, 14) != 0)
                {
                    return FncRetValDataModule.UpdateCfgFatElReleaseDBError;
                }
            }
            
            // Step 15 copies RIFORDINE into RIFORDINEEX on every FEPTESTANSO row in a single
            // statement. A failure writes the SQL error to FEPDBUpdate.err and returns before the
            // release becomes 15.
            if (DBReleaseBefore < 15)
            {
                // Aggiornamento campo RIFORDINEEX (FEPTESTANSO)
                if (dbTableTestaNso.ExecuteNoQuery("UPDATE FEPTESTANSO SET RIFORDINEEX = RIFORDINE", false) != 0)
                {
                    System.IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\AlmeDexOBVARIX\\DPSLogger\\FEPDBUpdate.err", "Errore aggiornamento FEPTESTANSO : " + dbTableTestaNso.GetLastSqlError());
                    return FncRetValDataModule.UpdateRifOrdNsoExError;
                }

                if (UpdateCfgRec(DBRELEASE, null, 15) != 0)
                {
                    return FncRetValDataModule.UpdateCfgFatElReleaseDBError;
                }
            }

            // Step 52 copies IDSDI from the notes into each TESTAXML header in pages, first for
            // TIPOREG 'A' and then for 'V'. lastIDTESTATA -2 marks the first page, which has no
            // lower bound. Every later page asks for IDTESTATA greater than the last one seen, so
            // pages move forward in ascending IDTESTATA without OFFSET.
            if (DBReleaseBefore < 52) //UPDATE DB TO VER 52
            {
                string[] tiporeg = { "A", "V" };
                // step is the page size, 500 rows, used by each limit clause below.
                int step = 500;
                int lastIDTESTATA = -2;
                int errori = 0;
                int successo = 0;
                int cicli = 0;
                bool hasRows = true;
                DataSet dataSet = new DataSet();
                IDbTransaction transaction = null;

                DateTime _start = DateTime.Now;
                dbTableTestaXml.dbConnection.WriteUpdateInLog("Inizio esecuzione passo 52", true, false);

                //fepCheck_Idsdi
                dbTableTestaXml.dbConnection.WriteUpdateInLog("Aggiornamento campo TESTAXML.IDSDI record pregressi", false, false);
                //Update TESTAXML.IDSDI with NOTEXML.IDSDI
                foreach (string tipo in tiporeg)
                {
                    // The lower bound restarts for each TIPOREG value. cicli keeps counting across
                    // both values, so cycle numbers in the log continue from 'A' into 'V'.
                    lastIDTESTATA = -2;
                    do
                    {
                        cicli++;
                        errori = 0;
                        successo = 0;

                        dbTableTestaXml.SetSelectExcludedFields("FILEXML");
                        string Sql = "SELECT ";
                        // SQL Server limits the page with TOP right after SELECT; the other DBMS
                        // get their limit after ORDER BY below.
                        if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server") == true)
                        {
                            Sql += string.Format("TOP {0} ", step);
                        }

                        // Every selected column is aliased as table name plus field name, for
                        // example TESTAXML.IDTESTATA AS TESTAXMLIDTESTATA. The rows are read back
                        // below by the literal names TESTAXMLIDTESTATA and NOTEXMLIDSDI, which
                        // match only while the table names are TESTAXML and NOTEXML. The trailing
                        // comma is followed by the N.IDSDI column.
                        foreach (FieldClass Fld in dbTableTestaXml.Fields)
                        {
                            if (Fld.ExcludedFromSelect == false)
                                Sql += dbTableTestaXml.TableName.ToUpper() + "." + Fld.Name.ToUpper() + " AS " + dbTableTestaXml.TableName.ToUpper() + Fld.Name.ToUpper() + ", ";
                        }
                        // On Oracle 8, recognised by a DBMSVER starting with 8 or 08, the join is
                        // written with a comma in FROM and the (+) outer-join marker in WHERE.
                        // That release lacks ANSI LEFT JOIN; every other DBMS and Oracle version
                        // uses LEFT JOIN with ON.
                        if (dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("oracle") == true && (dbTableNoteXml.dbConnection.DBMSVER.StartsWith("8") == true || dbTableNoteXml.dbConnection.DBMSVER.StartsWith("08") == true))
                        {
                            Sql += "N." + "IDSDI AS " + dbTableNoteXml.TableName.ToUpper() + "IDSDI FROM " + dbTableTestaXml.TableName.ToUpper() + ", ";
                        }
                        else
                        {
                            Sql += "N." + "IDSDI AS " + dbTableNoteXml.TableName.ToUpper() + "IDSDI FROM " + dbTableTestaXml.TableName.ToUpper() + " LEFT JOIN ";
                        }
                        // The note subquery groups by IDTESTATA and IDSDI so that repeated pairs
                        // collapse into one row. Outside Oracle it also groups by CODNOTIF and
                        // names the derived table with AS, which Oracle does not accept for table
                        // aliases. A header matched by several rows is updated once per row, and
                        // the value from whichever row comes last remains.
                        if (dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("oracle") == true)
                        {
                            Sql += "(SELECT " + dbTableNoteXml.TableName.ToUpper() + "." + "IDTESTATA, " + dbTableNoteXml.TableName.ToUpper() + "." + "IDSDI" + " FROM " + dbTableNoteXml.TableName.ToUpper() + 
                                        " GROUP BY " + dbTableNoteXml.TableName.ToUpper() + "." + "IDTESTATA, " + dbTableNoteXml.TableName.ToUpper() + "." + "IDSDI" + ") N ";
                        }
                        else
                        {
                            Sql += "(SELECT " + dbTableNoteXml.TableName.ToUpper() + "." + "IDTESTATA, " + dbTableNoteXml.TableName.ToUpper() + "." + "CODNOTIF, " + dbTableNoteXml.TableName.ToUpper() + "." + "IDSDI" + " FROM " + dbTableNoteXml.TableName.ToUpper() + 
                                        " GROUP BY " + dbTableNoteXml.TableName.ToUpper() + "." + "IDTESTATA, " + dbTableNoteXml.TableName.ToUpper() + "." + "IDSDI, " + dbTableNoteXml.TableName.ToUpper() + "." + "CODNOTIF" + ") AS N ";
                        }
                        if (dbTableNoteXml.dbConnection.DBMS.ToLower().Contains("oracle") == true)
                        {
                            if (dbTableNoteXml.dbConnection.DBMSVER.StartsWith("8") == true || dbTableNoteXml.dbConnection.DBMSVER.StartsWith("08") == true)
                            {
                                Sql += "WHERE " + dbTableTestaXml.TableName.ToUpper() + "." + "IDTESTATA = N." + "IDTESTATA(+) ";
                                Sql += "AND " + dbTableTestaXml.TableName.ToUpper() + "." + "TIPOREG = " + "'" + tipo + "'" + " ";
                            }
                            else
                            {
                                Sql += "ON " + dbTableTestaXml.TableName.ToUpper() + "." + "IDTESTATA = N." + "IDTESTATA ";
                                Sql += "WHERE " + dbTableTestaXml.TableName.ToUpper() + "." + "TIPOREG = " + "'" + tipo + "'" + " ";
                            }
                        }
                        else
                        {
                            Sql += "ON " + dbTableTestaXml.TableName.ToUpper() + "." + "IDTESTATA = N." + "IDTESTATA ";
                            Sql += "WHERE " + dbTableTestaXml.TableName.ToUpper() + "." + "TIPOREG = " + "'" + tipo + "'" + " ";
                        }

                        if (lastIDTESTATA != -2)
                            Sql += string.Format("AND {0}.IDTESTATA > {1} ", dbTableTestaXml.TableName.ToUpper(), lastIDTESTATA);

                        Sql += "ORDER BY " + dbTableTestaXml.TableName.ToUpper() + "." + "IDTESTATA ";

                        // MySQL, PostgreSQL, SQLite and MariaDB get LIMIT, and DB2 gets FETCH
                        // FIRST. Oracle wraps the whole query and filters on ROWNUM, which then
                        // takes the first rows of the already ordered inner result. A DBMS
                        // matching none of these names gets no limit, so one page holds every row
                        // and the next page comes back empty.
                        if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mysql") || dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("postgresql") || dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sqlite") || dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("mariadb"))
                        {
                            Sql += string.Format("LIMIT {0} ", step);
                        }
                        else if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("db2"))
                        {
                            Sql += string.Format("FETCH FIRST {0} ROWS ONLY ", step);
                        }

                        if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("oracle"))
                        {
                            Sql = string.Format("SELECT * FROM ({0}) WHERE ROWNUM <= {1} ", Sql, step);
                        }
                        DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Query selezione update passo 52 - sql = " + Sql);

                        IDataReader outDbReader = null;
                        // When the query fails, hasRows is cleared and the loop ends for this
                        // registry type.
                        if (dbTableTestaXml.ExecuteQuery(Sql, ref outDbReader, true) == 0)
                        {
                            // The DataSet and its single table are reused for every page. Clear
                            // drops the previous page's rows, CHECK_IDSDI is added only on the
                            // first pass, and Load fills Tables[0] from the reader, which is then
                            // closed.
                            dataSet.Clear();
                            if (!dataSet.Tables.Contains("CHECK_IDSDI"))
                            {
                                dataSet.Tables.Add(new DataTable("CHECK_IDSDI"));
                            }
                            dataSet.Tables[0].Load(outDbReader);
                            outDbReader.Close();
                            outDbReader.Dispose();

                            // An empty page ends the loop for this TIPOREG value.
                            hasRows = dataSet.Tables[0].Rows.Count > 0;

                            if (hasRows == true)
                            {
                                // A transaction is opened only when the page has rows, and every
                                // update of the page joins it.
                                transaction = dbTableTestaXml.dbConnection.StartTransaction();
                            }

                            foreach (DataRow row in dataSet.Tables[0].Rows)
                            {
                                dbTableTestaXml.ClearAllFieldsValue();
                                // A header with no matching note comes back with a DBNull IDSDI,
                                // not null. DBNull.ToString gives an empty string, so such a
                                // header's IDSDI is set to ''.
                                dbTableTestaXml.SetFieldValue("IDSDI", row["NOTEXMLIDSDI"] != null ? row["NOTEXMLIDSDI"].ToString() : "");
                                // lastIDTESTATA advances for every row whatever the update's
                                // outcome, so the next page starts after this one even when this
                                // one fails.
                                if (dbTableTestaXml.Update("IDTESTATA = " + row["TESTAXMLIDTESTATA"].ToString(), transaction) != 0)
                                {
                                    errori++;
                                }
                                else
                                {
                                    successo++;
                                }
                                lastIDTESTATA = Convert.ToInt32(row["TESTAXMLIDTESTATA"]);
                            }

                            // A page with no failed update is committed, and one or more failures
                            // roll back the whole page. A rolled-back page is not retried, and the
                            // step still goes on to record release 52.
                            if (errori == 0)
                            {
                                dbTableTestaXml.dbConnection.DoCommit(ref transaction);
                                dbTableTestaXml.dbConnection.WriteUpdateInLog(String.Format("                 Ciclo {0} : elaborati {1} [di {2} record] con successo", cicli, successo.ToString(), dataSet.Tables[0].Rows.Count), false, false);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("Aggiornati {0} record", successo));
                            }
                            else
                            {
                                dbTableTestaXml.dbConnection.DoRollBack(ref transaction);
                                dbTableTestaXml.dbConnection.WriteUpdateInLog(string.Format("                Ciclo {0} : fallito aggiornamento record. {1} [su {2} record] errori", cicli, errori, dataSet.Tables[0].Rows.Count), false, false);
                                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Aggiornamento records fallito. {0} errori", errori));
                            }
                        }
                        else
                        {
                            // The failed query is only logged: the step is not aborted and still
                            // records release 52.
                            hasRows = false;
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Query selezione update passo 52 fallita : " + dbTableTestaXml.GetLastSqlError());
                        }
                    } while (hasRows == true);
                }

                DateTime _end = DateTime.Now;
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Passo di aggiornamento 52 eseguito in " + (_end - _start));
                dbTableTestaXml.dbConnection.WriteUpdateInLog("Esecuzione sql : UPDATE CFGFATEL SET NDATA = 52 WHERE CODICE = 99999", false, false);
                // Release 52 is stored in the DBRELEASE row, and a failure here ends the run. The
                // log line above only prints the statement as text.
                if (UpdateCfgRec(DBRELEASE, null, 52) != 0)
                {
                    dbTableTestaXml.dbConnection.WriteUpdateInLog("                Fallito (" + dbTableTestaXml.GetLastSqlError() + ")", false, false);
                    return FncRetValDataModule.UpdateCfgFatElReleaseDBError;
                }
                dbTableTestaXml.dbConnection.WriteUpdateInLog("                 Eseguito con successo", false, false);

                //Update release to 52 for CFGFATEL.CODICE = 99999 & 99998
                dbTableTestaXml.dbConnection.WriteUpdateInLog("Esecuzione sql : UPDATE CFGFATEL SET NDATA = 52 WHERE CODICE = 99998", false, false);
                // The DBRELBEFORESTEP row also gets NDATA 52, but a failure there is only logged
                // and the method carries on.
                dbTableCfg.ClearAllFieldsValue();
                dbTableCfg.SetFieldValue("NDATA", 52);
                if (dbTableCfg.Update(String.Format("CODICE = {0}", DBRELBEFORESTEP)) != 0)
                {
                    dbTableTestaXml.dbConnection.WriteUpdateInLog("                Fallito (" + dbTableTestaXml.GetLastSqlError() + ")", false, false);
                }
                else
                {
                    dbTableTestaXml.dbConnection.WriteUpdateInLog("                 Eseguito con successo", false, false);
                }
            }

            // Step 54 applies the paging pattern of step 52 to FEPTESTANSO, copying ENDPCONTACT
            // into ENDPCONTACTEX on every row. It runs for stored releases below 54, including -1.
            if (DBReleaseBefore < 54) //UPDATE DB TO VER 54
            {
                int step = 500;
                int lastIDTESTATA= -2;
                int errori = 0;
                int successo = 0;
                int cicli = 0;
                bool hasRows = true;
                DataSet dataSet = new DataSet();
                IDbTransaction transaction = null;

                DateTime _start = DateTime.Now;
                dbTableTestaNso.dbConnection.WriteUpdateInLog("Inizio esecuzione passo 54", true, false);

                //fepCheck_ENDPCONTACTEX
                dbTableTestaNso.dbConnection.WriteUpdateInLog("Aggiornamento campo FEPTESTANSO.ENDPCONTACTEX record pregressi", false, false);
                //Update FEPTESTANSO.ENDPCONTACTEX with FEPTESTANSO.ENDPCONTACT
                lastIDTESTATA = -2;
                do
                {
                    cicli++;
                    errori = 0;
                    successo = 0;

                    // FILEXML is excluded here too. Unlike step 52 there is no join and no TIPOREG
                    // loop, so the whole table is paged once by IDTESTATA.
                    dbTableTestaNso.SetSelectExcludedFields("FILEXML");
                    string Sql = "SELECT ";
                    if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("sql server") == true)
                    {
                        Sql += string.Format("TOP {0} ", step);
                    }

                    foreach (FieldClass Fld in dbTableTestaNso.Fields)
                    {
                        if (Fld.ExcludedFromSelect == false)
                            Sql += dbTableTestaNso.TableName.ToUpper() + "." + Fld.Name.ToUpper() + " AS " + dbTableTestaNso.TableName.ToUpper() + Fld.Name.ToUpper() + ", ";
                    }
                    // The field loop leaves a trailing comma and space, which are removed because
                    // FROM follows directly. For example, "A AS XA, B AS XB, " becomes "A AS XA, B
                    // AS XB".
                    Sql = Sql.Substring(0, Sql.Length - 2); //Remove ','
                    Sql += " FROM " + dbTableTestaNso.TableName.ToUpper() + " ";

                    // With no join there is no earlier WHERE, so the lower bound opens the WHERE
                    // clause itself.
                    if (lastIDTESTATA != -2)
                        Sql += string.Format("WHERE {0}.IDTESTATA > {1} ", dbTableTestaNso.TableName.ToUpper(), lastIDTESTATA);

                    Sql += "ORDER BY " + dbTableTestaNso.TableName.ToUpper() + "." + "IDTESTATA ";

                    if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("mysql") || dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("postgresql") || dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("sqlite") || dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("mariadb"))
                    {
                        Sql += string.Format("LIMIT {0} ", step);
                    }
                    else if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("db2"))
                    {
                        Sql += string.Format("FETCH FIRST {0} ROWS ONLY ", step);
                    }

                    if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("oracle"))
                    {
                        Sql = string.Format("SELECT * FROM ({0}) WHERE ROWNUM <= {1} ", Sql, step);
                    }
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Query selezione update passo 54 - sql = " + Sql);

                    IDataReader outDbReader = null;
                    if (dbTableTestaNso.ExecuteQuery(Sql, ref outDbReader, true) == 0)
                    {
                        dataSet.Clear();
                        if (!dataSet.Tables.Contains("CHECK_ENDPCONTACTEX"))
                        {
                            dataSet.Tables.Add(new DataTable("CHECK_ENDPCONTACTEX"));
                        }
                        dataSet.Tables[0].Load(outDbReader);
                        outDbReader.Close();
                        outDbReader.Dispose();

                        hasRows = dataSet.Tables[0].Rows.Count > 0;

                        if (hasRows == true)
                        {
                            transaction = dbTableTestaNso.dbConnection.StartTransaction();
                        }

                        foreach (DataRow row in dataSet.Tables[0].Rows)
                        {
                            dbTableTestaNso.ClearAllFieldsValue();
                            // As in step 52, a DBNull ENDPCONTACT converts to an empty string.
                            dbTableTestaNso.SetFieldValue("ENDPCONTACTEX", row["FEPTESTANSOENDPCONTACT"] != null ? row["FEPTESTANSOENDPCONTACT"].ToString() : "");
                            if (dbTableTestaNso.Update("IDTESTATA = " + row["FEPTESTANSOIDTESTATA"].ToString(), transaction) != 0)
                            {
                                errori++;
                            }
                            else
                            {
                                successo++;
                            }
                            lastIDTESTATA = Convert.ToInt32(row["FEPTESTANSOIDTESTATA"]);
                        }

                        // The per-page rule of step 52 applies: any failed update rolls back the
                        // page, and the page is not retried.
                        if (errori == 0)
                        {
                            dbTableTestaNso.dbConnection.DoCommit(ref transaction);
                            dbTableTestaNso.dbConnection.WriteUpdateInLog(String.Format("                 Ciclo {0} : elaborati {1} [di {2} record] con successo", cicli, successo.ToString(), dataSet.Tables[0].Rows.Count), false, false);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, string.Format("Aggiornati {0} record", successo));
                        }
                        else
                        {
                            dbTableTestaNso.dbConnection.DoRollBack(ref transaction);
                            dbTableTestaNso.dbConnection.WriteUpdateInLog(string.Format("                Ciclo {0} : fallito aggiornamento record. {1} [su {2} record] errori", cicli, errori, dataSet.Tables[0].Rows.Count), false, false);
                            DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Aggiornamento records fallito. {0} errori", errori));
                        }
                    }
                    else
                    {
                        hasRows = false;
                        DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Query selezione update passo 54 fallita : " + dbTableTestaNso.GetLastSqlError());
                    }
                } while (hasRows == true);

                DateTime _end = DateTime.Now;
                DPSLogger.WriteLog(DPSLogger.LogLevel.INFO, "Passo di aggiornamento 54 eseguito in " + (_end - _start));
                dbTableTestaNso.dbConnection.WriteUpdateInLog("Esecuzione sql : UPDATE CFGFATEL SET NDATA = 54 WHERE CODICE = 99999", false, false);
                // Release 54 is stored in the DBRELEASE row, and a failure here ends the run; a
                // failure on the DBRELBEFORESTEP copy below is only logged.
                if (UpdateCfgRec(DBRELEASE, null, 54) != 0)
                {
                    dbTableTestaNso.dbConnection.WriteUpdateInLog("                Fallito (" + dbTableTestaNso.GetLastSqlError() + ")", false, false);
                    return FncRetValDataModule.UpdateCfgFatElReleaseDBError;
                }
                dbTableTestaNso.dbConnection.WriteUpdateInLog("                 Eseguito con successo", false, false);

                //Update release to 54 for CFGFATEL.CODICE = 99999 & 99998
                dbTableTestaNso.dbConnection.WriteUpdateInLog("Esecuzione sql : UPDATE CFGFATEL SET NDATA = 54 WHERE CODICE = 99998", false, false);
                dbTableCfg.ClearAllFieldsValue();
                dbTableCfg.SetFieldValue("NDATA", 54);
                if (dbTableCfg.Update(String.Format("CODICE = {0}", DBRELBEFORESTEP)) != 0)
                {
                    dbTableTestaNso.dbConnection.WriteUpdateInLog("                Fallito (" + dbTableTestaNso.GetLastSqlError() + ")", false, false);
                }
                else
                {
                    dbTableTestaNso.dbConnection.WriteUpdateInLog("                 Eseguito con successo", false, false);
                }
            }

            // Imposta la release del database all'ultima attesa
            if (UpdateCfgRec(DBRELEASE, null, ExpectedDBRel) != 0)
            {
                // A failure to store ExpectedDBRel returns -1 instead of a named
                // FncRetValDataModule code. On success the release becomes ExpectedDBRel whichever
                // blocks ran, and the next run compares against that value.
                return -1;
            }

            
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "CreateTables : return 0");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DataModule - CreateTables : return 0");
            // 0 is returned only after every stage above has succeeded.
            return 0;
        }

        #endregion "CreateTables"

        #endregion "METODI PUBBLICI"

    }
}
