/*
 * Collects dashboard counters and a table list for the DataModule user control. GetInvoiceCounter
 * builds one aggregate SQL statement over the table behind dbTableTestaXml, choosing SUBSTRING or
 * SUBSTR from the connection's DBMS text. It reads the single result row into a CInvoiceCounter,
 * then reuses the same reader variable for a second count over dbTableTestaNso. GetTableNameList
 * walks this control's component fields by reflection and returns the names and descriptions of
 * the DBTableObj instances it finds, as two parallel lists sorted by table name. Both methods rely
 * on table objects and a connection set up elsewhere in the partial class.
 */
using AlmeDex.OBVARIX.Logger;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;
using System.Collections.Generic;
using AlmeDex.OBVARIX.Database;
using System.Data.OleDb;
using System.Reflection;
using System.Linq;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// parte comune a tutti i progetti visual del core dashboard
    /// </summary>
    public partial class DataModule : UserControl
    {
        /// <summary>
        /// restituisce il totale dei documenti <br />
        /// e-fatture da inviare, da attendere la notifica<br />
        /// e la lista delle fatture ricevute con errori
        /// </summary>
        /// <param name="invoiceCounter">invoiceCounter</param>
        /// <param name="cFilterValue">cFilterValue</param>
        /// <param name="year">year</param>
        /// <param name="selectOnlyByDate">selectOnlyByDate</param>
        /// <returns>0 se l'operazione riesce, -1 in caso di errore</returns>
        public int GetInvoiceCounter(ref CInvoiceCounter invoiceCounter, CFilterValueChart cFilterValue = null, string year = null, bool selectOnlyByDate = false)
        {
            // Declared outside the try so both queries and the catch block can close whatever
            // reader is open.
            IDataReader rdr = null;

            // Without a year the current one is used; the value later becomes a prefix in LIKE
            // patterns on DATAFAT, DTRICFAT and DATAORD.
            if ( String.IsNullOrEmpty(year) )
                year = DateTime.Now.Year.ToString();
            // Doubling apostrophes keeps the value inside its quoted SQL literal.
            year = year.Replace("'", "''");

            // This exit comes before the counter is touched, so the caller's object is left
            // unchanged (a null stays null) and the return code is the same 0 used for success.
            if (!dbTableTestaXml.dbConnection.IsConnected)
                return 0;

            // The caller's instance is reused and cleared rather than replaced, so references held
            // elsewhere see the new values.
            if ( invoiceCounter == null )
                invoiceCounter = new CInvoiceCounter();
            else
                invoiceCounter.Clear();

            try
            {
                // Each fragment starts with "AND " because it is appended inside every CASE WHEN
                // condition below, not to a WHERE clause.
                string filterCondFE = "";
                // Received-invoice conditions filter on DTRICFAT while issued-invoice conditions
                // filter on DATAFAT, both taking the same fromDate and toDate.
                string filterCondFR = "";

                if ( cFilterValue != null )
                {
                    // The bounds are written as quoted literals, so they must use the same text
                    // layout as the column for the comparison to select the intended range.
                    if ( !string.IsNullOrEmpty(cFilterValue.fromDate) )
                        filterCondFE += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT >= '" + cFilterValue.fromDate.Replace("'", "''") + "' ";
                    if ( !string.IsNullOrEmpty(cFilterValue.toDate) )
                        filterCondFE += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT <= '" + cFilterValue.toDate.Replace("'", "''") + "' ";

                    if ( !string.IsNullOrEmpty(cFilterValue.fromDate) )
                        filterCondFR += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT >= '" + cFilterValue.fromDate.Replace("'", "''") + "' ";
                    if ( !string.IsNullOrEmpty(cFilterValue.toDate) )
                        filterCondFR += "AND " + dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT <= '" + cFilterValue.toDate.Replace("'", "''") + "' ";
                }

                // Each inner CASE WHEN has no ELSE and yields 1 or NULL, and COUNT skips NULLs, so
                // each outer COUNT is the number of rows meeting that condition; for example three
                // rows where two match give 2.
                string sql = "SELECT ";

                // contatori generali
                sql += "COUNT(tot_fe) AS TOTFE, COUNT(fe_rc) AS FE_RC, COUNT(fe_ns) AS FE_NS, COUNT(fe_mc) AS FE_MC, COUNT(fe_att_notif) AS FEATTNOTIF, COUNT(fe_no_action) AS FENOACTION, COUNT(fe_pa_ec_ok) AS FEPAOK,  " +
                        "COUNT(fe_pa_ec_ko) AS FEPAKO, COUNT(fe_pa_decterm) AS FEPADECTERM, COUNT(fe_pa_mc) AS FEPAMC, " +
                        "COUNT(tot_fr) AS TOTFR, COUNT(fr_da_gestire) AS FRDAGESTIRE, COUNT(fe_da_contab) AS FRDACONTAB, COUNT(fe_da_non_contab) AS FRNOCONTAB, COUNT(fe_contab) AS FRCONTAB ";

                // query di selezione dati
                sql += "FROM (SELECT ";
                // selezione fatture emesse (attive)
                sql += "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' " + filterCondFE + ") THEN 1 END AS tot_fe, ";
                // Only a DBMS name containing "sql server" gets SUBSTRING; any other name gets
                // SUBSTR. Positions are 1-based: with STATOFAT "000020" the sixth character is '0'
                // and the fifth is '2', so the row counts in tot_fe, fe_no_action and fe_pa_ec_ko.
                if ( dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server") )
                {
                    // The sixth-character tests split rows into disjoint groups ('3'; '2' or '8';
                    // '1' or '5'; '4' or '7'; '0'), while the fifth-character tests are
                    // independent of them. fe_pa_mc repeats the fe_mc test plus FATPA_SN = 'S', so
                    // it is always a subset of fe_mc.
                    sql += "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '3' " + filterCondFE + ") THEN 1 END AS fe_rc, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '2') OR SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8') " + filterCondFE + ") THEN 1 END AS fe_ns, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1') OR (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5')) " + filterCondFE + ") THEN 1 END AS fe_mc, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4') OR SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '7') " + filterCondFE + ") THEN 1 END AS fe_att_notif, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '0' " + filterCondFE + ") THEN 1 END AS fe_no_action, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '3' " + filterCondFE + ") THEN 1 END AS fe_pa_ec_ok, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '2' " + filterCondFE + ") THEN 1 END AS fe_pa_ec_ko, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '6' " + filterCondFE + ") THEN 1 END AS fe_pa_decterm, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') OR (SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1')) AND FATPA_SN = 'S' " + filterCondFE + ") THEN 1 END AS fe_pa_mc, ";
                }
                else
                {
                    // Same conditions as the SQL Server branch with SUBSTR; any change to a
                    // counter must be made in both branches to keep results consistent across
                    // databases.
                    sql += "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '3' " + filterCondFE + ") THEN 1 END AS fe_rc, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '2' OR SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '8') " + filterCondFE + ") THEN 1 END AS fe_ns, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1') OR (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5')) " + filterCondFE + ") THEN 1 END AS fe_mc, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '4') OR SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '7') " + filterCondFE + ") THEN 1 END AS fe_att_notif, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '0' " + filterCondFE + ") THEN 1 END AS fe_no_action, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '3' " + filterCondFE + ") THEN 1 END AS fe_pa_ec_ok, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '2' " + filterCondFE + ") THEN 1 END AS fe_pa_ec_ko, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 5, 1) = '6' " + filterCondFE + ") THEN 1 END AS fe_pa_decterm, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND ((SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '5') OR (SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 6, 1) = '1')) AND FATPA_SN = 'S' " + filterCondFE + ") THEN 1 END AS fe_pa_mc, ";
                }
                // selezione fatture ricevute (passive)
                sql += "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' " + filterCondFR + ") THEN 1 END AS tot_fr, ";
                // These TIPO exclusions apply only to the four received-invoice breakdown
                // counters, not to tot_fr, so TOTFR can be larger than the sum of the breakdowns.
                string filterCondFR2 = " AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD17' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD18' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD19' AND " + dbTableTestaXml.TableName.ToUpper() + ".TIPO <> 'TD16' ";

                if (dbTableTestaXml.dbConnection.DBMS.ToLower().Contains("sql server"))
                {
                    // fe_da_contab requires the third character not to be '3' while fe_contab
                    // requires it to be '3', so no row counts in both; fr_da_gestire and
                    // fe_da_non_contab depend only on the fourth character.
                    sql += "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '0' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fr_da_gestire, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '3' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) <> '3' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fe_da_contab, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '2' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fe_da_non_contab, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTRING(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '3' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fe_contab ";
                }
                else
                {
                    sql += "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '0' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fr_da_gestire, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '3' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) <> '3' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fe_da_contab, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 4, 1) = '2' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fe_da_non_contab, " +
                        "CASE WHEN(" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A' AND " + dbTableTestaXml.TableName.ToUpper() + ".STATO = 'S' AND SUBSTR(" + dbTableTestaXml.TableName.ToUpper() + ".STATOFAT, 3, 1) = '3' " + filterCondFR + " " + filterCondFR2 + ") THEN 1 END AS fe_contab ";
                }

                // By default the WHERE keeps 'V' rows whose DATAFAT starts with the year and 'A'
                // rows whose DTRICFAT starts with it, dropping every other TIPOREG. With
                // selectOnlyByDate the year is ignored and only the filter fragments limit the
                // counts; with a null cFilterValue too, every qualifying row in the table is
                // counted. The derived table is given the table name as its alias.
                if (!selectOnlyByDate)
                    sql += "FROM " + dbTableTestaXml.TableName.ToUpper() + " " +
                        "WHERE ((" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'V') " +
                        "AND (" + dbTableTestaXml.TableName.ToUpper() + ".DATAFAT LIKE '" + year + "%')) OR ((" + dbTableTestaXml.TableName.ToUpper() + ".TIPOREG = 'A') AND (" +
                        dbTableTestaXml.TableName.ToUpper() + ".DTRICFAT LIKE '" + year + "%'))" + ") " + dbTableTestaXml.TableName.ToUpper() + "";
                else
                    sql += "FROM " + dbTableTestaXml.TableName.ToUpper() + ") " + dbTableTestaXml.TableName.ToUpper() + "";

                // The complete statement is logged at DEBUG level, which is where to look when a
                // counter looks wrong.
                DPSLogger.WriteLog(DPSLogger.LogLevel.DEBUG, "Sql selezione : " + sql);
                // Read runs only when the query reports no error; on an error code or an empty
                // result the counters keep their cleared state and the method still goes on to the
                // order count.
                if (dbTableTestaXml.dbConnection.GetDataFromQuery(sql, ref rdr) == DB_ERROR_CODE.NO_ERRORS && rdr.Read())
                {
                    // Column names must match the aliases in the outer SELECT list; each value
                    // goes through its string form before conversion to int.
                    invoiceCounter.TotFE = Convert.ToInt32(rdr["TOTFE"].ToString());
                    invoiceCounter.FEricevutaConsegna = Convert.ToInt32(rdr["FE_RC"].ToString());
                    invoiceCounter.FEnotificaScarto = Convert.ToInt32(rdr["FE_NS"].ToString());
                    invoiceCounter.FEmancataConsegna = Convert.ToInt32(rdr["FE_MC"].ToString());
                    invoiceCounter.FEattesaNotifica = Convert.ToInt32(rdr["FEATTNOTIF"].ToString());
                    invoiceCounter.FEdaInviare = Convert.ToInt32(rdr["FENOACTION"].ToString());

                    // These four come from the fifth-character and FATPA_SN conditions.
                    invoiceCounter.FE_PAaccettata = Convert.ToInt32(rdr["FEPAOK"].ToString());
                    invoiceCounter.FE_PArifiutata = Convert.ToInt32(rdr["FEPAKO"].ToString());
                    invoiceCounter.FE_PAdecorrenzaTermini = Convert.ToInt32(rdr["FEPADECTERM"].ToString());
                    invoiceCounter.FE_PAmancataConsegna = Convert.ToInt32(rdr["FEPAMC"].ToString());

                    // Received-invoice totals come from the 'A' conditions that use the DTRICFAT
                    // filter.
                    invoiceCounter.TotFR = Convert.ToInt32(rdr["TOTFR"].ToString());
                    invoiceCounter.FRdaGestire = Convert.ToInt32(rdr["FRDAGESTIRE"].ToString());
                    invoiceCounter.FRdaContab = Convert.ToInt32(rdr["FRDACONTAB"].ToString());
                    invoiceCounter.FRdaNonContab = Convert.ToInt32(rdr["FRNOCONTAB"].ToString());
                    invoiceCounter.FRcontabilizzate = Convert.ToInt32(rdr["FRCONTAB"].ToString());
                }

                // The reader must be closed before the variable is handed to the next query.
                if (rdr != null && !rdr.IsClosed)
                    rdr.Close();

                // estrazione della quantità di ordini registrati
                if (dbTableTestaNso.ExecuteQuery("SELECT COUNT(*) AS TOT_ORD FROM " + dbTableTestaNso.TableName.ToUpper() + " WHERE STATO = 'S' AND " + dbTableTestaNso.TableName.ToUpper() + ".DATAORD LIKE '" + year + "%'", ref rdr, true, null, false) == DB_ERROR_CODE.NO_ERRORS && rdr.Read())
                {
                    // The order count above uses only the year, never cFilterValue or
                    // selectOnlyByDate, and converts the value directly without going through a
                    // string.
                    invoiceCounter.TotNSO = Convert.ToInt32(rdr["TOT_ORD"]);
                }

                // Closed again so no open reader is left after a normal return.
                if (rdr != null && !rdr.IsClosed)
                    rdr.Close();

                // Success here means only that no exception occurred; a query that returns an
                // error code still leads to 0, with the affected counters left cleared.
                return 0;
            }
            catch ( Exception ex )
            {
                // invoiceCounter is always non-null here because it is assigned before the try,
                // and clearing it discards any partly filled values so the caller never sees a
                // mix.
                invoiceCounter.Clear();
                if (rdr != null && !rdr.IsClosed)
                    rdr.Close();
                // The error goes both to the application log and to Trace, the latter with a
                // millisecond timestamp and the method name.
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore reperimento contatori : " + ex.Message);
                Trace.WriteLine ( "["
                    + DateTime.Now.ToString("dd - MM - yyyy HH: mm:ss.fff")
                    + "] GetInvoiceCounter - errore reperimento contatori : "
                    + ex.Message );
                return -1;
            }
        }

        /// <summary>
        /// Costruisce una lista contenente la descrizione (UserFriendlyNames) delle tabelle
        /// </summary>
        /// <param name="tableNames">Lista del nome delle tabelle</param>
        /// <param name="tableUserFriendlyNames">Lista descrizioni facili da leggere</param>
        public void GetTableNameList(ref List<string> tableNames, ref List<string> tableUserFriendlyNames)
        {
            // Both lists must be non-null; they are emptied so the result replaces their contents
            // rather than adding to them.
            tableNames.Clear();
            tableUserFriendlyNames.Clear();
            // Keying by table name both sorts the output and lets duplicates be detected before
            // Add, which would throw on a repeated key.
            var tables = new SortedDictionary<string, string>();
            // Reflects over the instance fields, public and non-public, of the runtime type,
            // keeping those whose declared type is Component or derives from it and whose current
            // value is not null.
            foreach (var component in from @field in GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public)
                                      where typeof(Component).IsAssignableFrom(@field.FieldType)
                                      select new
                                      {
                                          field = @field,
                                          component = (Component)@field.GetValue(this)
                                      }
                into c
                                      where c.component != null
                                      select c.component)
            {
                // The exact type comparison leaves out subclasses of DBTableObj; names in
                // DuplicateTableExcluded, "CFG" and names already collected are skipped, so when
                // two fields hold the same table only the first one found is kept.
                if (component.GetType() == typeof(DBTableObj) && !DuplicateTableExcluded.Contains(((DBTableObj) component).TableName ) &&
                    !((DBTableObj)component).TableName.Equals("CFG") && !tables.Keys.Contains(((DBTableObj)component).TableName))
                {
                    //if the configuration is not stand alone, the user friendly name of the table FEPUSERS is not added
                    if (!((DBTableObj)component).TableName.Equals("FEPUSERS") || ConfigData.IsStandAlone)
                        tables.Add(((DBTableObj)component).TableName, ((DBTableObj)component).TableDescription);
                }
            }
            // The two lists are filled in step, so index i in tableNames and in
            // tableUserFriendlyNames always refers to the same table, in ascending name order.
            foreach (string table in tables.Keys)
            {
                tableNames.Add(table);
                tableUserFriendlyNames.Add(tables[table]);
            }
        }
    }
}
