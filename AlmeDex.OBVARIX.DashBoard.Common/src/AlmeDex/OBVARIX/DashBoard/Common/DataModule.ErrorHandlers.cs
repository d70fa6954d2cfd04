/*
 * Logs connection and PEC configuration table errors at debug level, and builds an SQL condition
 * that selects XML header rows by their export flag.
 */
using AlmeDex.OBVARIX.Logger;
using System;
using System.Data.Common;
using System.Windows.Forms;
using AlmeDex.OBVARIX.Database;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class DataModule : UserControl
    {
        private void DbConnection1_OnError(object sender, DBConnection.OnErrorEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "Errore connessione dati ditta : " + e.Message);
        }

        private void dbTablePECCfg_OnError(object sender, DBTableObj.OnErrorEventArgs e)
        {
            DPSLogger.WriteLog(DPSLogger.LogLevel.Debug, "PECCFG error : " + e.Message);
        }
        /// <summary>
        /// Returns a condition on XMLEXPYN qualified by the upper-cased table name. For example,
        /// false gives "&lt;TABLE&gt;.XMLEXPYN = 'N' " and true gives 'S'. The trailing space lets
        /// callers append further clauses.
        /// </summary>
        private string GetExportXmlSql(bool exported)
        {
            if (!exported)
            {
                return dbTableTestaXml.TableName.ToUpper()
                       + ".XMLEXPYN = 'N' ";
            }
            else
            {
                return dbTableTestaXml.TableName.ToUpper()
                       + ".XMLEXPYN = 'S' ";
            }
        }
    }
}
