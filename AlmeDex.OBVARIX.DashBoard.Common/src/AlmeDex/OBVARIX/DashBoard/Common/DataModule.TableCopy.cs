/*
 * Copies the schema and rows of this module's table objects from the connected source database to
 * a second database given by a connection string, builds create/update SQL for one table, and
 * fills DataSets with invoice header rows. TableCopy finds the DBTableObj fields by reflection. It
 * switches each table object's connection between dbConnection1 (the source) and the target while
 * it creates or updates the table, then pages rows by IDN into the target in transactions of up to
 * 250 inserts. CreateUpdateTable uses the same lookup but only collects statements. The two
 * invoice queries build a SELECT whose aliased columns are added to a new DataTable in the same
 * order, and FillInvoiceStorageDS then copies the reader rows into it by position.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Reflection;

using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class DataModule
    {
        #region Funzioni di 'utilita' database server

        /// <summary>
        /// Returns 0 when every matched table was handled, -1 for an empty target string or a
        /// failed create/update, -2 for an empty table name or a failed insert or IDN read, -3 when
        /// the target cannot connect and -4 when the source is not connected. action 0 only creates
        /// or updates tables, 1 only copies rows and 2 does both; any other value skips both steps.
        /// A tablename of "*" selects every table object.
        /// </summary>
        public int TableCopy(string odbc_bersaglio, string tablename, int action = 2)
        {
            // IDN of the last row read from the source; each page asks for rows with IDN above it,
            // so -1 starts the first page at IDN 0 and up.
            int lastIdInserted = -1;
            int countRecordRead = 0;
            int countRecordInserted = 0;
            // Successful inserts in the open transaction since the last commit; reaching
            // numTableTrans triggers a commit.
            int countRecordToInsertSinceLastDoCommit = 0;

            int retval = 0;

            // Checks run in order (target string, table name, source connection), and each one
            // returns before the target is opened.
            if (string.IsNullOrEmpty(odbc_bersaglio))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "ODBC database bersaglio non impostato.");
                return -1;
            }


            if (string.IsNullOrEmpty(tablename))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Nome tabella non impostato.");
                return -2;
            }

            // The source connection is tested through dbTableTestaXml's connection, and this case
            // writes no log entry.
            if (dbTableTestaXml.dbConnection.IsConnected == false)
            {
                return -4;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Connessione database bersaglio");

            // The target takes the source's connection type; only the connection string differs.
            DBConnection dbConnectionBersaglio = new DBConnection();
            dbConnectionBersaglio.ConnectionType = dbConnection1.ConnectionType;
            dbConnectionBersaglio.ConnectionString = odbc_bersaglio;

            // Connect reports a failure by its return value (it throws only in design mode).
            try
            {
                if (dbConnectionBersaglio.Connect(false) != 0)
                {
                    DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Connessione database bersaglio fallita.");
                    return -3;
                }
                // the target's creation steps are logged beside the company's
                dbConnectionBersaglio.UpdateRelease.PathToLog = dbConnection1.UpdateRelease.PathToLog;
            }
            catch(Exception e)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Connessione database bersaglio fallita : " + e.Message);
                return -3;
            }

            // The whole report is built in this string and written as one Info entry at the end,
            // including when the table loop stops early.
            string log = "Creazione e copia dati tabelle" + Environment.NewLine;
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Copia tabella " + tablename + " - action = " + action.ToString());

            // Collects, by reflection, every instance field of this module whose type is a
            // Component and whose value is non-null; the query is lazy and runs when the foreach
            // enumerates it.
            var componentList = (from field in this.GetType().GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance) where typeof(Component).IsAssignableFrom(field.FieldType) select new { field, component = field.GetValue(this) as Component }).Where(c => c.component != null).Select(c => c.component);
            int retcre = 0;
            // Sets both the page size of each source SELECT and the number of inserts per
            // committed transaction, so a full page of 250 successful inserts ends exactly on a
            // commit.
            int numTableTrans = 250;
            // Names already handled, so when two fields hold table objects with the same
            // TableName, only the first one found is processed.
            List<string> allTableNames = new List<string>();
            foreach(Component comp in componentList)
            {
                // Only objects whose exact type is DBTableObj count (subclasses do not), and names
                // listed in DuplicateTableExcluded are skipped.
                if (comp.GetType() == typeof(DBTableObj) && !DuplicateTableExcluded.Contains(((DBTableObj)comp).TableName) )
                {
                    // Only the argument is upper-cased, so a match needs TableName to be stored in
                    // upper case; e.g. "cfgfatel" matches TableName "CFGFATEL" but not "CfgFatel".
                    if ( tablename.ToUpper().Equals(((DBTableObj)comp).TableName) || tablename.Equals("*") )
                    {
                        if(!allTableNames.Contains(((DBTableObj)comp).TableName))
                        {
                            allTableNames.Add(((DBTableObj)comp).TableName);
                            log = log + Environment.NewLine + "Tabella : " + ((DBTableObj)comp).TableName + Environment.NewLine;
                            ((DBTableObj)comp).dbConnection = dbConnectionBersaglio;
                            if (action == 0 || action == 2)
                            {
                                // With action 0 or 2 these tables are neither created nor copied,
                                // because the continue also skips the data block; with action 1
                                // their rows are copied.
                                if ( ((DBTableObj)comp).TableName.Equals("CFG") || ((DBTableObj)comp).TableName.Equals("FEPHUBRE") || 
                                    (((DBTableObj)comp).TableName.Equals("FEPUSERS") && ConfigData.IsStandAlone == false) )
                                {
                                    ((DBTableObj)comp).dbConnection = dbConnection1;
                                    continue; //tabelle da non sovrascrivere se non autonomi
                                }
                                else
                                {
                                    ((DBTableObj)comp).dbConnection = dbConnectionBersaglio;
                                    ((DBTableObj)comp).dbConnection.UpdateRelease.UpdRelSql.Clear();

                                    // The target's release-update queue was cleared just before
                                    // this, so DoUpdateRel below runs only what this table's
                                    // creation queued.
                                    retcre = ((DBTableObj)comp).CreateTable();
                                    if (retcre == 0)
                                    {
                                        // Stays -1 when the table behind dbTableCfg is missing or
                                        // has no row for DBRELEASE; otherwise it holds that row's
                                        // NDATA as a number.
                                        int release = -1;

                                        if (dbTableCfg.TableExists() == 0)
                                        {
                                            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "CFGFATEL esistente. Sql : SELECT * FROM CFGFATEL");
                                            CDataCursor cur = dbTableCfg.Select2("CODICE = " + DBRELEASE.ToString(), null, false);
                                            if (cur.Eof == false)
                                            {
                                                release = Convert.ToInt32(cur.GetCurrentItem().GetFieldValue("NDATA"));
                                            }
                                        }

                                        // Queued steps run when no release is known or it is at
                                        // least 16. Release 20 runs them without step 30 and
                                        // release 16 or 30 runs them all. Release 10 runs none, so
                                        // retcre stays 0 from CreateTable and the table counts as
                                        // done.
                                        if (release == -1 || release >= 16)
                                        {
                                            if (release > 16 && release <= 25)
                                            {
                                                ((DBTableObj)comp).dbConnection.UpdateRelease.UpdRelSql.Remove(30); //la 30 setta la release a 25 causando l'esecuzione della 16 e successive
                                            }
                                            // The steps were queued on the target connection, which
                                            // runs them; DoUpdateRel returns 0 on success, and a
                                            // failure stops the copy as a failed create does.
                                            if ((retcre = ((DBTableObj)comp).dbConnection.DoUpdateRel()) == 0)
                                            {
                                                ((DBTableObj)comp).dbConnection.RefreshSchema();
                                                log = log + "Creazione/aggiornamento tabella : Eseguita con successo" + Environment.NewLine;
                                            }
                                            else
                                            {
                                                log = log + "Creazione/aggiornamento tabella : Fallita -> errore " + retcre.ToString() + Environment.NewLine;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        log = log + "Creazione/aggiornamento tabella : Fallita -> errore " + retcre.ToString() + Environment.NewLine;
                                    }
                                    ((DBTableObj)comp).dbConnection = dbConnection1;

                                    // A failed create or update ends the whole copy: no later
                                    // table is created or copied, and the method returns -1.
                                    if (retcre != 0)
                                    {
                                        retval = -1;
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                // With action 1 no create is attempted, so the inserts below need
                                // the table to exist already on the target.
                                log = log + "Creazione/aggiornamento tabella : saltata" + Environment.NewLine;
                            }


                            //copio i dati
                            if (action == 1 || action == 2)
                            {
                                // Holds the current page; the do-while stops once a page comes
                                // back null or empty.
                                List<DBTableObj> lastSelected = null;
                                ((DBTableObj)comp).dbConnection = dbConnectionBersaglio;
                                // For CFGFATEL and PECCFG the rows in the target (those it had, or
                                // the defaults its creation just wrote) are deleted first, so the
                                // copy does not add to them.
                                if (((DBTableObj)comp).TableName.Equals("CFGFATEL") || ((DBTableObj)comp).TableName.Equals("PECCFG"))
                                {
                                    // TableExists returns 0 when the table is present, as in the
                                    // dbTableCfg check above.
                                    if (((DBTableObj)comp).TableExists() == 0)
                                    {
                                        ((DBTableObj)comp).Delete();
                                    }
                                }
                                // Every insert for this table joins this transaction on the
                                // target, and a fresh transaction replaces it after each commit.
                                IDbTransaction trans = ((DBTableObj)comp).dbConnection.StartTransaction();

                                countRecordRead = 0;
                                countRecordInserted = 0;

                                // The counters and the paging key restart for each table, while
                                // retval keeps any earlier failure.
                                lastIdInserted = -1;

                                do
                                {
                                    ((DBTableObj)comp).dbConnection = dbConnection1;

                                    // The page query is rebuilt on each pass from the source's
                                    // DBMS name. SQL Server gets TOP; MySQL, PostgreSQL, SQLite
                                    // and MariaDB get LIMIT; DB2 gets FETCH FIRST; Oracle gets a
                                    // ROWNUM wrapper. For a DBMS matching none of these, the first
                                    // pass reads every row and the second, starting past the
                                    // highest IDN, returns none.
                                    string selectSQL = "SELECT ";
                                    if (((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("sql server"))
                                    {
                                        selectSQL += "TOP " + numTableTrans.ToString() + " ";
                                    }
                                    foreach (FieldClass field in ((DBTableObj)comp).Fields)
                                    {
                                        selectSQL += field.Name.ToUpper() + ", ";
                                    }
                                    // Cuts the trailing ", " left by the field loop.
                                    selectSQL = selectSQL.Substring(0, selectSQL.Length - 2) + " ";
                                    selectSQL += "FROM " + ((DBTableObj)comp).TableName.ToUpper() + " ";
                                    // Keyset paging: ordering by IDN and asking for IDN above the
                                    // last one seen makes each pass continue where the previous
                                    // page ended, e.g. after a page ending at IDN 250 the next
                                    // asks for IDN greater than 250.
                                    selectSQL += "WHERE IDN > " + lastIdInserted.ToString() + " ";
                                    selectSQL += "ORDER BY " + ((DBTableObj)comp).TableName.ToUpper() + ".IDN ";

                                    if (((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("mysql") || ((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("postgresql") || ((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("sqlite") || ((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("mariadb") )
                                    {
                                        selectSQL += "LIMIT " + numTableTrans.ToString() + " ";
                                    }
                                    else if (((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("db2"))
                                    {
                                        selectSQL += "FETCH FIRST " + numTableTrans.ToString() + " ROWS ONLY ";
                                    }

                                    // ROWNUM is applied in an outer query so that the limit counts
                                    // rows after the inner ORDER BY.
                                    if (((DBTableObj)comp).dbConnection.DBMS.ToLower().Contains("oracle"))
                                    {
                                        selectSQL = "SELECT * FROM (" + selectSQL + ") WHERE ROWNUM <= " + numTableTrans.ToString() + " ";
                                    }
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Query selezione dati " + tablename + " , sql = " + selectSQL);

                                    // Reads go through the source, and the object is switched back
                                    // to the target right after, so Insert writes there.
                                    lastSelected = ((DBTableObj)comp).SelectBySql(selectSQL);
                                    ((DBTableObj)comp).dbConnection = dbConnectionBersaglio;
                                    if (lastSelected != null && lastSelected.Count > 0)
                                    {
                                        countRecordToInsertSinceLastDoCommit = 0;
                                        foreach(DBTableObj table in lastSelected)
                                        {
                                            countRecordRead += 1;

                                            ((DBTableObj)comp).ClearAllFieldsValue();

                                            // Each field is logged before SetValue, so the logged
                                            // Value is the field's state after
                                            // ClearAllFieldsValue, not the copied value.
                                            foreach (FieldClass field in ((DBTableObj)comp).Fields)
                                            {
                                                DPSLogger.WriteLog(DPSLogger.LogLevel.Info, string.Format("Elaborazione tabella {0} - record IDN = {1} - Field = {2} - Value = {3}", ((DBTableObj)comp).TableName, table.GetFieldValue("IDN"), field.Name.Trim(), field.GetValue()));
                                                // Auto-increment fields are not copied and keep
                                                // their cleared value.
                                                if (!field.IsAutoIncrementable)
                                                {
                                                    byte[] buf = new byte[0];
                                                    bool modify = false;
                                                    if (field.IsCrypted == true)
                                                    {
                                                        field.SetValue(table.GetFieldValue(field.Name, true), true);
                                                    }
                                                    else
                                                    {
                                                        field.SetValue(table.GetFieldValue(field.Name, false), false);
                                                    }
                                                    // For stored blobs (not file-name blobs), a null or
                                                    // string value is replaced with an empty byte array
                                                    // before the insert, and modify marks the row for
                                                    // the TESTAXML warning below.
                                                    if (field.FieldType == FieldTypeEnum.Blob && field.IsBlobFileName == false)
                                                    {
                                                        if (field.GetValue() == null)
                                                        {
                                                            modify = true;
                                                        }
                                                        else if (field.GetValue().GetType() == typeof(string))
                                                        {
                                                            modify = true;
                                                        }
                                                        else
                                                        {
                                                            modify = field.GetValue().Equals(buf);
                                                        }
                                                        if (modify)
                                                        {
                                                            field.SetValue(new byte[0]);
                                                        }
                                                    }

                                                    // In TESTAXML, a blob replaced this way is reported
                                                    // as an invoice missing from the source database.
                                                    if( ((DBTableObj)comp).TableName.Trim().ToUpper().Equals("TESTAXML"))
                                                    {
                                                        if(modify)
                                                        {
                                                            try
                                                            {
                                                                // DATAFAT is read as text in year-month-day digit
                                                                // order and shown as day-month-year, so a value
                                                                // shaped YYYYMMDD becomes DD-MM-YYYY; a null value
                                                                // or one shorter than 8 characters throws and falls
                                                                // to the catch.
                                                                log += string.Format("Tabella {0} - fattura {1} ", ((DBTableObj)comp).TableName, table.GetFieldValue("NUMFAT")) + "del " + table.GetFieldValue("DATAFAT").ToString().Substring(6, 2) + "-" + table.GetFieldValue("DATAFAT").ToString().Substring(4, 2) + "-" + table.GetFieldValue("DATAFAT").ToString().Substring(0, 4) + " mancante nel database di origine." + Environment.NewLine;
                                                                DPSLogger.WriteLog(DPSLogger.LogLevel.Warning, string.Format("Tabella {0} - fattura {1} ", ((DBTableObj)comp).TableName, table.GetFieldValue("NUMFAT")) + "del " + table.GetFieldValue("DATAFAT").ToString().Substring(6, 2) + "-" + table.GetFieldValue("DATAFAT").ToString().Substring(4, 2) + "-" + table.GetFieldValue("DATAFAT").ToString().Substring(0, 4) + " mancante nel database di origine.");
                                                            }
                                                            catch
                                                            {
                                                                // The fallback message names the row by IDN instead
                                                                // of by invoice number and date.
                                                                log += string.Format("Tabella {0} - riga {1} - fattura mancante nel database di origine.", ((DBTableObj)comp).TableName, table.GetFieldValue("IDN"));
                                                                DPSLogger.WriteLog(DPSLogger.LogLevel.Warning, string.Format("Tabella {0} - riga {1} - fattura mancante nel database di origine.", ((DBTableObj)comp).TableName, table.GetFieldValue("IDN")));
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                            // A failed insert is logged and sets -2 but does not
                                            // stop the copy; the row is simply not counted as
                                            // inserted.
                                            if (((DBTableObj)comp).Insert(trans) == 0)
                                            {
                                                countRecordToInsertSinceLastDoCommit += 1;
                                            }
                                            else
                                            {
                                                log = log + "Inserimento record in tabella " + ((DBTableObj)comp).TableName + " fallita.";
                                                retval = -2;
                                            }
                                            try
                                            {
                                                // A row that failed is passed over too, so the next
                                                // pass reads on from it; if IDN cannot be read, the
                                                // break leaves just the current batch.
                                                lastIdInserted = Convert.ToInt32(table.GetFieldValue("IDN"));
                                            }
                                            catch (Exception e)
                                            {
                                                log = log + "Reperimento ultimo idn inserito fallito " + e.Message;
                                                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Reperimento ultimo idn inserito fallito " + e.Message);
                                                retval = -2;
                                                break;
                                            }
                                            // Commits every numTableTrans successful inserts and
                                            // opens a new transaction for the next ones.
                                            if (countRecordToInsertSinceLastDoCommit >= numTableTrans)
                                            {
                                                countRecordInserted += countRecordToInsertSinceLastDoCommit;
                                                countRecordToInsertSinceLastDoCommit = 0;
                                                ((DBTableObj)comp).dbConnection.DoCommit(ref trans);
                                                trans = ((DBTableObj)comp).dbConnection.StartTransaction();
                                            }
                                        }
                                    }


                                } while (lastSelected != null && lastSelected.Count > 0);

                                // Commits whatever remains after the last page, which is fewer
                                // than numTableTrans inserts.
                                if (countRecordToInsertSinceLastDoCommit > 0)
                                {
                                    countRecordInserted += countRecordToInsertSinceLastDoCommit;
                                    countRecordToInsertSinceLastDoCommit = 0;
                                    ((DBTableObj)comp).dbConnection.DoCommit(ref trans);
                                }

                                // The report compares successful inserts with rows read, e.g. "498
                                // copiati (di 500 letti)" when two inserts failed.
                                log = log + "Inserimento dati tabella : " + countRecordInserted.ToString() + " copiati (di " + countRecordRead.ToString() + " letti)" + Environment.NewLine;
                                // DoCommit takes trans by reference; any transaction still
                                // referenced here is rolled back, such as the one opened right
                                // after a commit that fell on the final row.
                                if (trans != null)
                                {
                                    ((DBTableObj)comp).dbConnection.DoRollBack(ref trans);
                                }
                                ((DBTableObj)comp).dbConnection = dbConnection1;
                            }
                            else
                            {
                                log = log + "Inserimento dati tabella : saltato" + Environment.NewLine;
                            }
                        }
                    }
                }
            }

            // A single log entry carries the report for all tables.
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, log);

            return retval;
        }


        /// <summary>
        /// Appends to AllSql the statements that GetStmtCreateUpdateNoStep gives for the named
        /// table, followed by an empty string as a separator. Unlike TableCopy it has no "*" form,
        /// and the tables TableCopy protects are skipped with a result of 0. It returns -1 for no
        /// name, -2 without a connection, 0 when nothing matched, and otherwise the
        /// GetStmtCreateUpdateNoStep result.
        /// </summary>
        public int CreateUpdateTable(string tablename, ref List<string> AllSql, ref int sqltype)
        {
            int retsql = -1;

            if (string.IsNullOrEmpty(tablename))
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Nome tabella non impostato.");
                return -1;
            }

            if (dbTableTestaXml.dbConnection.IsConnected == false)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Connessione non impostata o non eseguita.");
                return -2;
            }

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Creazione/aggiornamento tabella " + tablename);

            // Same reflection lookup as in TableCopy: the non-null Component-typed instance fields
            // of this module.
            var componentList = (from field in this.GetType().GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance) where typeof(Component).IsAssignableFrom(field.FieldType) select new { field, component = field.GetValue(this) as Component }).Where(c => c.component != null).Select(c => c.component);
            int retval = 0;
            // outSql and stmtType are filled by GetStmtCreateUpdateNoStep, and only outSql reaches
            // the caller.
            List<string> outSql = new List<string>();
            int stmtType = 0;
            List<string> allTableNames = new List<string>();
            foreach (Component comp in componentList)
            {
                if (comp.GetType() == typeof(DBTableObj) && !DuplicateTableExcluded.Contains(((DBTableObj)comp).TableName) )
                {
                    if (tablename.ToUpper().Equals(((DBTableObj)comp).TableName))
                    {
                        if (!allTableNames.Contains(((DBTableObj)comp).TableName))
                        {
                            allTableNames.Add(((DBTableObj)comp).TableName);
                            if (((DBTableObj)comp).TableName.Equals("CFG") || ((DBTableObj)comp).TableName.Equals("FEPHUBRE") ||
                                (((DBTableObj)comp).TableName.Equals("FEPUSERS") && ConfigData.IsStandAlone == false))
                            {
                                ; //tabelle da non sovrascrivere se non autonomi
                            }
                            else
                            {
                                if ((retsql = ((DBTableObj)comp).GetStmtCreateUpdateNoStep(ref outSql, ref stmtType)) > 0)
                                {
                                    AllSql.AddRange(outSql);
                                    AllSql.Add("");
                                }
                                else
                                {
                                    // A result of 0 logs an Info line and then the same Error line
                                    // that a negative result logs.
                                    if (retsql == 0)
                                    {
                                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Creazione/aggiornamento tabella : Nessuno sql necessario");
                                    }
                                    DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Creazione/aggiornamento tabella : Fallita -> errore " + retsql.ToString());
                                }
                                // Since only the first object with a given name is handled, this
                                // holds that one table's result.
                                retval = retsql; //ultimo valore di retsql
                            }
                        }
                    }
                }
            }

            return retval;
        }

        #endregion

        #region for storage
        /// <summary>
        /// Maps a field type to the CLR type of its DataTable column: Text shares String,
        /// FieldTypeVoid shares Double with Float, and any other value falls back to String.
        /// </summary>
        private Type GetFieldType(FieldTypeEnum type)
        {
            switch (type)
            {
                case FieldTypeEnum.String:
                    return Type.GetType("System.String");
                case FieldTypeEnum.Text:
                    return Type.GetType("System.String");
                case FieldTypeEnum.Blob:
                    return Type.GetType("System.Byte[]");
                case FieldTypeEnum.Integer:
                    return Type.GetType("System.Int32");
                case FieldTypeEnum.Float:
                case FieldTypeEnum.FieldTypeVoid:
                    return Type.GetType("System.Double");
                case FieldTypeEnum.DateTime:
                    return Type.GetType("System.DateTime");
                default:
                    return Type.GetType("System.String");
            }
        }

        /// <summary>
        /// Runs sql through dbTableTestaXml and appends each reader row to dTable, copying values
        /// by column position, so the SELECT's column order must match the order in which dTable's
        /// columns were added. Returns 0 when rows were found, -1 when the reader has none and -2
        /// on any exception, closing and disposing the reader in each of these paths.
        /// </summary>
        private int FillInvoiceStorageDS(string sql, ref DataTable dTable)
        {
            IDataReader invoice = null;

            try
            {
                dbTableTestaXml.ExecuteQuery(sql, ref invoice, true, null, false);

                // The FILEXML exclusion that the callers switch on is switched off again for both
                // table objects once the query has run.
                dbTableTestaXml.SetSelectExcludedFields("FILEXML", false);
                dbTableNoteXml.SetSelectExcludedFields("FILEXML", false);

                // HasRows belongs to DbDataReader, not IDataReader, so the reader must be a
                // DbDataReader here.
                if (!((DbDataReader)invoice).HasRows)
                {
                    if (!invoice.IsClosed)
                    {
                        invoice.Close();
                    }
                    invoice.Dispose();
                    invoice = null;

                    DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Nessun dato trovato per la selezione immessa (retval = -1).");
                    return -1;
                }

                int numfat = 0;
                while (invoice.Read())
                {
                    DataRow drow = dTable.NewRow();

                    for (int i = 0; i < invoice.FieldCount; i++)
                    {
                        // A value that cannot be converted to the column's type throws here, and
                        // the method returns -2.
                        drow[i] = invoice[i];
                    }

                    numfat += 1;

                    dTable.Rows.Add(drow);
                }

                if (invoice != null)
                {
                    if (!invoice.IsClosed)
                    {
                        invoice.Close();
                    }
                    invoice.Dispose();
                    invoice = null;
                }

                DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Trovati record " + numfat.ToString() + " - retval = 0");
                return 0;
            }
            catch (Exception e)
            {
                if (invoice != null)
                {
                    if (!invoice.IsClosed)
                    {
                        invoice.Close();
                    }
                    invoice.Dispose();
                    invoice = null;
                }

                DPSLogger.WriteLog(DPSLogger.LogLevel.Error, "Errore reperimento dati fatture (retval = -2) : " + e.Message);
                return -2;
            }
        }


        /// <summary>
        /// Fills dSet with the single table INVOICEINDEX, holding each header row of
        /// dbTableTestaXml joined on IDTESTATA with its rows in dbTableNoteXml. parameters[0] is
        /// the TIPOREG value and parameters[1] and [2] are the inclusive bounds of the date range,
        /// compared as strings; fewer than three parameters throws. Returns -3 without a
        /// connection, otherwise the result of FillInvoiceStorageDS.
        /// </summary>
        public int GetInvoiceToStorageList(ref DataSet dSet, params object[] parameters)
        {
            if (dbTableTestaXml.dbConnection.IsConnected == false)
            {
                return -3;
            }

            // An existing DataSet is reset, which removes its tables, so the table added below is
            // its only one.
            if (dSet == null)
            {
                dSet = new DataSet();
            }
            else
            {
                dSet.Reset();
            }


            DataTable myTable = dSet.Tables.Add("INVOICEINDEX");

            dbTableTestaXml.ClearAllFieldsValue();
            dbTableNoteXml.ClearAllFieldsValue();

            // FILEXML is switched to excluded before Fields is enumerated below, and
            // FillInvoiceStorageDS switches it back.
            dbTableTestaXml.SetSelectExcludedFields("FILEXML", true);
            dbTableNoteXml.SetSelectExcludedFields("FILEXML", true);

            string sql = "SELECT ";
            foreach (FieldClass field in dbTableTestaXml.Fields)
            {
                // Each column is aliased as table name plus field name and added to the DataTable
                // under the same name, e.g. field NUMFAT of a table named T becomes TNUMFAT, so
                // reader and DataTable columns line up by position.
                sql += dbTableTestaXml.TableName.ToUpper() + "." + field.Name + " AS " + dbTableTestaXml.TableName.ToUpper() + field.Name + ", ";
                myTable.Columns.Add(dbTableTestaXml.TableName.ToUpper() + field.Name, GetFieldType(field.FieldType));
            }
            foreach (FieldClass field in dbTableNoteXml.Fields)
            {
                sql += dbTableNoteXml.TableName.ToUpper() + "." + field.Name + " AS " + dbTableNoteXml.TableName.ToUpper() + field.Name + ", ";
                myTable.Columns.Add(dbTableNoteXml.TableName.ToUpper() + field.Name, GetFieldType(field.FieldType));
            }
            sql = sql.Substring(0, sql.Length - 2) + " ";
            sql += "FROM " + dbTableTestaXml.TableName.ToUpper() + ", " + dbTableNoteXml.TableName.ToUpper() + " ";
            sql += "WHERE " + dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA = " + dbTableNoteXml.TableName.ToUpper() + ".IDTESTATA ";
            // Single quotes in each parameter are doubled so the value stays one SQL string
            // literal, e.g. O'X becomes 'O''X'.
            sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = '" + parameters[0].ToString().Replace("'", "''") + "' ";

            // Type "V" filters on DATAFAT; every other type filters on DTRICFAT.
            if (parameters[0].ToString().Equals("V"))
            {
                sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT >= '" + parameters[1].ToString().Replace("'", "''") + "' ";
                sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT <= '" + parameters[2].ToString().Replace("'", "''") + "' ";
            }
            else
            {
                sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT >= '" + parameters[1].ToString().Replace("'", "''") + "' ";
                sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT <= '" + parameters[2].ToString().Replace("'", "''") + "' ";
            }

            // Keeps only headers with STATO 'S' whose CONSOSTSTATO is null or anything other than
            // '3' and '4'.
            sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' ";

            sql += "AND ((" + dbTableTestaXml.TableName.ToUpper() + ".CONSOSTSTATO <> '3' AND " + dbTableTestaXml.TableName.ToUpper() + ".CONSOSTSTATO <> '4') OR " + dbTableTestaXml.TableName.ToUpper() + ".CONSOSTSTATO IS NULL) ";

            sql += "ORDER BY " + dbTableTestaXml.TableName.ToUpper() + ".NUMFAT ";

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Statement SQL per conservazione : " + sql);

            return FillInvoiceStorageDS(sql, ref myTable);
        }

        /// <summary>
        /// Works like GetInvoiceToStorageList, but returns header rows of dbTableTestaXml that have
        /// no row in dbTableNoteXml (the NOT IN subquery on IDTESTATA). It always filters on
        /// DTRICFAT, whatever the TIPOREG, and writes into a table named INVOICENOMT.
        /// </summary>
        public int GetInvoiceAnotMTtoList(ref DataSet dSetFRnoMT, params object[] parameters)
        {
            if (dbTableTestaXml.dbConnection.IsConnected == false)
            {
                return -3;
            }

            if (dSetFRnoMT == null)
            {
                dSetFRnoMT = new DataSet();
            }
            else
            {
                dSetFRnoMT.Reset();
            }


            DataTable myTable = dSetFRnoMT.Tables.Add("INVOICENOMT");

            dbTableTestaXml.ClearAllFieldsValue();
            // Only the header object's exclusion is set here, while FillInvoiceStorageDS clears it
            // on both objects.
            dbTableTestaXml.SetSelectExcludedFields("FILEXML", true);

            string sql = "SELECT ";
            foreach (FieldClass field in dbTableTestaXml.Fields)
            {
                sql += dbTableTestaXml.TableName.ToUpper() + "." + field.Name + " AS " + dbTableTestaXml.TableName.ToUpper() + field.Name + ", ";
                myTable.Columns.Add(dbTableTestaXml.TableName.ToUpper() + field.Name, GetFieldType(field.FieldType));
            }
            sql = sql.Substring(0, sql.Length - 2) + " ";
            sql += "FROM " + dbTableTestaXml.TableName.ToUpper() + " ";
            sql += "WHERE " + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = '" + parameters[0].ToString().Replace("'", "''") + "' ";
            sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT >= '" + parameters[1].ToString().Replace("'", "''") + "' ";
            sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT <= '" + parameters[2].ToString().Replace("'", "''") + "' ";

            sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' ";

            sql += "AND ((" + dbTableTestaXml.TableName.ToUpper() + ".CONSOSTSTATO <> '3' AND " + dbTableTestaXml.TableName.ToUpper() + ".CONSOSTSTATO <> '4') OR " + dbTableTestaXml.TableName.ToUpper() + ".CONSOSTSTATO IS NULL) ";

            sql += "AND " + dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA NOT IN (SELECT IDTESTATA FROM " + dbTableNoteXml.TableName.ToUpper() + ") ";

            sql += "ORDER BY " + dbTableTestaXml.TableName.ToUpper() + ".NUMFAT ";

            DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Statement SQL per conservazione (FR no MT) : " + sql);

            // Returns 0, -1 for no rows or -2 on error, as given by FillInvoiceStorageDS.
            return FillInvoiceStorageDS(sql, ref myTable);
        }
        #endregion

    }
}
