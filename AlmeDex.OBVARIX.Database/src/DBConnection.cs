using System;
using System.ComponentModel;
using System.Data;
using System.Data.Odbc;
using System.Data.Common;
using System.Collections.Generic;
using System.IO;
using System.Diagnostics;
using System.Reflection;
using System.Data.SQLite;

namespace AlmeDex.OBVARIX.Database
{
    public class DBConnection : Component
    {
        #region Events
        /// <summary>
        /// Event argument for onError event.
        /// </summary>
        public class OnErrorEventArgs : EventArgs
        {
            public string Message { get; private set; }
            public OnErrorEventArgs(string error)
            {
                Message = error;
            }
        }
        /// <summary>
        /// Define event delegate for onError
        /// </summary>
        /// <param name="sender">Object call event</param>
        /// <param name="e">Event argument</param>
        public delegate void OnErrorEventHandler(object sender, OnErrorEventArgs e);

        [System.ComponentModel.Description("Occurs when the connect/disconnect action fail.")]
        [System.ComponentModel.Category("AlmeDex")]
        public event OnErrorEventHandler OnError;
        public virtual void OnErrorEvent(OnErrorEventArgs e)
        {
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "OnError : " + e.Message);
            if (OnError != null)
                OnError(this, e);
        }
        #endregion
        #region Variables
        /// <summary>
        /// Object/data to gets objects for OS odbc connections
        /// </summary>
        public System.Data.IDbConnection ConnectionObj;
        /// <summary>
        /// Object/data to gets DBMS informations
        /// </summary>
        public CDBInfo DBInfo = new CDBInfo();
        /// <summary>
        /// Object/data to gets DBMS SQL/C# fields types association   
        /// </summary>
        public Dictionary<string, string> SQLFieldType;
        /// <summary>
        /// Object/data to gets DBMS schema dettail
        /// </summary>
        public DataTable dbSchema;
        /// <summary>
        /// Determinates if there are active transaction
        /// </summary>
        public bool IsActiveTransaction;
        /// <summary>
        /// Object/data to gets automatic update release 
        /// </summary>
        public CUpdateRelease UpdateRelease;
        private bool isConnected;
        private System.ComponentModel.IContainer components;
        #endregion
        #region Constructor
        /// <summary>
        /// Application utility/component to gets easy access to database
        /// </summary>
        public DBConnection()
        {
            InitializeComponent();
            Logger.DPSLogger.AttachToLogger();
            IsActiveTransaction = false;
            UpdateRelease = new CUpdateRelease();
        }

        /// <summary>
        ///  Application utility/component to gets easy access to database
        /// </summary>
        /// <param name="container">The contaner that host this utility/component</param>
        public DBConnection(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            InitializeComponent();
            Logger.DPSLogger.AttachToLogger();
            IsActiveTransaction = false;
            UpdateRelease = new CUpdateRelease();
        }
        #endregion
        #region Properties
        /// <summary>
        /// Gets or sets connection type to DBMS or simple file.
        /// </summary>
        [System.ComponentModel.Description("Get or set the connection string")]
        [System.ComponentModel.Category("AlmeDex")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue(DBConnType.Odbc)]
        public DBConnType ConnectionType { get; set; }
        /// <summary>
        /// Gets or sets connection on/off
        /// </summary>
        [System.ComponentModel.Description("Get or set connection on/off")]
        [System.ComponentModel.Category("AlmeDex")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue(false)]
        public bool IsConnected
        {
            get
            {
                if (ConnectionObj == null)
                    return false;
                else
                    return (ConnectionObj.State == ConnectionState.Open);
            }
            set
            {
                if (value)
                    isConnected = Connect() == 0;
                else
                    isConnected = DisConnect() != 0;
            }
        }
        /// <summary>
        /// Gets or sets odbc connection string or file name (connection type dependent)
        /// </summary>
        [System.ComponentModel.Description("Get or set the connection state")]
        [System.ComponentModel.Category("AlmeDex")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)]
        [System.ComponentModel.DefaultValue("")]
        public string ConnectionString { get; set; }
        /// <summary>
        /// Gets DBMS descriptor name.
        /// </summary>
        [System.ComponentModel.Description("Get the DBMS name")]
        [System.ComponentModel.Category("DBMS Info")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        [System.ComponentModel.ReadOnly(true)]
        public string DBMS { get; set; }
        /// <summary>
        /// Gets DBMS descriptor version .
        /// </summary>
        [System.ComponentModel.Description("Get the DBMS version")]
        [System.ComponentModel.Category("DBMS Info")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        [System.ComponentModel.ReadOnly(true)]
        public string DBMSVER { get; set; }
        #endregion
        #region Public methods
        /// <summary>
        /// Force connect to DBMS or simple file.
        /// </summary>

        /// <returns>Return 0 if successfull</returns>
        public int Connect(bool forceNoSchema = false)
        {
            return Connect(ConnectionType, ConnectionString, forceNoSchema);
        }
        /// <summary>
        /// Force disconnect from DBMS or simple file.
        /// </summary>
        /// <returns>Return 0 if successfull</returns>
        public int DisConnect()
        {
            if (ConnectionObj == null)
            {
                if (DesignMode)
                    throw new Exception("Connessione non aperta. Impossibile eseguire la disconnessione.");
                else
                    OnErrorEvent(new OnErrorEventArgs("Connessione non aperta. Impossibile eseguire la disconnessione."));
                return -1;
            }
            if (ConnectionObj.State != System.Data.ConnectionState.Open)
            {
                if (DesignMode)
                    throw new Exception("Connessione non aperta. Impossibile eseguire la disconnessione.");
                else
                    OnErrorEvent(new OnErrorEventArgs("Connessione non aperta. Impossibile eseguire la disconnessione."));
                return -2;
            }
            try
            {
                ConnectionObj.Close();
                DBInfo.Clear();
                DBMS = "";
                DBMSVER = "";
                return 0;
            }
            catch (Exception innerEx)
            {
                if (DesignMode)
                    throw new Exception("Impossibile eseguire la disconnessione : " + innerEx.Message);
                else
                    OnErrorEvent(new OnErrorEventArgs("Impossibile eseguire la disconnessione : " + innerEx.Message));
                return -3;
            }
        }
        /// <summary>
        /// Connect to DBMS or simple file.
        /// </summary>
        /// <param name="dbtype">Connection type.</param>
        /// <param name="connstr">Odbc connection string or file name (connection type dependent)</param>
        /// <returns>Return 0 if successfull</returns>
        public int Connect(DBConnType dbtype, string connstr, bool forceNoSchema = false)
        {
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Inizio funzione");
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Tipo : " + dbtype.ToString() + " stringa conn. : " + MaskConnectionSecrets(connstr));
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - Connect - Inizio funzione");
            Trace.Indent();
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - Connect - Tipo : " + dbtype.ToString() + " stringa conn. : " + MaskConnectionSecrets(connstr));
            if (string.IsNullOrEmpty(connstr))
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - Connect - Stringa di connessione nulla o non valida");
                if (DesignMode)
                    throw new Exception("Stringa di connessione nulla o non valida");
                else
                    OnErrorEvent(new OnErrorEventArgs("Stringa di connessione nulla o non valida"));
                return -3;
            }
            try
            {
                ConnectionType = dbtype;

                switch (dbtype)
                {
                    case (DBConnType.Odbc):
                        ConnectionObj = new OdbcConnection(connstr);
                        ConnectionObj.Open();
                        if (GetInfoStringUnhandled(SQL_INFO.DBMS_NAME).ToLower().Contains("db2"))
                        {
                            ConnectionObj.Close();
                            ConnectionObj.Dispose();
                            ConnectionObj = new OdbcConnection(connstr + " LONGDATACOMPAT=1;");
                        }
                        break;
                    case (DBConnType.SQLite):
                        //The Pooling parameter should always be false if you're using multiple threads that will be doing everything, including connection opening and closing.
                        ConnectionObj = new SQLiteConnection("Data Source=" + connstr + ";Pooling=False;Page Size=4096");
                        break;
                    default:
                        break;
                }
                if (ConnectionObj.State != ConnectionState.Open)
                    ConnectionObj.Open();
                if (dbtype == DBConnType.Odbc)
                    SetOdbcMetaData((OdbcConnection)ConnectionObj);

                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Connessione eseguita");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - Connect - connessione eseguita");
                DBInfo.Clear();

                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Dettagli connessione : ");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - Connect - Dettagli connessione : ");
                Trace.Indent();
                DBInfo.PhysicalDatabase = ConnectionObj.Database;
                if (ConnectionType == DBConnType.Odbc)
                {
                    DBInfo.DbmsName = GetInfoStringUnhandled(SQL_INFO.DBMS_NAME);
                    DBInfo.DbmsVer = GetInfoStringUnhandled(SQL_INFO.DBMS_VER);
                    DBInfo.DriverName = GetInfoStringUnhandled(SQL_INFO.DRIVER_NAME);
                    DBInfo.DriverVer = GetInfoStringUnhandled(SQL_INFO.DRIVER_VER);
                    DBInfo.OdbcVer = GetInfoStringUnhandled(SQL_INFO.ODBC_VER);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Versione Dbms   : " + DBInfo.DbmsVer);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Nome Dbms       : " + DBInfo.DbmsName);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Nome driver     : " + DBInfo.DriverName);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Versione driver : " + DBInfo.DriverVer);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Versione Odbc   : " + DBInfo.OdbcVer);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Physical DB name: " + DBInfo.PhysicalDatabase);
                    Trace.WriteLine("Versione Dbms   : " + DBInfo.DbmsVer);
                    Trace.WriteLine("Nome Dbms       : " + DBInfo.DbmsName);
                    Trace.WriteLine("Nome driver     : " + DBInfo.DriverName);
                    Trace.WriteLine("Versione driver : " + DBInfo.DriverVer);
                    Trace.WriteLine("Versione Odbc   : " + DBInfo.OdbcVer);
                    Trace.WriteLine("Physical DB name: " + DBInfo.PhysicalDatabase);
                    DBMS = DBInfo.DbmsName;
                    DBMSVER = DBInfo.DbmsVer;
                    string sqlSel = "";
                    if (DBMS.ToLower().Contains("sql server"))
                        sqlSel = "SELECT name AS NAME, collation_name AS COLLATENAME FROM sys.databases WHERE name = ?";
                    else if (DBMS.ToLower().Contains("mysql") || DBMS.ToLower().Contains("mariadb"))
                        sqlSel = "SELECT default_character_set_name AS DEFCHARSET, default_collation_name AS COLLATENAME FROM information_schema.schemata WHERE schema_name = ?";

                    if (!string.IsNullOrEmpty(sqlSel))
                    {
                        OdbcCommand cmdOdbc = ((OdbcConnection)ConnectionObj).CreateCommand();
                        cmdOdbc.CommandText = sqlSel;
                        cmdOdbc.Parameters.AddWithValue("@dbname", DBInfo.PhysicalDatabase ?? "");
                        OdbcDataReader reader = cmdOdbc.ExecuteReader();
                        if (reader.Read())
                            DBInfo.CollateSeq = reader["COLLATENAME"].ToString();
                        if (reader != null && !reader.IsClosed)
                            reader.Close();
                        cmdOdbc.Dispose();
                    }

                }
                else if (ConnectionType == DBConnType.SQLite)
                {
                    DBInfo.DbmsName = "SQLite";
                    DBInfo.DbmsVer = ((SQLiteConnection)ConnectionObj).ServerVersion;
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Versione Dbms   : " + DBInfo.DbmsVer);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Nome Dbms       : " + DBInfo.DbmsName);
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Physical DB name: " + DBInfo.PhysicalDatabase);
                    Trace.WriteLine("Versione Dbms   : " + DBInfo.DbmsVer);
                    Trace.WriteLine("Nome Dbms       : " + DBInfo.DbmsName);
                    Trace.WriteLine("Physical DB name: " + DBInfo.PhysicalDatabase);
                    DBMS = DBInfo.DbmsName;
                    DBMSVER = DBInfo.DbmsVer;
                }
                Trace.Unindent();
                if (SQLFieldType == null)
                    SQLFieldType = new Dictionary<string, string>();

                Trace.Unindent();

                UpdateRelease.ClearAll();

                return GetDBMSFieldType(forceNoSchema);
            }
            catch (Exception innerEx)
            {
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - Connect - Errore connessione : " + innerEx.Message);
                Trace.Unindent();
                if (DesignMode)
                    throw new Exception(innerEx.Message);
                else
                    OnErrorEvent(new OnErrorEventArgs(innerEx.Message));
                return -1;
            }
        }


        #endregion
        #region Private and subroutine methods

        private static string MaskConnectionSecrets(string connstr)
        {
            if (string.IsNullOrEmpty(connstr))
                return connstr;
            return System.Text.RegularExpressions.Regex.Replace(connstr, @"(?i)\b(pwd|password)\s*=[^;]*", "$1=*****");
        }

        /// <summary>
        /// Mono's System.Data.Odbc holds the ODBC schema collections (OdbcMetaDataFactory) but not the
        /// metadata list that names them, so GetSchema throws there. The connection's pool group is then
        /// given a factory built on a list of the collections read here: DataTypes, Tables, Columns, Indexes.
        /// </summary>
        private void SetOdbcMetaData(OdbcConnection conn)
        {
            Assembly odbc = typeof(OdbcConnection).Assembly;
            if (odbc.GetManifestResourceInfo("System.Data.Odbc.OdbcMetaData.xml") != null)
                return;
            DataSet metaData = new DataSet("OdbcMetaData");
            DataTable collections = metaData.Tables.Add(DbMetaDataCollectionNames.MetaDataCollections);
            collections.Columns.Add(DbMetaDataColumnNames.CollectionName);
            collections.Columns.Add(DbMetaDataColumnNames.NumberOfRestrictions, typeof(int));
            collections.Columns.Add("PopulationMechanism");
            collections.Rows.Add(DbMetaDataCollectionNames.DataTypes, 0, "PrepareCollection");
            collections.Rows.Add(OdbcMetaDataCollectionNames.Tables, 4, "PrepareCollection");
            collections.Rows.Add(OdbcMetaDataCollectionNames.Columns, 4, "PrepareCollection");
            collections.Rows.Add(OdbcMetaDataCollectionNames.Indexes, 4, "PrepareCollection");
            DataTable dataTypes = metaData.Tables.Add(DbMetaDataCollectionNames.DataTypes);
            foreach (string column in "TypeName ProviderDbType ColumnSize CreateParameters DataType IsAutoIncrementable IsCaseSensitive IsFixedLength IsFixedPrecisionScale IsLong IsNullable IsSearchable IsSearchableWithLike IsUnsigned MaximumScale MinimumScale LiteralPrefix LiteralSuffix SQLType".Split(' '))
                dataTypes.Columns.Add(column, typeof(object));
            MemoryStream xml = new MemoryStream();
            metaData.WriteXml(xml, XmlWriteMode.WriteSchema);
            xml.Position = 0;
            string version = GetInfoStringUnhandled(SQL_INFO.DBMS_VER);
            object factory = Activator.CreateInstance(odbc.GetType("System.Data.Odbc.OdbcMetaDataFactory"), BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { xml, version, version, conn }, null);
            object poolGroup = typeof(OdbcConnection).GetProperty("PoolGroup", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(conn);
            poolGroup.GetType().GetProperty("MetaDataFactory", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(poolGroup, factory);
        }

        private int GetDBMSFieldType(bool forceNoSchema = false)
        {
            Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Inizio funzione");
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - Inizio funzione");
            Trace.Indent();

            if (SQLFieldType != null)
                SQLFieldType.Clear();
            else
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Oggetto SQLFieldType nullo o non valido");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - Errore : oggetto SQLFieldType nullo o non valido");
                Trace.Unindent();
                return -2;
            }
            if (dbSchema != null)
                dbSchema.Clear();
            try
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Lettura schema e tipo dati da database");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - lettura schema e tipo dati da database");
                if (ConnectionType == DBConnType.Odbc)
                    dbSchema = ((OdbcConnection)ConnectionObj).GetSchema(DbMetaDataCollectionNames.DataTypes);
                else
                    dbSchema = ((SQLiteConnection)ConnectionObj).GetSchema(DbMetaDataCollectionNames.DataTypes);
                foreach (DataRow dbRow in dbSchema.Rows)
                {
                    try
                    {
                        SQLFieldType.Add(dbRow["SQLType"].ToString(), (string)dbRow[DbMetaDataColumnNames.TypeName]);
                    }
                    catch (System.Exception innerEx)
                    {
#if DEBUG
                        Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Errore gestito durante il reperimento dati : " + innerEx.Message);
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - Errore gestito durante il reperimento dati : " + innerEx.Message);
#endif
                    }
                }
                dbSchema.Clear();

                if (!forceNoSchema)
                {
                    if (ConnectionType == DBConnType.Odbc)
                    {
                        if (((OdbcConnection)ConnectionObj).ConnectionString.StartsWith("DSN=") && ((OdbcConnection)ConnectionObj).ConnectionString.Contains("UID="))
                        {
                            string sstr = ((OdbcConnection)ConnectionObj).ConnectionString.Substring(((OdbcConnection)ConnectionObj).ConnectionString.IndexOf("UID="));

                            DBInfo.User = sstr.Substring(4).Split(';')[0];
                        }
                        else
                        {
                            DBInfo.User = "";
                        }
                        Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "user1 = '" + DBInfo.User + "'");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - user1 = '" + DBInfo.User + "'");

                        if (DBMS.ToLower().Contains("oracle"))
                        {
                            dbSchema = ((OdbcConnection)ConnectionObj).GetSchema("tables", new string[] { null, DBInfo.User, null });
                            if (dbSchema.Rows.Count == 0)
                            {
                                dbSchema.Clear();
                                dbSchema = ((OdbcConnection)ConnectionObj).GetSchema("tables");
                            }
                        }
                        else
                        {
                            dbSchema = ((OdbcConnection)ConnectionObj).GetSchema("tables");
                        }
                    }
                    else
                    {
                        dbSchema = ((SQLiteConnection)ConnectionObj).GetSchema("tables");
                    }
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Dati reperiti correttamente");
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - dati reperiti correttamente");
                    Trace.Unindent();
                }
                else
                {
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Lettura dati schema database saltata.");
                }

                return 0;
            }
            catch (Exception innerEx)
            {
                Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Errore nella lettura schema e tipo dati : " + innerEx.Message);
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - GetDBMSFieldType - Errore nella lettura schema e tipo dati : " + innerEx.Message);
                Trace.Unindent();
                return -1;
            }

        }

        public void RefreshSchema()
        {
            if (dbSchema != null)
                dbSchema.Clear();
            if (ConnectionType == DBConnType.Odbc)
            {
                if (DBMS.ToLower().Contains("oracle"))
                {
                    dbSchema = ((OdbcConnection)ConnectionObj).GetSchema("tables", new string[] { null, DBInfo.User, null });
                    if (dbSchema.Rows.Count == 0)
                    {
                        dbSchema.Clear();
                        dbSchema = ((OdbcConnection)ConnectionObj).GetSchema("tables");
                    }
                }
                else
                {
                    dbSchema = ((OdbcConnection)ConnectionObj).GetSchema("tables");
                }
            }
            else
            {
                dbSchema = ((SQLiteConnection)ConnectionObj).GetSchema("tables");
            }
        }


        /// <summary>
        /// Reperisce informazioni da DBMS utilizzando l' enumerativo SQL_INFO .
        /// </summary>
        /// <param name="info">Tipo di informazione da reperire</param>
        /// <returns>Ritorna l' informazione richiesta sottoforma di stringa</returns>
        private string GetInfoStringUnhandled(SQL_INFO info)
        {
            if (ConnectionObj == null)
                return "";
            if (((OdbcConnection)ConnectionObj).State != ConnectionState.Open)
                return "";
            System.Reflection.MethodInfo[] methodsFound = ConnectionObj.GetType().GetMethods(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            System.Reflection.ParameterInfo[] parametersFound = null;
            for (int i = 0; i < methodsFound.Length; i++)
            {
                if (methodsFound[i].Name.Equals("GetInfoStringUnhandled"))
                {
                    parametersFound = methodsFound[i].GetParameters();
                    for (int j = 0; j < parametersFound.Length; j++)
                    {
                        if (parametersFound[j].ParameterType.FullName.Equals("System.Data.Odbc.ODBC32+SQL_INFO"))
                        {
                            foreach (object val in parametersFound[j].ParameterType.GetEnumValues())
                            {
                                if (val.ToString() == info.ToString())
                                    return Convert.ToString(methodsFound[i].Invoke(ConnectionObj, new object[] { val }));
                            }
                        }
                    }
                }
            }
            return string.Empty;
        }

        public int GetDataFromQuery(string sql, ref IDataReader reader, params object[] values)
        {
            IDbCommand cmd = null;
            if (string.IsNullOrEmpty(sql))
            {
                OnErrorEvent(new OnErrorEventArgs("Stringa sql non settata"));
                return -2;
            }
            if (ConnectionType == DBConnType.Odbc)
            {
                if (((OdbcConnection)ConnectionObj).State != ConnectionState.Open)
                {
                    OnErrorEvent(new OnErrorEventArgs("Connessione non eseguita"));
                    return -1;
                }
                cmd = ((OdbcConnection)ConnectionObj).CreateCommand();
            }
            else if (ConnectionType == DBConnType.SQLite)
            {
                if (((SQLiteConnection)ConnectionObj).State != ConnectionState.Open)
                {
                    OnErrorEvent(new OnErrorEventArgs("Connessione non eseguita"));
                    return -1;
                }
                cmd = ((SQLiteConnection)ConnectionObj).CreateCommand();
            }

            cmd.CommandText = sql;
            // the values of the query's ? placeholders, in their order
            foreach (object value in values)
            {
                IDbDataParameter parameter = cmd.CreateParameter();
                parameter.Value = value;
                cmd.Parameters.Add(parameter);
            }

            try
            {
                reader = cmd.ExecuteReader();
                return 0;
            }
            catch (Exception innerEx)
            {
                OnErrorEvent(new OnErrorEventArgs(innerEx.Message));
                return -3;
            }
        }
        /// <summary>
        /// Esegue i passi dell' oggetto UpdateRelease.
        /// </summary>
        public int DoUpdateRel(bool Upd9998onLastStep = true, bool nolog = false)
        {
            int currStep = -1;
            string sql = "";
            DBTableObj dboTmp = new DBTableObj();
            dboTmp.dbConnection = this;
            if (UpdateRelease.UpdRelSql.Count <= 0)
                return 0;

            int[] arrkeys = new int[UpdateRelease.UpdRelSql.Keys.Count];
            UpdateRelease.UpdRelSql.Keys.CopyTo(arrkeys, 0);
            for (int i = 0; i < UpdateRelease.UpdRelSql.Count; i++)
            {
                currStep = arrkeys[i];
                if (!nolog)
                    WriteUpdateInLog(String.Format("Inizio esecuzione passo {0}", currStep), true);

                if (!nolog)
                    WriteUpdateInLog("Esecuzione sql : " + UpdateRelease.UpdRelSql[currStep]);
                if (dboTmp.ExecuteNoQuery(UpdateRelease.UpdRelSql[currStep]) == 0)
                {
                    if (!nolog)
                        WriteUpdateInLog("                 Eseguito con successo");
                }
                else
                {
                    if (!nolog)
                        WriteUpdateInLog("                Fallito (" + dboTmp.GetLastSqlError() + ")");
                    return -1;
                }

                sql = "UPDATE " + UpdateRelease.ConfigTableName.ToUpper() + " SET " + UpdateRelease.CfgTlbValueFieldName.ToUpper() + " = ";
                sql += (UpdateRelease.CfgTlbRelValType == 0 ? String.Format("{0} ", currStep) : String.Format("'{0}' ", currStep));
                sql += String.Format("WHERE {0} = {1}", UpdateRelease.CfgTlbKeyFieldName.ToUpper(), UpdateRelease.CfgTlbReleaseFieldKeyValue);

                if (!nolog)
                    WriteUpdateInLog("Esecuzione sql : " + sql);
                if (dboTmp.ExecuteNoQuery(sql) == 0)
                {
                    if (!nolog)
                        WriteUpdateInLog("                 Eseguito con successo");
                }
                else
                if (!nolog)
                    WriteUpdateInLog("                Fallito (" + dboTmp.GetLastSqlError() + ")");
            }
            if (Upd9998onLastStep)
            {
                sql = "UPDATE " + UpdateRelease.ConfigTableName.ToUpper() + " SET " + UpdateRelease.CfgTlbValueFieldName.ToUpper() + " = ";
                sql += (UpdateRelease.CfgTlbRelValType == 0) ? String.Format("{0} ", currStep) : String.Format("'{0}' ", currStep);
                sql += String.Format("WHERE {0} = {1}", UpdateRelease.CfgTlbKeyFieldName.ToUpper(), UpdateRelease.CfgTlbStepFieldKeyValue);

                if (!nolog)
                    WriteUpdateInLog("Esecuzione sql : " + sql);
                if (dboTmp.ExecuteNoQuery(sql) == 0)
                {
                    if (!nolog)
                        WriteUpdateInLog("                 Eseguito con successo");
                }
                else
                if (!nolog)
                    WriteUpdateInLog("                Fallito (" + dboTmp.GetLastSqlError() + ")");
            }
            dboTmp.Dispose();
            return 0;
        }

        public IDbTransaction StartTransaction()
        {
            IsActiveTransaction = true;
            if (ConnectionType == DBConnType.Odbc)
            {
                return ((OdbcConnection)ConnectionObj).BeginTransaction(IsolationLevel.ReadCommitted);
            }
            else if (ConnectionType == DBConnType.SQLite)
            {
                return ((SQLiteConnection)ConnectionObj).BeginTransaction();
            }
            else
                return null;
        }

        public void DoCommit(ref IDbTransaction trans)
        {
            IsActiveTransaction = false;
            if (trans != null)
            {
                trans.Commit();
                trans.Dispose();
                trans = null;
            }
        }

        public void DoRollBack(ref IDbTransaction trans)
        {
            IsActiveTransaction = false;
            if (trans != null)
            {
                trans.Rollback();
                trans.Dispose();
                trans = null;
            }
        }

        public void WriteUpdateInLog(string msg, bool isNewStep = false, bool isEndStep = false)
        {
            StreamWriter sw = null;
            int currfile = -1;
            string currpath = "";
            do
            {
                try
                {
                    currfile++;
                    currpath = currfile > 0 ? UpdateRelease.PathToLog + String.Format("\\FEPUpdRelStep{0}.log", currfile) : UpdateRelease.PathToLog + "\\FEPUpdRelStep.log";
                    sw = new StreamWriter(currpath, true);

                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.VERBOSE, "Scrittura file " + currpath);
                }
                catch (System.Exception innerEx)
                {
                    Logger.DPSLogger.WriteLog(Logger.DPSLogger.LogLevel.ERROR, "Impossibile creare file " + currpath + " : " + innerEx.Message);
                    // another name helps only while the file is in use; a missing or read-only folder ends the write
                    if (innerEx.GetType() != typeof(IOException)) return;
                }
            }
            while (sw == null);

            if (isNewStep)
            {
                sw.WriteLine("--------------------------------------------------------------------------------");
                sw.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - " + msg);
            }
            else
                sw.WriteLine(msg);
            sw.WriteLine(" ");
            sw.Flush();
            sw.Close();
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion
    }
}
