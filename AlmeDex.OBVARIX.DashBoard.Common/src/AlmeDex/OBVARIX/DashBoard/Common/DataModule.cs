/*
 * Opens and prepares the program's database access: the designer-created connections and table
 * objects are wired to the settings in ConfigData. The constructors fix the SQL log folder on a
 * set of tables and attach the logger. OpenConnection then links the common database (desktop mode
 * only) and the company database, sets up release tracking on the configuration table, and can
 * create tables. ClearAllTableData empties the field values of the main tables between uses.
 * RijndaelAlg.eKey is set from ConfigData before each Connect call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using AlmeDex.OBVARIX.Logger;
using AlmeDex.OBVARIX.Rijndael;
using AlmeDex.OBVARIX.Database;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Xml.Xsl;
using System.Linq;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
  public partial class DataModule : UserControl
  {
    public CConfigData ConfigData;

    private List<string> DuplicateTableExcluded = new List<string> { "CLIFO", "REGIVA", "MOVCO", "UTENTI", "DIRITTI" };
    public string lastSqlError = "";

    #region COSTRUTTORI
    /// <summary>
    /// Uses a fresh CConfigData. InitializeComponent must run first so the table objects exist
    /// before SetLogPath calls them.
    /// </summary>
    public DataModule()
    {
      InitializeComponent();
      ConfigData = new CConfigData();
      SetLogPath();
      DPSLogger.AttachToLogger();
    }
    /// <summary>
    /// Same steps as the default constructor, but keeps the caller's CConfigData, so changes made
    /// by the caller are seen here.
    /// </summary>
    public DataModule(CConfigData data)
    {
      InitializeComponent();
      ConfigData = data;
      SetLogPath();
      DPSLogger.AttachToLogger();
    }

    #endregion COSTRUTTORI
    /// <summary>
    /// Gives six tables the same folder, the common application data path plus SubDataFolder.
    /// Tables not listed here get no such path.
    /// </summary>
    private void SetLogPath()
    {
      dbTableCfg.SetCreateSqlLogPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder);
      dbTablePECCfg.SetCreateSqlLogPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder);
      dbTableTestaXml.SetCreateSqlLogPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder);
      dbTableRigheXml.SetCreateSqlLogPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder);
      dbTableFepEml.SetCreateSqlLogPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder);
      dbTableNoteXml.SetCreateSqlLogPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + SubDataFolder);
    }

    #region PUBLIC_CONNECT
    /// <summary>
    /// Apertura tabelle dati
    /// </summary>
    /// <param name="createTables">Attiva la funzionalità di verifica esistenza tabelle</param>
    /// <param name="isStandAlone">Dice se tabelle esterne a DITT    E</param>
    /// <param name="isMigrateDB"></param>
    /// <param name="isService">Da stato al sistema: false da desktop - true da server</param>
    /// <returns>0 se tutto OK</returns>
    public int OpenConnection(bool createTables = false, bool isStandAlone = false, bool isMigrateDB = false, bool isService = false)
    {
      Int32 retVal = 0;

      DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "OpenConnection, Start ");
      Trace.WriteLine(string.Format("[{0}] DataModule - OpenConnection, Start ", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")));
      Trace.Indent();
      // The common database is opened only when all three flags are false, that is a desktop run
      // that is neither stand-alone nor a migration. Otherwise retVal stays 0 and the company
      // connection goes ahead.
      if ((isStandAlone == false) && (isMigrateDB == false) && (isService == false))
      {
        dbConnComuni.ConnectionType = ConfigData.ConnType;
        dbConnComuni.ConnectionString = ConfigData.ODBCComuni;
        RijndaelAlg.eKey = ConfigData.Key;

        dbConnComuni.OnError += DbConnComuni_OnError;

        // The common connection is always called with true, while the company one at the later
        // Connect gets createTables == false, e.g. false when tables are to be created.
        retVal = dbConnComuni.Connect(true);
      }

      // A non-zero result from the common connection skips everything else and is returned as is.
      if (retVal == 0)
      {
        dbConnection1.ConnectionType = ConfigData.ConnType;
        dbConnection1.ConnectionString = ConfigData.ODBCDitta;
        RijndaelAlg.eKey = ConfigData.Key;

        dbConnection1.OnError += DbConnection1_OnError;

        retVal = dbConnection1.Connect(createTables == false);

        DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "Connect retval: " + retVal.ToString());
        Trace.WriteLine(string.Format("[{0}] DataModule - OpenConnection, Connect retval: " + retVal.ToString(), DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")));
        if (retVal == 0)
        {
          // Release tracking reads integer values from the NDATA field of the configuration table,
          // found by CODICE equal to DBRELEASE or DBRELBEFORESTEP.
          dbConnection1.UpdateRelease.ConfigTableName = dbTableCfg.TableName.ToUpper();
          dbConnection1.UpdateRelease.CfgTlbKeyFieldName = "CODICE";
          dbConnection1.UpdateRelease.CfgTlbValueFieldName = "NDATA";
          dbConnection1.UpdateRelease.CfgTlbReleaseFieldKeyValue = DBRELEASE;
          dbConnection1.UpdateRelease.CfgTlbStepFieldKeyValue = DBRELBEFORESTEP;
          dbConnection1.UpdateRelease.CfgTlbRelValType = UpdtReleaseDB.DbRelValType.TBL_TYPE_INT;

          dbConnection1.UpdateRelease.PathToLog = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\DPSLogger";

          // When TableExists returns 0, the current rows are read and checked for the pre-step
          // record.
          if (dbTableCfg.TableExists() == 0)
          {
            List<DBTableObj> cfgDataRecs = dbTableCfg.Select();
            if (dbTableCfg_CheckRecInTable(dbTableCfg, new DBTableObj.CheckRecInTableEventArgs("CODICE", DBRELBEFORESTEP, cfgDataRecs)) == false)
            {
              // A missing pre-step record is added with value 15. A failed insert is only logged
              // and does not change retVal.
              if (InsertCfgRec(DBRELBEFORESTEP, "Livello di aggiornamento base dati (pre-step)", 15d) != 0)
                DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, string.Format("Errore inserimento record configurazione CODICE = {0}", DBRELBEFORESTEP));
            }
          }

          // The CreateTables result replaces retVal, so it becomes the method's result.
          if (createTables)
          {
            retVal = CreateTables(isStandAlone);
          }
        }
      }

      // Matches the Indent at the start. There is no early return, so each path reaches it.
      Trace.Unindent();
      DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "OpenConnection, End (RetVal: " + retVal.ToString() + ")");
      Trace.WriteLine(string.Format("[{0}] DataModule - OpenConnection, End (RetVal: " + retVal.ToString() + ")", DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")));

      return retVal;
    }

    private void DbConnComuni_OnError(object sender, DBConnection.OnErrorEventArgs e)
    {
      DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "Errore connessione dati comuni : " + e.Message);
    }

    #endregion PUBLIC_CONNECT
    #region PUBLIC_DATA
    /// <summary>
    /// Resets the field values of nine tables, plus the users table in stand-alone mode. The other
    /// tables keep their values.
    /// </summary>
    public void ClearAllTableData()
    {
      dbTableCfg.ClearAllFieldsValue();
      dbTableFepEml.ClearAllFieldsValue();
      dbTableNoteXml.ClearAllFieldsValue();
      dbTablePECCfg.ClearAllFieldsValue();
      dbTableRigheXml.ClearAllFieldsValue();
      dbTableTestaXml.ClearAllFieldsValue();
      dbTableFEImpotLog.ClearAllFieldsValue();
      dbTableConserVH.ClearAllFieldsValue();
      dbTableTestaNso.ClearAllFieldsValue();
      if (ConfigData.IsStandAlone)
      {
        dbTableUsers.ClearAllFieldsValue();
      }
    }
    #endregion PUBLIC_DATA
  }
}
