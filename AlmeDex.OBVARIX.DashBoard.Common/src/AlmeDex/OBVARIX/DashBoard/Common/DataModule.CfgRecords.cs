/*
 * Keeps the configuration table seeded and edited, checks user logins, and lists the years found
 * in the invoice and order header tables. CheckCfgTable reads every configuration row once, asks
 * dbTableCfg_CheckRecInTable whether each required numeric key is present, and calls InsertCfgRec
 * for each missing one. InsertCfgRec and UpdateCfgRec both work through the field buffer of the
 * shared dbTableCfg object, so each sets its values and runs its statement in one step. The two
 * OnError handlers keep the latest SQL message in lastSqlError, and the year methods merge the
 * results of two DISTINCT queries into one list that the caller supplies.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using System.Diagnostics;

using System.Data;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class DataModule : UserControl
    {
        /// <summary>
        /// Returns 0 when every required key exists or was inserted, 1 when the table is missing,
        /// and -1 as soon as one insert fails. Rows inserted before that failure stay in the table,
        /// so a later call only adds the rest.
        /// </summary>
        public int CheckCfgTable()
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "CheckCfgTable, inizio");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable, inizio");

            try
            {
                // A failed schema refresh is only logged, and the check goes on with whatever
                // schema the connection already has.
                dbTableCfg.dbConnection.RefreshSchema();
            }
            catch (Exception e1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Errore RefreshSchema : " + e1.Message);
            }

            // A result of 0 from TableExists means the table is there; the else branch handles any
            // other value.
            if (dbTableCfg.TableExists() == 0)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Check CfgFatEl fields, sql = SELECT * FROM CFGFATEL");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable,  SELECT * FROM CFGFATEL");
                // All rows are read once, before any insert, and every presence check below scans
                // this same list. Rows added during this call are not in it, which does no harm
                // because each key is checked only once.
                List<DBTableObj> queryList = dbTableCfg.Select(null, true);

                // The release row stores ExpectedDBRel (54) in NDATA, so a newly seeded table
                // reports the release this build expects; an existing row keeps its stored value.
                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", DBRELEASE, queryList)))
                    if (InsertCfgRec(DBRELEASE, "Livello di aggiornamento base dati", ExpectedDBRel) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGNUMERTESTA, queryList)))
                    if (InsertCfgRec(CFGNUMERTESTA, "Numeratore record testata", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGNUMERRIGA, queryList)))
                    if (InsertCfgRec(CFGNUMERRIGA, "Numeratore record righe", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGNUMERATTACH, queryList)))
                    if (InsertCfgRec(CFGNUMERATTACH, "Numeratore allegati", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGNUMERNOTIF, queryList)))
                    if (InsertCfgRec(CFGNUMERNOTIF, "Numeratore righe notifica", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGNUMERCONSERV, queryList)))
                    if (InsertCfgRec(CFGNUMERCONSERV, "Numeratore file messa in conservazione", 0) != 0)
                        return -1;

                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable : Check record CFGXSL1 exists");
                // For the stylesheet rows the path goes in SDATA and NDATA is 0. For example,
                // CFGXSL1 (50) gets CommonApplicationData, a backslash, SubDataFolder, a backslash
                // and XSLASSOSOFTWARE.
                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGXSL1, queryList)))
                    if (InsertCfgRec(CFGXSL1, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder + @"\" + XSLASSOSOFTWARE, 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGXSL2, queryList)))
                    if (InsertCfgRec(CFGXSL2, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder + @"\" + XSLAdE, 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGXSL3, queryList)))
                    if (InsertCfgRec(CFGXSL3, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder + @"\" + XSLVARHUB, 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGXSL4, queryList)))
                    if (InsertCfgRec(CFGXSL4, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder + @"\" + XSLCUSTOM, 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGXSLDEFAULT, queryList)))
                    if (InsertCfgRec(CFGXSLDEFAULT, "Foglio di stile di default", 0) != 0)
                        return -1;

                // Unlike most options, CFGXSLREQTYPE, CFGSAVEMAILAS and CFGZIPMULTIPLEINVOCES are
                // seeded with NDATA 1 rather than 0.
                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGXSLREQTYPE, queryList)))
                    if (InsertCfgRec(CFGXSLREQTYPE, "Tipo selezione foglio stile", 1) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGSAVEMAILCOPY, queryList)))
                    if (InsertCfgRec(CFGSAVEMAILCOPY, "Salva copia email", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGSAVEMAILAS, queryList)))
                    if (InsertCfgRec(CFGSAVEMAILAS, "Salva copia email come", 1) != 0)
                        return -1;

                // CFGSAVEMAILPATH is seeded with an empty SDATA, so the save path has no value
                // until it is set.
                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGSAVEMAILPATH, queryList)))
                    if (InsertCfgRec(CFGSAVEMAILPATH, "", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGSENDB2BNOSIGN, queryList)))
                    if (InsertCfgRec(CFGSENDB2BNOSIGN, "Consenti invio fatture non firmate (B2B)", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGZIPMULTIPLEINVOCES, queryList)))
                    if (InsertCfgRec(CFGZIPMULTIPLEINVOCES, "Consenti compressione per invio fatture", 1) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGENABLEVARHUB, queryList)))
                    if (InsertCfgRec(CFGENABLEVARHUB, "Utilizza servizio Var Hub", 0) != 0)
                        return -1;

                if (!dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", CFGUSEGENERICHUB, queryList)))
                    if (InsertCfgRec(CFGUSEGENERICHUB, "Utilizza servizio HUB generico", 0) != 0)
                        return -1;

                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "CheckCfgTable, fine (ret=0)");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable, fine (ret=0)");
                return 0;
            }
            else
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "La tabella CFGFATEL non esiste");
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "CheckCfgTable, fine (ret=1)");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable, la tabella CFGFATEL non esiste");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CheckCfgTable, fine (ret=1)");
                return 1;
            }
        }

        /// <summary>
        /// Loads CODICE, SDATA and NDATA into the shared field buffer of dbTableCfg and inserts one
        /// row, inside trans when one is given. It returns the code from Insert, where 0 means
        /// success, or -1 if any step throws. Unlike UpdateCfgRec, it does not clear the other
        /// buffer fields first.
        /// </summary>
        public int InsertCfgRec(int codrec, string sdata, double ndata, IDbTransaction trans = null)
        {
            int retval = 0;

            try
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Inserimento record CFGFATEL : CODICE = " + codrec + ", SDATA = '" + sdata + "', NDATA = " + ndata);

                dbTableCfg.SetFieldValue("CODICE", codrec);
                dbTableCfg.SetFieldValue("SDATA", sdata);
                dbTableCfg.SetFieldValue("NDATA", ndata);

                if ((retval = dbTableCfg.Insert(trans)) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore inserimento : retval = " + retval);
                }

                return retval;
            }
            catch (Exception e1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore inserimento : " + e1.Message);
                return -1;
            }
        }

        /// <summary>
        /// Clearing the buffer first means only the values passed in are written. A null or empty
        /// sdata leaves SDATA as stored, and the default double.MinValue leaves NDATA as stored.
        /// For example, UpdateCfgRec(CFGSAVEMAILAS, null, 2) writes only NDATA = 2 on the row where
        /// CODICE = 151. Because of these sentinels, this method cannot set SDATA to an empty
        /// string or NDATA to double.MinValue.
        /// </summary>
        public int UpdateCfgRec(int codrec, string sdata = null, double ndata = double.MinValue)
        {
            int retval = 0;

            try
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Aggiornamento record CFGFATEL : CODICE = " + codrec + ", SDATA = '" + sdata + "', NDATA = " + ndata);

                dbTableCfg.ClearAllFieldsValue();

                if (!string.IsNullOrEmpty(sdata))
                    dbTableCfg.SetFieldValue("SDATA", sdata);

                if (ndata != double.MinValue)
                    dbTableCfg.SetFieldValue("NDATA", ndata);

                // The key is an int, so the WHERE text is built from a number. The method returns
                // the code from Update, or -1 when an exception is thrown.
                if ((retval = dbTableCfg.Update("CODICE = " + codrec)) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore aggiornamento : retval = " + retval);
                }

                return retval;
            }
            catch (Exception e1)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore aggiornamento : " + e1.Message);
                return -1;
            }
        }

        /// <summary>
        /// Returns true only when the connection is open, the users table exists and an active row
        /// (STATO = 'S') with CODICE equal to user is found, and then only if PWDNULL is 'S' or the
        /// trimmed SPPPWD equals pwd exactly.
        /// </summary>
        public bool CheckUser(string user, string pwd)
        {
            // La connessione al database deve essere aperta.
            if (!dbTableUsers.dbConnection.IsConnected)
                return false;

            // La tabella degli utenti deve esistere nel database.
            if (dbTableUsers.TableExists() != 0)
                return false;

            DBTableObj dbObject;
            // Single quotes in user are doubled so the name stays inside the SQL literal; for
            // example, a'b becomes 'a''b'. A null user is searched as an empty string.
            CDataCursor dbCursor = dbTableUsers.Select2("CODICE = '" + (user ?? "").Replace("'", "''") + "' AND STATO ='S'", null);

            if (dbCursor.Eof)
                return false;

            // Only the first matching row is checked.
            dbObject = dbCursor.GetCurrentItem();

            // A row flagged PWDNULL = 'S' is accepted whatever pwd is passed.
            if (dbObject.GetFieldValue("PWDNULL", false).ToString().Trim().Equals("S"))
                return true;

            // Only the stored value is trimmed, so a pwd with trailing spaces does not match, and
            // a null pwd makes Equals return false.
            return dbObject.GetFieldValue("SPPPWD", false).ToString().Trim().Equals(pwd);
        }

        /// <summary>
        /// Both OnError handlers write the same lastSqlError field, so it holds the latest message
        /// from either table and the earlier message is lost.
        /// </summary>
        private void dbTableTestaXml_OnError(object sender, DBTableObj.OnErrorEventArgs e)
        {
            lastSqlError = e.Message;

            DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore sql (testa) : " + e.Message);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] Errore sql (testa) : " + e.Message);
        }

        private void dbTableRigheXml_OnError(object sender, DBTableObj.OnErrorEventArgs e)
        {
            lastSqlError = e.Message;

            DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore sql (righe) : " + e.Message);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] Errore sql (righe) : " + e.Message);
        }

        /// <summary>
        /// Returns true when any row in e.Cursor has e.KeyField equal to e.KeyVal, comparing both
        /// as Int32, so a stored 99999.0 matches the key 99999. It returns false for a null cursor,
        /// an empty key field or a null key value. It also stops with false at the first row whose
        /// key field is null, even when a later row would match. A value that Convert.ToInt32
        /// cannot convert throws out of this method, and CheckCfgTable does not catch it.
        /// </summary>
        public bool dbTableCfg_CheckRecInTable(object sender, DBTableObj.CheckRecInTableEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "dbTableCfg_CheckRecInTable : Start");
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "KeyField = " + e.KeyField + " KeyVal = " + e.KeyVal);
            if (e.Cursor == null)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Cursore vuoto");
                return false;
            }

            if (string.IsNullOrEmpty(e.KeyField))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "KeyField vuoto");
                return false;
            }

            if (e.KeyVal == null)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "KeyVal vuoto");
                return false;
            }

            object recordKey = null;
            foreach (DBTableObj dbObject in e.Cursor)
            {
                recordKey = dbObject.GetFieldValue(e.KeyField, false);
                if (recordKey == null)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "AppKey vuoto");
                    return false;
                }

                if (Convert.ToInt32(recordKey) == Convert.ToInt32(e.KeyVal))
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Return true");
                    return true;
                }
            }
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Return false");

            // This end message is logged only on the no-match path; the early returns above skip
            // it.
            DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "dbTableCfg_CheckRecInTable : End");

            return false;
        }


        /// <summary>
        /// Genera la lista di tutti gli anni presenti nel database delle fatture inviate/ricevute
        /// </summary>
        /// <param name="years">IN/OUT : Lista con l'elenco degli anni</param>
        /// <returns>0 = OK</returns>
        public int GetYearList(ref List<string> years)
        {
            // Returns -1 when the invoice header connection is closed, -2 for a null list and -3
            // when either query throws. On 0, the list holds the years from both tables. Only the
            // connection of dbTableTestaXml is tested, and it is tested for both queries.
            if (!dbTableTestaXml.dbConnection.IsConnected)
                return -1;

            if (years == null)
                return -2;

            years.Clear();

            String sql = "";
            // SQL Server names the substring function SUBSTRING, while the other engines use
            // SUBSTR. Both take the first four characters of DATAFAT, so a value beginning with
            // 2023 gives 2023.
            if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
            {
                sql = "SELECT DISTINCT(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4)) AS YEAR FROM " + dbTableTestaXml.TableName.ToUpper() + " ORDER BY SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4) DESC";
            }
            else
            {
                sql = "SELECT DISTINCT(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4)) AS YEAR FROM " + dbTableTestaXml.TableName.ToUpper() + " ORDER BY SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4) DESC";
            }

            IDataReader reader = null;
            try
            {
                // When ExecuteQuery returns a nonzero code, no years are added from this table.
                if (dbTableTestaXml.ExecuteQuery(sql, ref reader, true) == 0)
                {
                    while (reader.Read())
                    {
                        years.Add(reader["YEAR"].ToString().Trim());
                    }
                }
                reader.Close();
            }
            catch (Exception)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore ricreando elenco anni presenti in TESTAXML");

                if (reader != null)
                    reader.Close();

                return -3;
            }

            // The order header query reuses reader, and its dialect is chosen from the DBMS of the
            // invoice connection.
            if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
            {
                sql = "SELECT DISTINCT(SUBSTRING(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4)) AS YEAR FROM " + dbTableTestaNso.TableName.ToUpper() + " ORDER BY SUBSTRING(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4) DESC";
            }
            else
            {
                sql = "SELECT DISTINCT(SUBSTR(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4)) AS YEAR FROM " + dbTableTestaNso.TableName.ToUpper() + " ORDER BY SUBSTR(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4) DESC";
            }

            try
            {
                if (dbTableTestaNso.ExecuteQuery(sql, ref reader, true) == 0)
                {
                    while (reader.Read())
                    {
                        // Years already present are skipped, and new ones go after the invoice
                        // years, so the list is not sorted as a whole. For example, invoice years
                        // 2023 and 2021 with order years 2022 and 2021 give 2023, 2021, 2022.
                        if (years.IndexOf(reader["YEAR"].ToString().Trim()) == -1)
                            years.Add(reader["YEAR"].ToString().Trim());
                    }
                }
                reader.Close();
            }
            catch (Exception)
            {
                // A failure here returns -3 with the invoice years already in the list.
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore ricreando elenco anni presenti in FEPTESTANSO");

                if (reader != null)
                    reader.Close();

                return -3;
            }

            return 0;
        }

        /// <summary>
        /// Genera la lista di tutti gli anni presenti nel database delle fatture inviate/ricevute
        /// </summary>
        /// <param name="years">IN/OUT : Lista con l'elenco degli anni</param>
        /// <returns>0 = OK</returns>
        public int GetYearListStandAlone(ref List<string> years)
        {
            // Works like GetYearList; the one difference is the second query, whose dialect comes
            // from the own connection of dbTableTestaNso rather than from the invoice connection.
            if (!dbTableTestaXml.dbConnection.IsConnected)
                return -1;

            if (years == null)
                return -2;

            years.Clear();

            String sql = "";
            if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
            {
                sql = "SELECT DISTINCT(SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4)) AS YEAR FROM " + dbTableTestaXml.TableName.ToUpper() + " ORDER BY SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4) DESC";
            }
            else
            {
                sql = "SELECT DISTINCT(SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4)) AS YEAR FROM " + dbTableTestaXml.TableName.ToUpper() + " ORDER BY SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT, 1, 4) DESC";
            }

            IDataReader reader = null;
            try
            {
                if (dbTableTestaXml.ExecuteQuery(sql, ref reader, true) == 0)
                {
                    while (reader.Read())
                    {
                        years.Add(reader["YEAR"].ToString().Trim());
                    }
                }
                reader.Close();
            }
            catch (Exception)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore ricreando elenco anni presenti in TESTAXML");

                if (reader != null)
                    reader.Close();

                return -3;
            }

            // Here the DBMS of dbTableTestaNso decides between SUBSTRING and SUBSTR, so the choice
            // follows the connection of the order table.
            if (dbTableTestaNso.dbConnection.DBMS.ToLower().Contains("sql server"))
            {
                sql = "SELECT DISTINCT(SUBSTRING(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4)) AS YEAR FROM " + dbTableTestaNso.TableName.ToUpper() + " ORDER BY SUBSTRING(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4) DESC";
            }
            else
            {
                sql = "SELECT DISTINCT(SUBSTR(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4)) AS YEAR FROM " + dbTableTestaNso.TableName.ToUpper() + " ORDER BY SUBSTR(" + dbTableTestaNso.TableName.ToUpper() + ".DATAORD, 1, 4) DESC";
            }

            try
            {
                if (dbTableTestaNso.ExecuteQuery(sql, ref reader, true) == 0)
                {
                    while (reader.Read())
                    {
                        // As in GetYearList, only years not yet in the list are appended, after
                        // the invoice years.
                        if (years.IndexOf(reader["YEAR"].ToString().Trim()) == -1)
                            years.Add(reader["YEAR"].ToString().Trim());
                    }
                }
                reader.Close();
            }
            catch (Exception)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.WARN, "Errore ricreando elenco anni presenti in FEPTESTANSO");

                if (reader != null)
                    reader.Close();

                return -3;
            }

            return 0;
        }

    }

}
