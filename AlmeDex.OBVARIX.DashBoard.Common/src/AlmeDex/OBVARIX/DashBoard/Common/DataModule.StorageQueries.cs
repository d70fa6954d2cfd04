/*
 * Builds SQL text from the field lists of the table objects held by this control, runs it, and
 * returns invoice and storage data to the dashboard as DataSets, cursors or single strings. Most
 * methods first check the table's connection and return an empty or error value without querying
 * when it is down. Each query clears the field values of the table object it uses, so those
 * objects are shared state between calls. Text parameters have single quotes doubled before they
 * go into the SQL, and numeric ones are parsed or typed first. An event handler queues
 * configuration rows to insert after the configuration table is created.
 */
using System;
using System.Linq;
using System.Data;
using System.Windows.Forms;
using System.Security.Principal;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Database;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// DataModule del progetto DashBoard - simbolo dell'interfaccia tra front-end e database alle
    /// classi di acceso al database per la gestione della dashboard
    /// </summary>
    public partial class DataModule : UserControl
    {
        /// <summary>
        /// recupero elenco fatture emesse da ufficio conservatore
        /// </summary>
        /// <param name="dSet">DataSet ritornato</param>
        /// <param name="parameters">parametri richiesta elenco</param>
        /// <returns>0=OK, -3=nessuna connessione</returns>
        public int GetInvoiceToStorageListFromIDCons(ref DataSet dSet, params object[] parameters)
        {
            // verifica stato connessione
            if (!dbTableTestaXml.dbConnection.IsConnected)
            {
                // Returns before dSet is touched, so a caller's DataSet keeps its old content when
                // there is no connection.
                return -3;
            }
            if (dSet == null)
            {
                dSet = new DataSet();
            }
            else
            {
                // Reset drops existing tables, so adding "INVOICEINDEX" again cannot clash with a
                // table left by an earlier call.
                dSet.Reset();
            }
            DataTable dt = dSet.Tables.Add("INVOICEINDEX");
            dbTableTestaXml.ClearAllFieldsValue();
            dbTableNoteXml.ClearAllFieldsValue();
            // FILEXML is marked as excluded on both tables before their Fields are read by the
            // loops below.
            dbTableTestaXml.SetSelectExcludedFields("FILEXML", true);
            dbTableNoteXml.SetSelectExcludedFields("FILEXML", true);
            string sqldata = "SELECT ";
            foreach (FieldClass fld in dbTableTestaXml.Fields)
            {
                // Each column is aliased as table name plus field name, e.g. table "t" with field
                // "ID" gives "T.ID AS TID". The DataTable column gets the same name, and fields
                // present in both tables, such as IDTESTATA, stay distinct.
                sqldata += dbTableTestaXml.TableName.ToUpper() + "." + fld.Name + " AS " 
                        + dbTableTestaXml.TableName.ToUpper() + fld.Name + ", ";
                dt.Columns.Add(dbTableTestaXml.TableName.ToUpper() + fld.Name, GetFieldType(fld.FieldType));
            }
            foreach (FieldClass fld in dbTableNoteXml.Fields)
            {
                sqldata += dbTableNoteXml.TableName.ToUpper() + "." + fld.Name + " AS " 
                        + dbTableNoteXml.TableName.ToUpper() + fld.Name + ", ";
                dt.Columns.Add(dbTableNoteXml.TableName.ToUpper() + fld.Name, GetFieldType(fld.FieldType));
            }
            // parameters must hold at least one element; an empty array or a null first element
            // throws here.
            string idcons = parameters[0].ToString().Replace("'", "''");
            // Removes the ", " left after the last field.
            sqldata = sqldata.Substring(0, sqldata.Length - 2) + " ";
            sqldata += "FROM " + dbTableTestaXml.TableName.ToUpper() + ", " + dbTableNoteXml.TableName.ToUpper() + " ";
            // The two tables are joined on IDTESTATA, and both are filtered on the same IDCONSOST.
            sqldata += "WHERE " + dbTableTestaXml.TableName.ToUpper() + ".IDTESTATA = " + dbTableNoteXml.TableName.ToUpper() + ".IDTESTATA ";
            sqldata += "AND " + dbTableTestaXml.TableName.ToUpper() + ".IDCONSOST = '" + idcons + "' ";
            sqldata += "AND " + dbTableNoteXml.TableName.ToUpper() + ".IDCONSOST = '" + idcons + "' ";
            // The result code of the fill is passed through unchanged.
            return FillInvoiceStorageDS(sqldata, ref dt);
        }
        /// <summary>
        /// recupero IDRIGA (da righexml) primo elemento dalla testata
        /// </summary>
        /// <param name="idtestata">id testata xml</param>
        /// <returns>IDRIGA</returns>
        public string GetFirstRowIDRIGA(string idtestata)
        {
            if (!dbTableRigheXml.dbConnection.IsConnected)
            {
                return "";
            }
            long idt;
            // Parsing to long means only a number reaches the SQL; non-numeric input returns an
            // empty string.
            if (!long.TryParse(idtestata, out idt))
            {
                return "";
            }
            IDataReader reader = null;
            try
            {
                // MIN returns one row even when the header has no lines; its value is then DBNull,
                // whose ToString is empty, so the method still returns "".
                dbTableRigheXml.ExecuteQuery("SELECT MIN(IDRIGA) AS MINIDRIGA FROM RIGHEXML WHERE IDTESTATA = " + idt.ToString(), ref reader);
                if (reader.Read())
                {
                    return reader["MINIDRIGA"].ToString().Trim();
                }
                return "";
            }
            finally
            {
                // Runs even when ExecuteQuery or Read throws; the null check covers a reader that
                // was never assigned.
                if (reader != null)
                {
                    reader.Dispose();
                }
            }
        }
        /// <summary>
        /// recupero sottoconto di movco a seconda del numero di registrazione
        /// </summary>
        /// <param name="movconum">numero registrazione</param>
        /// <returns>sottoconto come stringa vuota se non esiste</returns>
        public string GetCodCliFromMovCo(string movconum)
        {
            dbTableMovCo.ClearAllFieldsValue();
            // A null registration number is treated as empty. Only the row whose RIGA is '00000'
            // is matched.
            CDataCursor rscursor = dbTableMovCo.Select2("NUMERO = '" + (movconum ?? "").Replace("'", "''") + "' AND RIGA = '00000'");
            if (!rscursor.Eof)
            {
                // When several rows match, only the first one is read.
                return rscursor.GetCurrentItem().GetFieldValue("SOTTOCONTO", false).ToString().Trim();
            }
            return "";
        }
        /// <summary>
        /// recupero campo ANNOTAZIONI della tabella RIGHEXML per eventualmentre 
        /// indicare il responso della PA nella dashboard
        /// </summary>
        /// <param name="idnriga">identificativo della riga di notificazione nell'XML (tabella RIGHEXML)</param>
        /// <returns>annotazioni della riga o stringa vuota</returns>
        public string GetEsitoPAFromRighe(int idnriga)
        {
            if (!dbTableRigheXml.dbConnection.IsConnected)
            {
                return "";
            }
            dbTableRigheXml.ClearAllFieldsValue();
            // idnriga is an int, so it is written into the filter without quoting.
            CDataCursor rscursor = dbTableRigheXml.Select2("IDRIGA = " + idnriga.ToString());
            if (!rscursor.Eof)
            {
                // A null annotation is returned as an empty string, because calling ToString on
                // null would throw.
                if (rscursor.GetCurrentItem().GetFieldValue("ANNOTAZIONI", false) == null)
                {
                    return "";
                }
                return rscursor.GetCurrentItem().GetFieldValue("ANNOTAZIONI", false).ToString().Trim();
            }
            return "";
        }
        /// <summary>
        /// recupero fatture in riepilogo magazzino verso
        /// </summary>
        /// <param name="cursor">cursore ritornato</param>
        /// <param name="pars">parametri filtro date</param>
        /// <returns>0=OK, != 0 errore</returns>
        public int GetSummaryStoreToVHsql(ref CDataCursor cursor, params object[] pars)
        {
            try
            {
                // The cursor is set to end-of-data first, so a caller gets an empty cursor when
                // the method returns early or fails. A null cursor throws here and lands in the
                // catch, which returns -1.
                cursor.Eof = true;
                if (!dbTableConserVH.dbConnection.IsConnected)
                {
                    return -1;
                }
                dbTableConserVH.ClearAllFieldsValue();
                string sqldata = "SELECT ";
                // il TOP è specifico per questo DBMS
                if (dbTableConserVH.dbConnection.DBMS.ToLower().Contains("sql server"))
                {
                    // SQL Server takes the row cap as TOP right after SELECT. The other DBMS kinds
                    // get it at the end of the query. The DBMS name is matched as a lowercase
                    // substring.
                    sqldata += "TOP " + ConfigData.NumMaxRecordShow.ToString() + " ";
                }
                foreach (FieldClass fld in dbTableConserVH.Fields)
                {
                    sqldata += dbTableConserVH.TableName.ToUpper() + "." + fld.Name + ", ";
                }
                sqldata = sqldata.Substring(0, sqldata.Length - 2) + " ";
                sqldata += "FROM " + dbTableConserVH.TableName.ToUpper() + " ";
                // Filtro starts as "WHERE " (6 characters), and each date condition adds a
                // trailing "AND ", so a length above 6 means at least one condition was added.
                string Filtro = "WHERE ";
                if (pars != null && pars.Count() > 0)
                {
                    if (pars[0] != null && !string.IsNullOrEmpty(pars[0].ToString()))
                    {
                        Filtro += "DTCREAZ >= '" + pars[0].ToString().Replace("'", "''") + "' AND ";
                    }
                    if (pars.Count() > 1 && pars[1] != null && !string.IsNullOrEmpty(pars[1].ToString()))
                    {
                        Filtro += "DTCREAZ <= '" + pars[1].ToString().Replace("'", "''") + "' AND ";
                    }
                }
                // With a start date X, "WHERE DTCREAZ >= 'X' AND " loses its last 4 characters,
                // "AND ", giving "WHERE DTCREAZ >= 'X' ". The next line then appends " AND STATO =
                // 'S'". With no dates, only " WHERE STATO = 'S'" is added. In both cases only rows
                // with STATO 'S' are returned, newest first.
                sqldata += (Filtro.Length > 6 ? Filtro.Substring(0, Filtro.Length - 4) : "");
                sqldata += (Filtro.Length > 6 ? " AND STATO = 'S' ORDER BY DTCREAZ DESC " : " WHERE STATO = 'S' ORDER BY DTCREAZ DESC ");
                // il limit è specifico per queste DBMS
                if (dbTableConserVH.dbConnection.DBMS.ToLower().Contains("mysql") ||
                    dbTableConserVH.dbConnection.DBMS.ToLower().Contains("postgresql") ||
                    dbTableConserVH.dbConnection.DBMS.ToLower().Contains("sqlite") ||
                    dbTableConserVH.dbConnection.DBMS.ToLower().Contains("mariadb"))
                {
                    // These DBMS kinds take the cap as LIMIT after ORDER BY.
                    sqldata += "LIMIT " + ConfigData.NumMaxRecordShow.ToString() + " ";
                }
                else if (dbTableConserVH.dbConnection.DBMS.ToLower().Contains("db2"))
                {
                    sqldata += "FETCH FIRST " + ConfigData.NumMaxRecordShow.ToString() + " ROWS ONLY ";
                }
                // questo è specifico per oracle
                if (dbTableConserVH.dbConnection.DBMS.ToLower().Contains("oracle"))
                {
                    // The ordered query is wrapped, so ROWNUM limits the rows after ordering
                    // rather than before it.
                    sqldata = "SELECT * FROM (" + sqldata + ") WHERE ROWNUM <= " + ConfigData.NumMaxRecordShow.ToString() + " ";
                }
                // The caller's cursor is replaced by the query result.
                cursor = dbTableConserVH.SelectBySql2(sqldata);
                return 0;
            }
            catch (Exception ex)
            {
                // Any exception is logged and turned into -1, leaving the cursor at end-of-data if
                // that was already set.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore reperimento dati : " + ex.Message);
                return -1;
            }
        }

        void dbTableCfg_OnAfterCreateSQLExecute(object sender, DBTableObj.OnAfterCreateSQLExecuteEventArgs e)
        {
            // Queues fifteen INSERT statements into CFGFATEL, keyed by consecutive steps after the
            // table's current update step, TableUpdStep + 1 through + 15. Keys must stay distinct
            // and in sequence; adding a row means taking the next free offset.
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 1, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(50, 'C:\\ProgramData\\AlmeDexOBVARIX\\DPDashBoard\\FoglioStileAssoSoftware.xsl', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 2, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(60, 'C:\\ProgramData\\AlmeDexOBVARIX\\DPDashBoard\\Fatturaordinaria.xsl', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 3, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(69, 'Tipo selezione foglio stile', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 4, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(70, 'Foglio di stile di default', -1);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 5, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(150, 'Salva copia email', 1);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 6, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(151, 'Salva copia email come', 1);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 7, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(152, 'Percorso di salvataggio copia email', 1);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 8, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(160, 'Consenti invio email non firmate (solo B2B)', 1);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 9, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(165, 'Comprimere xml fatture per invio', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 10, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(10001, 'Numeratore record testata', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 11, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(10002, 'Numeratore record righe', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 12, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(10003, 'Numeratore allegati', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 13, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(10004, 'Numeratore righe notifica', 0);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 14, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(99999, 'Livello di aggiornamento base dati', 1);");
            dbTableCfg.dbConnection.UpdateRelease.UpdRelSql.Add(dbTableCfg.TableUpdStep + 15, "INSERT INTO CFGFATEL(CODICE, SDATA, NDATA) VALUES(99998, 'Livello di aggiornamento base dati (pre-step)', 1);");
        }

        /// <summary>
        /// Designer components are disposed only on explicit disposal; the base control is disposed
        /// in every case.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
