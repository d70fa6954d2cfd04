using System;
using System.Data;
using AlmeDex.OBVARIX.Database;
using AlmeDex.OBVARIX.Logger;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class DataModule
    {
        /// <summary>
        /// Draws the next id of a counter kept in CFGFATEL, NDATA of the row CODICE = CFGNUMERTESTA + kind:
        /// 0 invoice header (IDTESTATA), 1 history row (IDRIGA), 2 attachment, 3 notification, 4 archiving file.
        /// The counter is raised first and read back in the same transaction, so no two callers get the
        /// same id; without a transaction one is opened and committed here. Returns -1 on failure.
        /// </summary>
        public long GetNumber(int kind, IDbTransaction tr = null)
        {
            int code = CFGNUMERTESTA + kind;
            IDbTransaction trans = tr ?? dbTableCfg.dbConnection.StartTransaction();
            long number = -1;
            try
            {
                if (dbTableCfg.ExecuteNoQuery("UPDATE CFGFATEL SET NDATA = NDATA + 1 WHERE CODICE = " + code, true, trans) == 0)
                {
                    CDataCursor cursor = dbTableCfg.Select2("CODICE = " + code, null, true, trans);
                    if (!cursor.Eof)
                        number = Convert.ToInt64(cursor.GetCurrentItem().GetFieldValue("NDATA"));
                }
            }
            catch (Exception ex)
            {
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "GetNumber(" + kind + ") : " + ex.Message);
                number = -1;
            }
            if (tr == null)
            {
                if (number == -1)
                    dbTableCfg.dbConnection.DoRollBack(ref trans);
                else
                    dbTableCfg.dbConnection.DoCommit(ref trans);
            }
            return number;
        }
    }
}
