/*
 * Configures NLog from an INI file and offers static methods that write through it. LoggerInit
 * looks for the INI in the user's application-data folder, then in the machine-wide one, and picks
 * the most specific section for the caller. It then builds a text, console or SQLite target, with
 * a level range taken from the LEVEL key. All state is static: IsLogInit gates every write and
 * variable method, and logger holds the NLog logger they write through, so LoggerInit must succeed
 * before anything is logged. The variable methods edit the shared NLog configuration's variables,
 * which the array overloads of WriteLog also set and remove around each message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

using NLog;
using NLog.Config;
using NLog.Targets;
using IniParser;
using IniParser.Model;
using System.Data.SQLite;

namespace AlmeDex.OBVARIX.Logger
{
  /// <summary>
  /// LOGGER in C#
  /// Libreria LOGGER, basata su libreria NLog (http://nlog-project.org/)
  /// Supporta le destinazioni Console, file di Testo e DB (SQLite)
  /// </summary>
  public class DPSLogger
  {
    // esempi di file INI
    #region esempi:NINI FILE
    /*
      *  ESEMPIO DI FILE DraveTec.INI
      * 
      * [GLOBALS]
      * ACTIVATE=YES
      * TYPE=TEXT
      * LEVEL=E+
      * 
      * [DPSAPPR:0012:9999_text]
      * ACTIVATE=YES
      * TYPE=Text
      * FILENAME=dpsappr_00129999.log
      * LEVEL=I
      * LAYOUT=${longdate} | ${callsite:className=true:includeNamespace=false:skipFrames=1} | ${message}
      * 
      * 
      * [DPSAPPR:0012:9999_sqlite]
      * ACTIVATE=YES
      * TYPE=sqlite
      * LEVEL=I
      * FILENAME=dpsappr_00129999.db
      * CREATESQL=CREATE TABLE LOG (LOGGER CHAR(64), FUNCTION CHAR(128), PROCESSID INTEGER, THREADID INTEGER, 
      * LOGLEVEL CHAR(32), MESSAGE TEXT, SPPUSR CHAR(16), WINUSR CHAR(256), TIME_STAMP TIMESTAMP)
      * INSERTSQL=INSERT INTO LOG (LOGGER, FUNCTION, PROCESSID, THREADID, LOGLEVEL, MESSAGE, SPPUSR, WINUSR, TIME_STAMP) values(?,?,?,?,?,?,?,?,
      *                         ?)
      * PARAM1=LOGGER;${callsite:className=true:includeNamespace=false:skipFrames=1}
      * PARAM2=FUNCTION;${callsite-filename:includeSourcePath=false:skipFrames=1}(${callsite-linenumber:skipFrames=1})
      * PARAM3=PROCESSID;${processid:skipFrames=1}
      * PARAM4=THREADID;${threadid:skipFrames=1}
      * PARAM5=LOGLEVEL;${level:uppercase=true}
      * PARAM6=MESSAGE;${message}
      * PARAM7=SPPUSR;
      * PARAM8=WINUSR;
      * PARAM9=TIME_STAMP;${date:format=yyyy-MM-dd HH\:mm\:ss.fff}
  */
    #endregion

    public enum LoggerType
    {
      /// <summary>
      /// Without explicit values these are 0, 1 and 2; the aliases on the next line take their
      /// numbers from these.
      /// </summary>
      Console, TextFile, SQLiteDB,
      // names the callers use: File is the text file; MANAGED leaves the choice to the INI (Text when it names none)
      File = TextFile, MANAGED
    }
    /// <summary>
    /// Values run from Fatal = 0 to Debug = 4 and are unrelated to NLog's own level ordinals; the
    /// write methods translate them through a switch.
    /// </summary>
    public enum LogLevel
    {
      /// <summary>
      /// Each alias shares the number of its base member, so a switch on the base names also
      /// handles it. For example, LogLevel.TRACE has value 4 and ends up in logger.Debug.
      /// </summary>
      Fatal = 0, Error = 1, Warn = 2, Info = 3, Debug = 4,
      // the level names used by the callers, mapped onto the five levels above
      ERROR = Error, Errors = Error, ERR = Error, LLERR = Error, LEV_ERROR = Error, OBVARIX_ERROR = Error,
      WARN = Warn, Warning = Warn,
      INFO = Info, INFORM = Info, INFORMATION = Info,
      DEBUG = Debug, DBG = Debug, DEBUGINFO = Debug, LEV_DEBUG = Debug, OBVARIX_DEBUG = Debug,
      TRACE = Debug, Trace = Debug, VERBOSE = Debug, LLVERBOSE = Debug, Full = Debug
    };
    /// <summary>
    /// Used only when the INI gives an empty TYPE, to fall back on the type passed to LoggerInit; a
    /// value outside the three cases maps to Text.
    /// </summary>
    private static string GetLogTypeStr(LoggerType type1)
    {
      // mapping
      switch (type1)
      {
        case LoggerType.SQLiteDB:
          return "SQLite";
        case LoggerType.TextFile:
          return "Text";
        case LoggerType.Console:
          return "Console";
      }
      return "Text";
    }
    /// <summary>
    /// Public so that callers can change these before calling LoggerInit. The sub-path begins and
    /// ends with a backslash because it is concatenated directly between the special-folder path
    /// and the file name.
    /// </summary>
    public static string IniFileName = "DraveTec.ini";
    public static string IniFileSubPath = @"\AlmeDexOBVARIX\DraveTec\";

    /// <summary>
    /// Gates every write and variable method, and stops LoggerInit from rebuilding the
    /// configuration once it has succeeded.
    /// </summary>
    private static bool IsLogInit = false;

    /// <summary>
    /// Cleared at the start of LoggerInit and AttachToLogger, so GetLastErrorMsg reports only the
    /// latest failure of those calls.
    /// </summary>
    private static string LastError = "";

    // main objects
    private static DatabaseTarget logDB = null;
    /// <summary>
    /// At most one target is created per initialisation, and only a non-null one gets a rule in the
    /// configuration.
    /// </summary>
    private static FileTarget logFile = null;
    private static ConsoleTarget logConsole = null;
    private static  NLog.Logger logger = null;

    /// <summary>
    /// Nome dello strumento
    /// </summary>
    public static string LoggerIniName = "";
    /// <summary>
    /// Inizializza il Logger
    /// </summary>
    /// <param name="type">tipo di Logger (file txt, db o consple)</param>
    /// <param name="callerName">nome dell'eseguibile (corrispondenza nesuna con INI file)</param>
    /// <param name="serial">solo per SOLROTIA-Appr corrispondenza nesuna con INI file</param>
    /// <param name="codditta">solo per SOLROTIA-Appr corrispondenza nesuna con INI file</param>
    /// <param name="user">solo per SOLROTIA-Appr</param>
    public static int LoggerInit(LoggerType type, string callerName, string serial = "", string codditta = "", string user = "", string insertFormat = "", string createSql = null, 
                                       Dictionary<string,string> dbParmas = null)
    {
      // Returns 0 on success or when logging is already initialised, -1 on any exception, -2 when
      // the SQLite file cannot be created, and -3 when no INI exists or logging is not activated.
      LastError = "";

      // These defaults never survive: later steps always overwrite level and destination with
      // LogLevel and LogDestination, so the effective default level is "i".
      string level = "e+", destination = "text";
      bool LogEnabled = false;
      NLog.LogLevel levelFrom, levelTo;

      string LogLevel = "i", LogDestination = "Text";
      IniParser.Model.KeyDataCollection TargetCfg = null;
      string FileName = "", LogLayout = "", CreateSql = "", InsertSql = "", FilePath = "";
      Dictionary<string, string> dictParams = new Dictionary<string, string>();
      string[] paramItem = null;
      bool IsSectionExist = false;
      string TargetCfgName = "";

      try
      {
        // Only the first successful call builds the configuration; later calls just update
        // LoggerIniName.
        if (!IsLogInit)
        {
          // create folder if not exist
          if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + DPSLogger.IniFileSubPath))
          {
            // Both folders are created, even though the INI is read from only one of them.
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + DPSLogger.IniFileSubPath);
          }
          if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + DPSLogger.IniFileSubPath))
          {
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + DPSLogger.IniFileSubPath);
          }

          var logCfgFile = "";
          // The per-user copy takes priority over the machine-wide one.
          if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + DPSLogger.IniFileSubPath + DPSLogger.IniFileName))
          {
            logCfgFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + DPSLogger.IniFileSubPath + DPSLogger.IniFileName;
          }
          else if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + DPSLogger.IniFileSubPath + DPSLogger.IniFileName))
          {
            logCfgFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + DPSLogger.IniFileSubPath + DPSLogger.IniFileName;
          }

          // With no INI in either folder, IsLogInit is set false and the method returns -3.
          if (!string.IsNullOrEmpty(logCfgFile))
          {
            var IniParser = new FileIniDataParser();

            // comments line start with a semicolon
            IniParser.Parser.Configuration.CommentString = ";";
            IniData logsData = IniParser.ReadFile(logCfgFile);

            // This stays the section name when none of the lookups below finds a more specific
            // one.
            TargetCfgName = callerName.ToUpper();

            // Lookup goes from most to least specific. For caller "app", serial "0012" and
            // codditta "9999" it tries APP:0012:9999, then APP:0012, then APP.
            if (!string.IsNullOrEmpty(serial) && !string.IsNullOrEmpty(codditta))
            {
              if (logsData.Sections[callerName.ToUpper() + ":" + serial + ":" + codditta] != null)
              {
                TargetCfgName = callerName.ToUpper() + ":" + serial + ":" + codditta;
                IsSectionExist = true;
              }
            }
            if ( !IsSectionExist )
            {
              if (!string.IsNullOrEmpty(serial) && logsData.Sections[callerName.ToUpper() + ":" + serial] != null)
              {
                TargetCfgName = callerName.ToUpper() + ":" + serial;
                IsSectionExist = true;
              }
            }
                  
            // The bare caller section counts as found only when a serial was passed, but
            // TargetCfgName already holds that name for the lookups that follow.
            if (!IsSectionExist && !string.IsNullOrEmpty(serial))
            {
              if (logsData.Sections[callerName.ToUpper()] != null)
              {
                TargetCfgName = callerName.ToUpper();
                IsSectionExist = true;
              }
            }

            // A section's own ACTIVATE decides alone, and only "s" or "y" in any case enable
            // logging. Without a section ACTIVATE key, GLOBALS decides.
            if (logsData[TargetCfgName] != null && logsData[TargetCfgName]["ACTIVATE"] != null)
            {
              if (logsData[TargetCfgName]["ACTIVATE"].ToLower().Equals("s") || logsData[TargetCfgName]["ACTIVATE"].ToLower().Equals("y"))
                LogEnabled = true;
              else
                LogEnabled = false;

              // Setting IsLogInit here is what lets the -3 check further down pass; the flag is
              // set true again once the targets are built.
              if (LogEnabled != IsLogInit) IsLogInit = LogEnabled; // force global init
            }
            else if (logsData["GLOBALS"]["ACTIVATE"].ToLower().Equals("s") ||
                     logsData["GLOBALS"]["ACTIVATE"].ToLower().Equals("y"))
            {
              IsLogInit = true;
              level = logsData["GLOBALS"]["LEVEL"];
              destination = logsData["GLOBALS"]["TYPE"];
            }

            // The section's LEVEL wins over GLOBALS; when neither has one, the level stays "i".
            if (logsData[TargetCfgName] != null && logsData[TargetCfgName]["LEVEL"] != null)
            {
              LogLevel = logsData[TargetCfgName]["LEVEL"];
            }
            else if (logsData["GLOBALS"]["LEVEL"] != null)
            {
              LogLevel = logsData["GLOBALS"]["LEVEL"];
            }

            // After this line level always equals LogLevel.
            if (!LogLevel.Equals(level)) level = LogLevel;

            // The section's TYPE wins over GLOBALS, otherwise "Text"; the switch below compares it
            // in lower case.
            if (logsData[TargetCfgName] != null && logsData[TargetCfgName]["TYPE"] != null)
            {
              LogDestination = logsData[TargetCfgName]["TYPE"];
            }
            else if (logsData["GLOBALS"]["TYPE"] != null)
            {
              LogDestination = logsData["GLOBALS"]["TYPE"];
            }

            if (!LogDestination.Equals(destination)) destination = LogDestination;

            // Reached only when the INI has a TYPE key with an empty value.
            if (string.IsNullOrEmpty(destination))
            {
              destination = GetLogTypeStr(type);
            }
            if (string.IsNullOrEmpty(destination)) destination = "Text";

            TargetCfg = logsData[TargetCfgName];
            // Everything below in this block runs only when the chosen section exists and has at
            // least one key.
            if ( TargetCfg != null && TargetCfg.Count > 0 )
            {
              FilePath = logsData[TargetCfgName]["FILENAME"];
              if (!string.IsNullOrEmpty(FilePath))
              {
                // FILENAME is resolved relative to the INI's folder.
                FilePath = Path.GetDirectoryName(logCfgFile) + "\\" + FilePath;
              }
              else
              {
                // Without FILENAME the section name is used with ':' turned into '_'. For example,
                // APP:0012 with a text destination becomes APP_0012.log beside the INI.
                FilePath = Path.GetDirectoryName(logCfgFile) + "\\" + TargetCfgName.Replace(":", "_");

                if (destination.ToLower().Equals("text") ) FilePath += ".log";
                else if (destination.ToLower().Equals("sqlite")) FilePath += ".db";

              }

              LogLayout = logsData[TargetCfgName]["LAYOUT"];
              CreateSql = logsData[TargetCfgName]["CREATESQL"];
              InsertSql = logsData[TargetCfgName]["INSERTSQL"];

              // Every key whose name starts with "param" in any case holds "column;layout". The
              // part before the first ';' becomes the parameter name and the part after it the
              // layout. A repeated name makes Add throw, which ends in -1.
              foreach (KeyData item in TargetCfg)
              {
                if (item.KeyName.ToLower().StartsWith("param"))
                {
                  paramItem = logsData[TargetCfgName][item.KeyName].Split(';');
                  dictParams.Add(paramItem[0], paramItem[1]);
                }
              }
            }

            // Covers a missing or empty section; the extension is .log here whatever the
            // destination.
            if (string.IsNullOrEmpty(FilePath)) FilePath = Path.GetDirectoryName(logCfgFile) + "\\" + TargetCfgName.Replace(":", "_") + ".log";

            // An INI LAYOUT always wins. Otherwise, when a section was found and a serial or
            // codditta was passed, the caller's user and the Windows user name are written into
            // the layout as fixed text.
            if ( IsSectionExist )
            {
              if (!string.IsNullOrEmpty(serial) || !string.IsNullOrEmpty(codditta))
              {
                if (string.IsNullOrEmpty(LogLayout))
                  LogLayout = "${longdate} | ${callsite:className=true:includeNamespace=false:skipFrames=1} | ${callsite-filename:includeSourcePath=false:skipFrames=1}:${callsite-linenumber:skipFrames=1} | ${level:uppercase=true} | ${processid:skipFrames=1} | " + user + " | " + Environment.UserName + " | ${message}";
              }
              else
              {
                if (string.IsNullOrEmpty(LogLayout))
                  LogLayout = "${longdate} | ${callsite:className=true:includeNamespace=false:skipFrames=1} | ${callsite-filename:includeSourcePath=false:skipFrames=1}:${callsite-linenumber:skipFrames=1} | ${level:uppercase=true} | ${processid:skipFrames=1} | ${message}";
              }
            }
            else
            {
              if (string.IsNullOrEmpty(LogLayout))
                LogLayout = "${longdate} | ${callsite:className=true:includeNamespace=false:skipFrames=1} | ${callsite-filename:includeSourcePath=false:skipFrames=1}:${callsite-linenumber:skipFrames=1} | ${level:uppercase=true} | ${processid:skipFrames=1} | ${message}";
            }

            // An INI INSERTSQL or CREATESQL wins, then the method's insertFormat or createSql
            // argument, then a built-in statement. The built-in ones have nine columns with SPPUSR
            // and WINUSR when a serial or codditta is given, and seven otherwise.
            if (!string.IsNullOrEmpty(serial) || !string.IsNullOrEmpty(codditta))
            {
              if (string.IsNullOrEmpty(InsertSql))
                InsertSql = !string.IsNullOrEmpty(insertFormat) ? insertFormat : "INSERT INTO LOG (LOGGER, FUNCTION, PROCESSID, THREADID, LOGLEVEL, MESSAGE, SPPUSR, WINUSR, TIME_STAMP) values(?,?,?,?,?,?,?,?,?)";
              if (string.IsNullOrEmpty(CreateSql))
                CreateSql = !string.IsNullOrEmpty(createSql) ? createSql : "CREATE TABLE LOG (LOGGER CHAR(64), FUNCTION CHAR(128), PROCESSID INTEGER, THREADID INTEGER, LOGLEVEL CHAR(32), MESSAGE TEXT, SPPUSR CHAR(16), WINUSR CHAR(256), TIME_STAMP TIMESTAMP)";
            }
            else
            {
              if (string.IsNullOrEmpty(InsertSql))
                InsertSql = !string.IsNullOrEmpty(insertFormat) ? insertFormat : "INSERT INTO LOG (LOGGER, FUNCTION, PROCESSID, THREADID, LOGLEVEL, MESSAGE, TIME_STAMP) values(?,?,?,?,?,?,?)";
              if (string.IsNullOrEmpty(CreateSql))
                CreateSql = !string.IsNullOrEmpty(createSql) ? createSql : "CREATE TABLE LOG (LOGGER CHAR(64), FUNCTION CHAR(128), PROCESSID INTEGER, THREADID INTEGER, LOGLEVEL CHAR(32), MESSAGE TEXT, TIME_STAMP TIMESTAMP)";
            }
            
            // Parameters from the INI take precedence; dbParmas is used only when the section has
            // no PARAM keys.
            if ( dictParams.Count == 0 )
            {
              if (dbParmas == null)
              {
                // The '?' placeholders are positional, so these entries are added in the same
                // order as the columns of the built-in INSERT.
                dictParams.Add("LOGGER", "${callsite:className=true:includeNamespace=false:skipFrames=1}");
                dictParams.Add("FUNCTION", "${callsite-filename:includeSourcePath=false:skipFrames=1}(${callsite-linenumber:skipFrames=1})");
                dictParams.Add("PROCESSID", "${processid:skipFrames=1}");
                dictParams.Add("THREADID", "${threadid:skipFrames=1}");
                dictParams.Add("LOGLEVEL", "${level:uppercase=true}");
                dictParams.Add("MESSAGE", "${message}");
                if (!string.IsNullOrEmpty(serial) || !string.IsNullOrEmpty(codditta))
                {
                  // SPPUSR and WINUSR are added only in the same case that gives the nine-column
                  // INSERT, so the number of parameters matches the number of placeholders.
                  dictParams.Add("SPPUSR", user);
                  dictParams.Add("WINUSR", Environment.UserName);
                }
                dictParams.Add("TIME_STAMP", "${longdate}");
              }
              else
              {
                foreach (var item in dbParmas.Keys.ToArray())
                {
                  dictParams.Add(item, dbParmas[item]);
                }
              }
            }
          }
          else
          {
            IsLogInit = false;
          }
          if (!IsLogInit)
          {
            return -3;
          }

          var config = new NLog.Config.LoggingConfiguration();

          // An unrecognised destination builds no target, so the configuration gets no rules.
          switch ( destination.ToLower() )
          {
            case "sqlite":
              // The table is created only for a new file; an existing database is used as it is.
              if (!File.Exists(FilePath))
              {
                try
                {
                  // Same connection string as the target below. Pooling is off, so closing the
                  // connection releases the file.
                  var db = new SQLiteConnection("Data Source=" + FilePath + ";Pooling=False;Page Size=4096");
                  db.Open();
                  var cmd = db.CreateCommand();

                  cmd.CommandText = CreateSql;
                  cmd.ExecuteNonQuery();

                  db.Close();
                  db.Dispose();
                }
                catch (Exception ex)
                {
                  LastError = "Creazione db di log fallita : " + ex.Message;
                  // Creation failure resets IsLogInit, while returning -2.
                  IsLogInit = false;
                  return -2;
                }
              }

              // The provider is named by its assembly-qualified type, so NLog opens a connection
              // per write through System.Data.SQLite.
              logDB = new DatabaseTarget("DBLog");

              logDB.DBProvider = "System.Data.SQLite.SQLiteConnection, System.Data.SQLite";
              logDB.ConnectionString = "Data Source=" + FilePath + ";Pooling=False;Page Size=4096";
              logDB.CommandText = InsertSql;

              if (dictParams != null)
              {
                // Each entry becomes a named parameter whose value is the rendered layout.
                foreach (var key in dictParams.Keys.ToArray())
                {
                  logDB.Parameters.Add(new DatabaseParameterInfo(key, dictParams[key]));
                }
              }

              break;

            case "text":
              logFile = new FileTarget("logFile");
              logFile.FileName = FilePath;
              logFile.Layout = LogLayout;

              break;

            // No layout is set, so the console uses NLog's default layout.
            case "console":
              logConsole = new ConsoleTarget("logConsole");

              break;
          }

          // Used for any LEVEL not matched below.
          levelFrom = NLog.LogLevel.Error;
          levelTo = NLog.LogLevel.Fatal;
          switch (level.ToLower())
          {
            case "i":
              levelFrom = levelTo = NLog.LogLevel.Info;
              break;
            case "w":
              levelFrom = levelTo = NLog.LogLevel.Warn;
              break;
            case "e":
              levelFrom = levelTo = NLog.LogLevel.Error;
              break;
            case "e+":
              levelFrom = NLog.LogLevel.Error;
              levelTo = NLog.LogLevel.Fatal;
              break;
            case "f":
              levelFrom = levelTo = NLog.LogLevel.Fatal;
              break;
            case "d":
              levelFrom = NLog.LogLevel.Debug;
              levelTo = NLog.LogLevel.Fatal;
              break;
          }

          if (logConsole != null) config.AddRule(levelFrom, levelTo, logConsole);
          if (logFile != null) config.AddRule(levelFrom, levelTo, logFile);
          if (logDB != null) config.AddRule(levelFrom, levelTo, logDB);

          // Replaces any configuration LogManager held before.
          LogManager.Configuration = config;

          // GetCurrentClassLogger names the logger after the calling class, which here is this
          // one.
          logger = LogManager.GetCurrentClassLogger();

          IsLogInit = true;
        }
        // Updated on every call that gets this far, including calls after the first that rebuild
        // nothing.
        LoggerIniName = callerName;
      }
      catch (Exception ex)
      {
        // A failure anywhere above leaves logging off, even if IsLogInit was already set true from
        // the INI.
        IsLogInit = false;
        LastError = "LoggerInit fallita : " + ex.Message;
        return -1;
      }

      return 0;
    }
    /// <summary>
    /// Scrive un messaggio di Log arricchito con eventuali valori di variabili
    /// </summary>
    /// <param name="level">livello del messaggio</param>
    /// <param name="varList">array di nomi di variabili</param>
    /// <param name="varValue">array di valori delle variabili</param>
    public static void WriteLog(LogLevel level, object[] varList, object[] varValue)
    {
      // varValue[0] is the message and varValue[i] is the value of varList[i - 1]. For example,
      // varList {"a","b"} and varValue {msg, 1, 2} set a="1" and b="2". Any other length pairing
      // writes nothing.
      if (IsLogInit)
      {
        if ((varValue.Count() > 0) && ((varValue.Count() == varList.Count() + 1)))
        {
          int i = 1;
          foreach (var item in varList)
          {
            // Values are stored as strings in the shared NLog configuration, so target layouts can
            // see them while the message is written.
            NLog.LogManager.Configuration.Variables[item.ToString()] = varValue[i].ToString();
            i++;
          }
          // Aliases reach these cases through their shared numeric values.
          switch (level)
          {
            case LogLevel.Fatal:
              logger.Fatal(varValue[0].ToString());
              break;
            case LogLevel.Error:
              logger.Error(varValue[0].ToString());
              break;
            case LogLevel.Warn:
              logger.Warn(varValue[0].ToString());
              break;
            case LogLevel.Info:
              logger.Info(varValue[0].ToString());
              break;
            case LogLevel.Debug:
              logger.Debug(varValue[0].ToString());
              break;
          }
          // Every name in varList is removed after writing, including one that was set before this
          // call.
          foreach (var item in varList)
          {
            NLog.LogManager.Configuration.Variables.Remove(item.ToString());
          }
        }
      }
    }
    /// <summary>
    /// Scrive un messaggio di Log arricchito con eventuali valori di variabili se è soddisfatta la condizione
    /// </summary>
    /// <param name="condition">condizione da soddisfare</param>
    /// <param name="level">livello del messaggio</param>
    /// <param name="varList">array di nomi di variabili</param>
    /// <param name="varValue">array di valori delle variabili</param>
    public static void WriteLogIf(bool condition, LogLevel level, object[] varList, object[] varValue)
    {
      // Same as the array WriteLog, but only when condition is true; the non-short-circuit & gives
      // the same result as && for two bools.
      int i = 1;
      if ((IsLogInit & condition))
      {
        if ((varValue.Count() > 0) && ((varValue.Count() == varList.Count() + 1)))
        {
          foreach (var item in varList)
          {
            NLog.LogManager.Configuration.Variables[item.ToString()] = varValue[i].ToString();
            i++;
          }
          switch (level)
          {
            case LogLevel.Fatal:
              logger.Fatal(varValue[0].ToString());
              break;
            case LogLevel.Error:
              logger.Error(varValue[0].ToString());
              break;
            case LogLevel.Warn:
              logger.Warn(varValue[0].ToString());
              break;
            case LogLevel.Info:
              logger.Info(varValue[0].ToString());
              break;
            case LogLevel.Debug:
              logger.Debug(varValue[0].ToString());
              break;
          }
          foreach (var item in varList)
          {
            NLog.LogManager.Configuration.Variables.Remove(item.ToString());
          }
        }
      }
    }
    /// <summary>
    /// Scrive un messaggio di Log se il Logger è stato inizializzato
    /// </summary>
    /// <param name="level">livello del messaggio</param>
    /// <param name="messagge">messaggio</param>
    public static void WriteLog(LogLevel level, string message)
    {
      // Messages outside the level range set at initialisation are dropped by NLog, not here.
      if (IsLogInit)
      {
        switch (level)
        {
          case LogLevel.Fatal:
            logger.Fatal(message);
            break;
          case LogLevel.Error:
            logger.Error(message);
            break;
          case LogLevel.Warn:
            logger.Warn(message);
            break;
          case LogLevel.Info:
            logger.Info(message);
            break;
          case LogLevel.Debug:
            logger.Debug(message);
            break;
        }
      }
    }
    /// <summary>
    /// Scrive un messaggio di Log se il Logger è stato inizializzato e se è soddisfatta la condizione
    /// </summary>
    /// <param name="condition">condizione da soddiafare</param>
    /// <param name="level">livello del messaggio</param>
    /// <param name="messagge">messaggio</param>
    public static void WriteLogIf(bool condition, LogLevel level, string message)
    {
      // Both operands are plain bools, so evaluating both with & has no side effect.
      if ((IsLogInit) & (condition))
      {
        switch (level)
        {
          case LogLevel.Fatal:
            logger.Fatal(message);
            break;
          case LogLevel.Error:
            logger.Error(message);
            break;
          case LogLevel.Warn:
            logger.Warn(message);
            break;
          case LogLevel.Info:
            logger.Info(message);
            break;
          case LogLevel.Debug:
            logger.Debug(message);
            break;
        }
      }
    }
    /// <summary>
    /// Aggiunge una variabile di sistema nel configuratore di NLog.Logger
    /// </summary>
    /// <param name="name">nome della variabile</param>
    public static void AddStringVariable(string name)
    {
      if (IsLogInit)
      {
        // Creates the name with an empty value, or clears an existing one.
        NLog.LogManager.Configuration.Variables[name] = "";
      }
    }
    /// <summary>
    /// Rimuove una variabile di sistema
    /// </summary>
    /// <param name="name">nome della variabile</param>
    public static void RemoveVariable(string name)
    {
      if (IsLogInit)
      {
        // Does nothing when the name is not present.
        NLog.LogManager.Configuration.Variables.Remove(name);
      }
    }
    /// <summary>
    /// Rimuove tutte le variabili di sistema
    /// </summary>
    public static void ClearAllVariable()
    {
      if (IsLogInit)
      {
        // Also removes variables set by other callers.
        NLog.LogManager.Configuration.Variables.Clear();
      }
    }
    /// <summary>
    /// Imposta il valore di una variabile
    /// </summary>
    /// <param name="name">nome della variabile</param>
    /// <param name="value">valore da assegnare</param>
    public static void SetStringVariable(string name, string value)
    {
      if (IsLogInit)
      {
        NLog.LogManager.Configuration.Variables[name] = value;
      }
    }
    /// <summary>
    /// Ricollega il Logger agli schemi di log, dopo il Log.Init
    /// runtime, quando si fa il disable, poi enable
    /// </summary>
    public static int AttachToLogger()
    {
      // Re-fetches the NLog logger after logging has been turned off and on again at runtime.
      // Returns 0 on success, -1 when NLog throws, and -2 if LoggerInit never succeeded.
      LastError = "";

      if (IsLogInit)
      {
        try
        {
          logger = NLog.LogManager.GetCurrentClassLogger();
        }
        catch (Exception ex)
        {
          LastError = ex.Message;
          return -1;
        }
      }
      else
      {
        LastError = "Libreria di log non inizializzata";
        return -2;
      }

      return 0;
    }
    /// <summary>
    /// Returns the message from the last failed LoggerInit or AttachToLogger, or an empty string
    /// after a successful one.
    /// </summary>
    public static string GetLastErrorMsg()
    {
      return LastError;
    }
  }
}
