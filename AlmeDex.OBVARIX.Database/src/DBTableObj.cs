/*
 * Maps one database table to SQL and runs it over an ODBC or SQLite connection taken from
 * dbConnection. It generates CREATE TABLE, ALTER TABLE ADD and CREATE/DROP INDEX statements, and
 * performs Insert, Update, Delete and several Select variants. Columns are described either by the
 * Fields collection of FieldClass objects or, when TablePropertyInfo has entries, by reflected
 * properties whose attributes are read through AttribUtils and whose values live on TableRefObj;
 * the data methods branch on which of the two is present. Per-column modified and
 * excluded-from-select flags live in two dictionaries or in the FieldClass objects, and are reset
 * after each write or select. Schema statements are either returned in a list for immediate
 * execution or registered by release step in dbConnection.UpdateRelease.UpdRelSql, with PKlist
 * filled as a side effect of column generation. Failures surface as negative return codes, the
 * per-instance lastExeption text, the OnError event and an appended error file.
 */
using AlmeDex.OBVARIX.Logger;
using SOLROTIALogger = AlmeDex.OBVARIX.Logger.DPSLogger;
using AlmeDex.OBVARIX.Rijndael;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Data.Odbc;
using System.Data.SQLite;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

namespace AlmeDex.OBVARIX.Database
{

    public class DBTableObj : Component
    {
        /// <summary>
        /// Event data for OnError whose constructor has side effects: it traces the message and
        /// appends the SQL text plus the error through WriteSqlErrorFile, so every OnError raised
        /// anywhere in the class also leaves a record on disk. When no SQL is passed, the static
        /// lastSqlExecuted is used, which is the last statement any instance stored there, not
        /// necessarily one from the same object.
        /// </summary>
        public class OnErrorEventArgs : EventArgs
        {
            public string Message { get; }
            public OnErrorEventArgs(String error, string Sql = null)
            {
                Message = error;
                Trace.WriteLine("DPTableObj - OnError : " + Message);
                if (string.IsNullOrEmpty(Sql))
                    Sql = lastSqlExecuted;
                // The entry written is the SQL, a newline, then the error text after the ERRORE
                // label; the timestamp and version header are added inside WriteSqlErrorFile.
                WriteSqlErrorFile(Sql+Environment.NewLine+"ERRORE : "+ error);
            }
        }

        /// <summary>
        /// Event data for OnCommandComplete; constructing it only writes the message to the trace
        /// listeners, nothing goes to the error file.
        /// </summary>
        public class OnCommandCompleteEventArgs : EventArgs
        {
            public string Message { get; }
            public OnCommandCompleteEventArgs(String message)
            {
                Message = message;
                Trace.WriteLine("DPTableObj - OnComplete : " + Message);
            }
        }

        /// <summary>
        /// Carries a key column name, a key value and a list of loaded rows to handlers of
        /// CheckRecInTable; the properties are settable so a handler can change them before
        /// answering.
        /// </summary>
        public class CheckRecInTableEventArgs : EventArgs
        {
            public string KeyField { get; set; }
            public object KeyVal { get; set; }
            public List<DBTableObj> Cursor { get; set; }
            public CheckRecInTableEventArgs(string keyfield, object keyval, List<DBTableObj> cursor)
            {
                KeyField = keyfield;
                KeyVal = keyval;
                Cursor = cursor;
            }
        }

        /// <summary>
        /// Event data for OnAfterCreateSQLExecute; CreateTable fills Title with a text naming the
        /// table once a CREATE TABLE has been registered under a release step.
        /// </summary>
        public class OnAfterCreateSQLExecuteEventArgs : EventArgs
        {
            public string Title { get; set; }
            public OnAfterCreateSQLExecuteEventArgs(string title="")
            {
                Title = title;
            }
        }

        public delegate void OnErrorEventHandler(object sender, OnErrorEventArgs e);
        public delegate void OnCommandCompleteEventHandler(object sender, OnCommandCompleteEventArgs e);
        /// <summary>
        /// Unlike the other handlers this delegate returns a value; with several subscribers
        /// attached, a multicast invocation yields only the last handler's result.
        /// </summary>
        public delegate bool CheckRecInTableEventHandler(object sender, CheckRecInTableEventArgs e);
        public delegate void OnAfterCreateSQLExecuteEventHandler(object sender, OnAfterCreateSQLExecuteEventArgs e);

        #region implementazione proprietà pubbliche (oggetti di tipo DBTableObj)

        /// <summary>
        /// Column definitions used whenever TablePropertyInfo is null or empty; their order is also
        /// the column order of generated SELECT lists, which Select2 and SelectBySql2 rely on when
        /// they read reader columns by position.
        /// </summary>
        Collection<FieldClass> fields = new Collection<FieldClass>();
        /// <summary>
        /// Upper-case names of primary key columns, gathered as a side effect of GetSqlForField
        /// while a CREATE is built. The GetStmt methods create or clear it first, so GetSqlForField
        /// must only run after one of them has prepared it. On a SQLite connection auto-increment
        /// keys are not added.
        /// </summary>
        private List<string> PKlist;
        /// <summary>
        /// Text of the last failure for this instance, read by GetLastSqlError and appended to
        /// OnError messages; Select2, SelectBySql, SelectBySql2, ExecuteNoQuery and ExecuteQuery
        /// clear it on entry, so after them it describes only the latest call.
        /// </summary>
        private string lastExeption;
        /// <summary>
        /// Static, so one value is shared by every instance: the last statement, or its logged form
        /// with parameters filled in, recorded by CreateTable, Insert, Update or Select2, and used
        /// by OnErrorEventArgs when no SQL is supplied.
        /// </summary>
        private static string lastSqlExecuted;

        /// <summary>
        /// Modified flag per reflected property name, used in TablePropertyInfo mode to choose the
        /// columns Insert and Update write. Every key is created false by the TablePropertyInfo
        /// setter and reset to false by ClearSetNewValue after each write; a name missing from it
        /// makes the indexer throw KeyNotFoundException.
        /// </summary>
        public Dictionary<string, bool> ModifiedClassProperties;
        /// <summary>
        /// Per-property flag read by Select2 to leave a column out of the SELECT list; keyed by the
        /// C# property name (prop.Name) and reset to false after every select by
        /// ResetExcludedSelectedFields.
        /// </summary>
        public Dictionary<string, bool> ExcludedPropertiesFromSelect;
        private PropertyInfo[] tablePropertyInfo;
        private IContainer components;

        /// <summary>
        /// Starts as the current user's temp folder from Path.GetTempPath and can be replaced
        /// through CreateSqlLogPath or SetCreateSqlLogPath.
        /// </summary>
        string createSqlLogPath = Path.GetTempPath();

        /// <summary>
        /// Index definitions turned into DROP and CREATE INDEX statements by CreateIndexSql, each
        /// placed under its own UpdStep.
        /// </summary>
        Collection<CTableIndex> tableIndexs = new Collection<CTableIndex>();

        /// <summary>
        /// Appends one entry to FEPsql.err in AlmeDexOBVARIX\SOLROTIALogger under the common
        /// application data folder. If opening fails with exactly IOException it moves on to the
        /// next name, FEPsql1.err, then FEPsql2.err and so on, until one opens. It is static so
        /// OnErrorEventArgs can call it without an instance.
        /// </summary>
        private static void WriteSqlErrorFile(String msg)
        {
            // The folder is created on first use; CreateDirectory also builds any missing parent
            // folders.
            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\SOLROTIALogger"))
            {
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\SOLROTIALogger");
            }
            StreamWriter sw = null;
            int ifile = -1;
            string filename="";
            // The loop ends only when a writer opens or a non-IOException makes the method return,
            // so a run of IOException failures walks through successive numbered names.
            do
            {
                try {
                    ifile++;
                    // Attempt 0 uses the plain FEPsql.err; later attempts put the counter before
                    // the extension, e.g. the third attempt opens FEPsql2.err.
                    filename = ifile > 0 ? Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + String.Format(@"\AlmeDexOBVARIX\SOLROTIALogger\FEPsql{0}.err", ifile) : Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlmeDexOBVARIX\SOLROTIALogger\FEPsql.err";
                    // StreamWriter with append true keeps earlier entries and creates the file
                    // when it is absent.
                    sw = new StreamWriter(filename, true);
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Scrittura file " + filename);
                } catch (Exception ex)
                {
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Impossibile creare file "+filename+" : " + ex.Message);
                    // another name helps only while the file is in use; a missing or read-only folder ends the write
                    if (ex.GetType() != typeof(IOException)) return;
                }
            } while (sw == null);
            // Each entry starts with a millisecond timestamp and the file version of the executing
            // assembly, then the message; the writer is flushed and closed so the file is released
            // before the next call.
            FileVersionInfo myFileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
            sw.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] Versione IxneVan : " + myFileVersionInfo.FileVersion);
            sw.WriteLine("Esecuzione sql : " + msg);
            sw.Flush();
            sw.Close();
            sw.Dispose();
            sw = null;
        }

        /// <summary>
        /// Connection used by every SQL-building and executing method; none of them checks it for
        /// null, and its DBMS text, ConnectionType, cached schema table and ConnectionObj decide
        /// the dialect and driver used.
        /// </summary>
        [Category("AlmeDex"),
        Description("Get or set the connection associated with the table"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue((string)null)]
        public DBConnection dbConnection { get; set; }

        [Category("AlmeDex"),
        Description("Get or set the table property info definition"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue((string)null)]
        public PropertyInfo[] TablePropertyInfo
        {
            get { return tablePropertyInfo; }
            // Assigning the property list rebuilds both flag dictionaries with one false entry per
            // property name, discarding earlier modified or excluded flags. Two properties with
            // the same name make Dictionary.Add throw ArgumentException, and assigning null throws
            // when the loop runs; the dictionaries must already exist, which both constructors
            // ensure.
            set
            {
                ModifiedClassProperties.Clear();
                ExcludedPropertiesFromSelect.Clear();
                tablePropertyInfo = value;
                foreach (PropertyInfo prop in tablePropertyInfo)
                {
                    ModifiedClassProperties.Add(prop.Name, false);
                    ExcludedPropertiesFromSelect.Add(prop.Name, false);
                }
            }
        }

        [Category("AlmeDex"),
        Description("Get or set the table name"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue("")]
        public string TableName { get; set; }

        /// <summary>
        /// Object whose property values are read and written through the PropertyInfo entries of
        /// TablePropertyInfo, by GetValue, Insert, Update and the first row of Select2 and
        /// SelectBySql2.
        /// </summary>
        [Category("AlmeDex"),
        Description("Get or set the table child object"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue("")]
        public DBTableObj TableRefObj { get; set; }

        /// <summary>
        /// Release step under which GetStmtCreateUpdate registers the CREATE TABLE; a create is
        /// produced only when the expected version passed in is not above it, and after registering
        /// it the step is advanced by 2.
        /// </summary>
        [Category("AlmeDex"),
        Description("Get or set the table update/create step number"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue("")]
        public int TableUpdStep { get; set; }

        [Category("AlmeDex"),
        Description("Get or set the table description"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue("")]
        public string TableDescription { get; set; }

        /// <summary>
        /// Field list used when TablePropertyInfo is empty; the designer serializes its content
        /// rather than the reference.
        /// </summary>
        [Category("AlmeDex"),
        Description("Get or set the table's list fields"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        EditorBrowsable(EditorBrowsableState.Always)]
        public Collection<FieldClass> Fields
        {
            get { return fields; }
            set { fields = value; }
        }

        [Category("AlmeDex"),
        Description("Get or set the connection associated with the table"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always)]
        public string CreateSqlLogPath
        {
            get { return createSqlLogPath; }
            set { createSqlLogPath = value; }
        }

        public void SetCreateSqlLogPath(string path)
        {
            CreateSqlLogPath = path;
        }

        [Category("AlmeDex"),
        Description("Get or set the table's index list"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        EditorBrowsable(EditorBrowsableState.Always)]
        public Collection<CTableIndex> TableIndexs
        {
            get { return tableIndexs; }
            set { tableIndexs = value; }
        }

        [Category("AlmeDex"),
        Description("Get or set the database release number"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue(0)]
        public int DBRelease { get; set; }

        [Category("AlmeDex"),
        Description("Get or set a further search field"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        EditorBrowsable(EditorBrowsableState.Always),
        DefaultValue("")]
        public string FurtherSearchField { get; set; }

        #endregion implementazione proprietà pubbliche (oggetti di tipo DBTableObj)
    

        #region Metodi pubbliche della classe DBTableObj

        /// <summary>
        ///  Costruttore di default della classe
        /// </summary>
        public DBTableObj()

        {
            // Creates the component container, attaches the logger and creates the two flag
            // dictionaries empty; they must exist before TablePropertyInfo is assigned because its
            // setter clears and fills them.
            InitializeComponent();
            SOLROTIALogger.AttachToLogger();
            ModifiedClassProperties = new Dictionary<string, bool>();
            ExcludedPropertiesFromSelect = new Dictionary<string, bool>();
        }

        /// <summary>
        /// Costruttore sovrascritto del DIComponent
        /// </summary>
        /// <param name="container">Classe iComponent da ereditare</param>
        public DBTableObj(IContainer container)
        {
            // Same set-up as the default constructor, after registering the instance in the given
            // container so it is disposed with it; a null container throws at the Add call.
            container.Add(this);
            InitializeComponent();
            SOLROTIALogger.AttachToLogger();
            ModifiedClassProperties = new Dictionary<string, bool>();
            ExcludedPropertiesFromSelect = new Dictionary<string, bool>();
        }

        /// <summary>
        /// Ritorna l'ultimo errore avvenuto
        /// </summary>
        /// <returns>Stringa dell'ultimo errore</returns>
        public string GetLastSqlError()
        {
            // Returns lastExeption as it stands: null before any failure, or an empty string after
            // a call that cleared it and then succeeded.
            return lastExeption;
        }

        /// <summary>
        /// Imposta un valore ad un campo della classe
        /// </summary>
        /// <param name="fieldName">Nome del campo</param>
        /// <param name="value">Valore del campo</param>
        /// <returns>Restituisce 0 se tutto ok</returns>
        public int SetFieldValue(string fieldName, Object value)
        {
            // Looks up the field by comparing upper-cased names, so case is ignored, and stores
            // the value in the first match. Returns -1 with no fields, -2 for a null or empty
            // name, -3 when no field matches and 0 after storing; only the Fields collection is
            // searched, never TablePropertyInfo.
            if (Fields.Count <= 0)
                return -1;
            if (String.IsNullOrEmpty(fieldName))
                return -2;
            for (int i = 0; i < Fields.Count; i++)
            {
                if (Fields[i].Name.ToUpper().Equals(fieldName.ToUpper()))
                {
                    // The second SetValue argument is false here; the Select methods pass the
                    // field's IsCrypted flag in the same place when loading values read from the
                    // database.
                    Fields[i].SetValue(value, false);
                    return 0;
                }
            }
            return -3;
        }

        /// <summary>
        /// Reset flags campi impostati
        /// </summary>
        private int ClearSetNewValue()
        {
            // Clears the modified flags after a write so the next Insert or Update starts from
            // nothing. A non-empty dictionary means TablePropertyInfo mode and only its flags are
            // cleared; otherwise each FieldClass IsSetNewValue is cleared, and -1 is returned only
            // when there are no fields.
            if ((ModifiedClassProperties != null) && (ModifiedClassProperties.Count > 0))
            {
                // Keys are copied into a list first so the loop assigns values without enumerating
                // the dictionary it is changing.
                List<String> mykeys = new List<string>(ModifiedClassProperties.Keys);
                foreach (string key in mykeys)
                {
                    ModifiedClassProperties[key] = false;
                }
            }
            else
            {
                if (Fields.Count <= 0)
                    return -1;
                for (int i = 0; i < Fields.Count; i++)
                {
                    Fields[i].IsSetNewValue = false;
                }
            }
            return 0;
        }

        public void SetDBRelease(int dbrel = 0)
        {
            DBRelease = dbrel;
        }

        /// <summary>
        /// Ritorna il valore di un campo
        /// </summary>
        /// <param name="fieldName">Nome del campo</param>
        /// <returns>Valore ritornato (se tutto ok)</returns>
        public Object GetFieldValue(string fieldName, bool IsInternalReq = false)
        {
            // Finds the field ignoring case and returns its value, replacing DBNull with the
            // field's GetValueDefault. Null is returned for no fields, an empty name or an unknown
            // name, so those cases cannot be told apart from a field whose value is null.
            Object retval = null;
            if (Fields.Count <= 0)
                return null;
            if (String.IsNullOrEmpty(fieldName))
                return null;
            for (int i = 0; i < Fields.Count; i++)
            {
                if (Fields[i].Name.ToUpper().Equals(fieldName.ToUpper()))
                {
                    // IsInternalReq goes straight to FieldClass.GetValue; the reflected GetValue
                    // in this class uses the same flag to hand crypted text back as stored instead
                    // of decrypted.
                    retval = Fields[i].GetValue(IsInternalReq);
                    if (retval==DBNull.Value)
                        return Fields[i].GetValueDefault();
                    else
                        return retval;
                }
            }
            return null;
        }

        /// <summary>
        /// Imposta i dati binari del cmapo blob letti da un file
        /// </summary>
        /// <param name="fieldName">Nome del campo</param>
        /// <param name="filename">Nome del file di input</param>
        /// <returns>0 se tutto OK, altrimenti (int) negativo.</returns>
        public int SetBlobFromFile(string fieldName, String filename)
        {
            // Loads a whole file into the named field as a byte array. Checks run in order: no
            // fields -1, empty name -2, file not found -3, then -4 when no field matches; because
            // the file is checked first, a missing file on an unknown field still gives -3.
            if (Fields.Count <= 0)
                return -1;
            if (String.IsNullOrEmpty(fieldName))
                return -2;
            if (!File.Exists(filename))
                return -3;
            for (int i = 0; i < Fields.Count; i++)
            {
                if (Fields[i].Name.ToUpper().Equals(fieldName.ToUpper()))
                {
                    FileStream fs = null;
                    // The file is opened read-only and read in one ReadBytes call sized from its
                    // length cast to Int32; reader and stream are closed before the value is
                    // stored.
                    fs = new FileStream(filename, FileMode.Open, FileAccess.Read);
                    BinaryReader binaryReader = new BinaryReader(fs);
                    byte[] bytes = binaryReader.ReadBytes((Int32)fs.Length);

                    binaryReader.Close();
                    binaryReader.Dispose();
                    binaryReader = null;
                    fs.Close();
                    fs.Dispose();
                    fs = null;

                    Fields[i].SetValue(bytes, false);
                    return 0;
                }
            }
            return -4;
        }

        /// <summary>
        /// Decodifica il contenuto esadecimale di un campo blob letto dal db
        /// </summary>
        /// <param name="blobval">Dati binari del campo blob</param>
        /// <param name="mustRetBytes">Se true ritorna i byte decodificati, altrimenti la stringa</param>
        /// <returns>Byte o stringa decodificati, stringa vuota se blobval è null.</returns>
        public Object DecodeBlobFromDB(byte[] blobval, bool mustRetBytes=false)
        {
            // Treats the blob as UTF-8 text made of hexadecimal digit pairs and turns each pair
            // into one byte. Example: the bytes of the text 414243 become 0x41 0x42 0x43, returned
            // as those three bytes when mustRetBytes is true or as the UTF-8 string ABC otherwise.
            // A null blob gives an empty string even when bytes were asked for.
            if (blobval == null)
                return "";
            string retstr = System.Text.Encoding.UTF8.GetString(blobval);
            // Integer division drops an odd trailing digit: seven characters give three bytes.
            byte[] retbytes = new byte[retstr.Length / 2];
            // The loop also stops at the first pair whose first character is the zero character,
            // leaving the remaining bytes at zero; a pair that is not hexadecimal makes
            // Convert.ToByte throw FormatException, which is not caught here.
            for (int index = 0; (index < retbytes.Length)&&(retstr[index*2]!=0); index++)
            {
                retbytes[index] = Convert.ToByte(retstr.Substring(index*2, 2), 16);
            }
            if (mustRetBytes)
                return retbytes;
            return System.Text.Encoding.UTF8.GetString(retbytes);
        }

        /// <summary>
        /// Imposta il nome descrittivo di un campo
        /// </summary>
        /// <param name="fieldName">Nome del campo</param>
        /// <param name="displayName">Nome del campo descrittivo</param>
        /// <returns>0 se tutto OK, altrimenti (int) negativo.</returns>
        public int SetDisplayName(string fieldName, string displayName)
        {
            // Stores the caption that ValidateDataTable reports in place of the column name; codes
            // match SetFieldValue: -1 no fields, -2 empty name, -3 unknown name, 0 done.
            if (Fields.Count <= 0)
                return -1;
            if (String.IsNullOrEmpty(fieldName))
                return -2;
            for (int i = 0; i < Fields.Count; i++)
            {
                if (Fields[i].Name.ToUpper().Equals(fieldName.ToUpper()))
                {
                    Fields[i].DisplayName = displayName;
                    return 0;
                }
            }
            return -3;
        }

        /// <summary>
        /// Metodo per cancellare tutti i campi impostati
        /// </summary>
        /// <returns>0 se tutto OK, altrimenti (int) negativo.</returns>
        public int ClearAllFieldsValue()
        {
            // Empties every field in the Fields collection: blob fields receive a one-byte array
            // holding zero, all others null, and IsSetNewValue is cleared so a later Insert or
            // Update does not write the emptied values. Returns -1 when there are no fields;
            // reflected properties are not touched.
            if (Fields.Count <= 0)
                return -1;
            for (int i = 0; i < Fields.Count; i++)
            {
                if (Fields[i].FieldType.ToString().ToLower().Equals("blob"))
                    Fields[i].SetValue(new byte[1] { 0x00 }, false);
                else Fields[i].SetValue(null, false);
                Fields[i].IsSetNewValue = false;
            }
            return 0;
        }

        /// <summary>
        /// Clears every select exclusion so each one applies to a single query; the Select methods
        /// call it on their exit paths. The dictionary is used when it has entries, otherwise each
        /// FieldClass flag is cleared.
        /// </summary>
        public void ResetExcludedSelectedFields()
        {
            if ((ExcludedPropertiesFromSelect != null) && (ExcludedPropertiesFromSelect.Count > 0))
            {
                List<String> mykeys = new List<string>(ExcludedPropertiesFromSelect.Keys);
                foreach (string key in mykeys)
                {
                    ExcludedPropertiesFromSelect[key] = false;
                }
            }
            else
            {
                for (int i = 0; i < Fields.Count; i++)
                {
                    Fields[i].ExcludedFromSelect = false;
                }
            }
        }

        /// <summary>
        /// Builds a table-qualified column list from the non-excluded fields. Example: TableName
        /// users with fields id and name gives "USERS.ID, USERS.NAME " because the final comma is
        /// cut and a space added. With no fields it returns "* "; when every field is excluded the
        /// list is empty and the Substring call throws ArgumentOutOfRangeException.
        /// </summary>
        public string AllSelectFieldList()
        {
            string strsel = "";
            if (Fields.Count <= 0)
                return "* ";
            for (int i = 0; i < Fields.Count; i++)
            {
                if (!Fields[i].ExcludedFromSelect)
                    strsel += TableName.ToUpper().Trim() + "." + Fields[i].Name.ToUpper().Trim() + ", ";
            }
            strsel = strsel.Substring(0, strsel.Length - 2)+" ";
            return strsel;
        }

        /// <summary>
        /// Imposta l'esclusione di un campo dalla Select
        /// </summary>
        /// <param name="fieldName">Nome del campo</param>
        /// <param name="excluded">Valore boleano</param>
        /// <returns>0 se tutto OK, altrimenti (int) negativo</returns>
        public int SetSelectExcludedFields(string fieldName, bool excluded = true)
        {
            // Marks a column as excluded from the next select, or includes it again with excluded
            // false. In TablePropertyInfo mode the dictionary key must equal the C# property name
            // exactly, since the lookup is case-sensitive, and an unknown name changes nothing. In
            // Fields mode case is ignored and the codes are -1 no fields, -2 empty name, 0 set, -3
            // not found.
            if ((ExcludedPropertiesFromSelect != null) && (ExcludedPropertiesFromSelect.Count > 0))
            {
                if (ExcludedPropertiesFromSelect.ContainsKey(fieldName))
                {
                    ExcludedPropertiesFromSelect[fieldName] = excluded;
                }
            }
            else
            {
                if (Fields.Count <= 0)
                    return -1;
                if (String.IsNullOrEmpty(fieldName))
                    return -2;
                for (int i = 0; i < Fields.Count; i++)
                {
                    if (Fields[i].Name.ToUpper().Equals(fieldName.ToUpper()))
                    {
                        Fields[i].ExcludedFromSelect = excluded;
                        return 0;
                    }
                }
            }
            return -3;
        }

        #endregion Metodi pubbliche della classe DPTableObj

        #region Metodi pubblici riservati della classe (utilizzati ad esempio da CCursor

        /// <summary>
        /// Resolves a SqlDataTypes value to a DBMS type name. A mapping in
        /// dbConnection.SQLFieldType, keyed by the enum's integer value as text, wins and is
        /// upper-cased; otherwise, when the DBMS text contains the fragment tested below, a fixed
        /// table is used, and in every other case the caller's default comes back, e.g. SQL_FLOAT
        /// with default FLOAT gives FLOAT when nothing is mapped.
        /// </summary>
        private string GetSqlDataType(SqlDataTypes datatype, string defaultvalue="")
        {
            if (dbConnection.SQLFieldType.ContainsKey(((int)datatype).ToString()))
                return dbConnection.SQLFieldType[((int)datatype).ToString()].ToUpper();
            if (dbConnection.DBMS.ToLower().Contains("sqltite"))
            {
                if (datatype == SqlDataTypes.SQL_VARCHAR)
                    return "VARCHAR";
                if (datatype == SqlDataTypes.SQL_FLOAT)
                    return "FLOAT";
                if (datatype == SqlDataTypes.SQL_CHAR)
                    return "CHAR";
                if (datatype == SqlDataTypes.SQL_INTEGER)
                    return "INTEGER";
                if (datatype == SqlDataTypes.SQL_LONGVARCHAR)
                    return "TEXT";
                if (datatype == SqlDataTypes.SQL_LONGVARBINARY)
                    return "BLOB";
                if (datatype == SqlDataTypes.SQL_TYPE_TIMESTAMP)
                    return "DATETIME";
                return defaultvalue;
            }
            return defaultvalue;
        }

        /// <summary>
        /// Returns the type clause for an auto-increment integer column, chosen by substrings of
        /// the DBMS text in the order tested. The form used unless both flags are true ends with a
        /// comma and space in every branch but the PostgreSQL one, ready for the next CREATE TABLE
        /// column; the SQLite form ignores both flags. An unmatched DBMS yields an empty string,
        /// and any exception, such as a null DBMS text, is logged and also yields empty.
        /// </summary>
        private string GetIncAutoInc(bool isAlterTable = false, bool isPrimaryKey = false)
        {
            string retValue = "";
            try
            {
                if (dbConnection.DBMS.ToLower().Contains("sql server") || dbConnection.DBMS.ToLower().Contains("sqlserver") || dbConnection.DBMS.ToLower().Contains("microsoft"))
                    retValue = (isAlterTable) && (isPrimaryKey) ? " INT NOT NULL IDENTITY (1,1) PRIMARY KEY " : " INT NOT NULL IDENTITY (1,1), ";
                else if (dbConnection.DBMS.ToLower().Contains("db2"))
                    retValue = (isAlterTable) && (isPrimaryKey)? " INT NOT NULL GENERATED ALWAYS AS IDENTITY (START WITH 1, INCREMENT BY 1) PRIMARY KEY " : " INT NOT NULL GENERATED ALWAYS AS IDENTITY (START WITH 1, INCREMENT BY 1), ";
                else if (dbConnection.DBMS.ToLower().Contains("mysql") || dbConnection.DBMS.ToLower().Contains("my sql") || dbConnection.DBMS.ToLower().Contains("mariadb"))
                    retValue = (isAlterTable) && (isPrimaryKey) ? " INT NOT NULL AUTO_INCREMENT PRIMARY KEY " : " INT NOT NULL AUTO_INCREMENT, ";
                else if (dbConnection.DBMS.ToLower().Contains("postgresql"))
                    retValue = (isAlterTable) && (isPrimaryKey) ? " SERIAL PRIMARY KEY, " : "SERIAL ";
                else if (dbConnection.DBMS.ToLower().Contains("oracle"))
                    retValue = (isAlterTable) && (isPrimaryKey) ? " NUMBER NOT NULL AUTO_INCREMENT PRIMARY KEY " : " NUMBER NOT NULL, ";
                else if (dbConnection.DBMS.ToLower().Contains("sqlite"))
                    retValue = " INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL, ";
            } catch (Exception ex)
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "GetIncAutoInc error : " + ex.Message);
            }
            return retValue;
        }

        /// <summary>
        /// Builds one column definition from a reflected property's attributes: upper-cased Name, a
        /// space, then a type from the FieldType switch. In create mode the text ends with a comma
        /// and space and a primary key adds NOT NULL PRIMARY KEY; alter mode has no trailing comma.
        /// Example: Name code, FieldType String, StringSize 10, IsVarChar, not a key, create mode,
        /// no type mapping gives "CODE VARCHAR(10), ". A missing Name or FieldType attribute
        /// returns an empty string.
        /// </summary>
        private string GetSqlForField(PropertyInfo prop, bool isAlterTable = false)
        {
            Object objres = null;
            Object fieldtype = null;
            Object stringsize = null;
            string retString = "";
            string sqltype = "";
            objres = AttribUtils.GetAttributeValue(prop, "Name");
            if (objres == null)
                return "";
            retString = retString + objres.ToString().Trim().ToUpper() + " ";
            // Gestione key table per init primary key
            if (dbConnection.ConnectionType == DBConnType.SQLite)
            {
                // Keys are collected for the table-level PRIMARY KEY clause only when creating; on
                // a SQLite connection auto-increment keys are skipped.
                if ((!AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable))) && (!isAlterTable) && AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)))
                    PKlist.Add(objres.ToString().Trim().ToUpper());
            }
            else if ((!isAlterTable) && AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)))
                PKlist.Add(objres.ToString().Trim().ToUpper());
            objres = AttribUtils.GetAttributeValue(prop, "FieldType");
            stringsize = AttribUtils.GetAttributeValue(prop, "StringSize");
            if (objres == null)
                return "";
            // The boxed enum's ToString gives the member name, lower-cased for the switch; a
            // member not listed below adds nothing after the name and its trailing space.
            objres = (FieldTypeEnum)objres;
            switch (objres.ToString().Trim().ToLower())
            {
                case "float":
                case "double":
                    if (isAlterTable)
                        retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT"));
                    else retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT")+" NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT")+", ");
                    break;
                case "integer":
                    // Auto-increment integers take their whole type clause, including any NOT NULL
                    // or key text, from GetIncAutoInc; both flags are passed so it can pick the
                    // alter form.
                    if (AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable)))
                        retString += GetIncAutoInc(isAlterTable, AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)));
                    else if (isAlterTable)
                        retString = retString + ((isAlterTable) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)))  ? GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER"));
                    else retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER") + ", ");
                    break;
                case "string":
                    // Without a StringSize attribute the size prints as 0, e.g. CHAR(0).
                    if (stringsize == null)
                        stringsize = 0;
                    if (AttribUtils.CheckAttributeIsSet(prop, typeof(IsVarChar)))
                        sqltype = GetSqlDataType(SqlDataTypes.SQL_VARCHAR, "VARCHAR");
                    else
                        sqltype = GetSqlDataType(SqlDataTypes.SQL_CHAR, "CHAR");
                    if (isAlterTable)
                        retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? sqltype.ToUpper()  + "(" + stringsize.ToString().Trim() + ") NOT NULL PRIMARY KEY" : sqltype.ToUpper() + "(" + stringsize.ToString().Trim() + ")");
                    else retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? sqltype.ToUpper() + "(" + stringsize.ToString().Trim() + ") NOT NULL PRIMARY KEY, " : sqltype.ToUpper() + "(" + stringsize.ToString().Trim() + "), ");
                    break;
                case "text":
                    if (isAlterTable)
                        retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT"));
                    else retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT") + ", ");
                    break;
                case "blob":
                    // DB2 gets an explicit length when StringSize is positive, e.g. BLOB(1024),
                    // and plain BLOB otherwise; every other DBMS gets the SQL_LONGVARBINARY
                    // mapping or BLOB. The first else binds to the inner alter test, so the
                    // following else if belongs to the DB2 check.
                    if (dbConnection.DBMS.ToLower().Contains("db2"))
                        if (isAlterTable)
                            retString = retString + (Convert.ToInt32(stringsize) > 0 ? GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB,"BLOB") + "(" + stringsize.ToString().Trim() + ")" : GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB"));
                        else retString = retString + (Convert.ToInt32(stringsize) > 0 ? GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB") + "(" + stringsize.ToString().Trim() + "), " : GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB") + ", ");
                    else if (isAlterTable)
                        retString = retString + GetSqlDataType(SqlDataTypes.SQL_LONGVARBINARY, "BLOB");
                    else retString = retString + GetSqlDataType(SqlDataTypes.SQL_LONGVARBINARY, "BLOB") + ", ";
                    break;
                case "datetime":
                    // MySQL and MariaDB get DATETIME with six fractional digits, e.g. "STAMP
                    // DATETIME(6), "; any other DBMS text gets the SQL_TYPE_TIMESTAMP mapping or
                    // TIMESTAMP.
                    if (dbConnection.DBMS.ToLower().Contains("mysql") || dbConnection.DBMS.ToLower().Contains("mariadb"))
                    {
                        if (isAlterTable)
                            retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6) NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6)");
                        else
                            retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6) NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6), ");
                    } else if (isAlterTable)
                        retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP"));
                    else retString = retString + (AttribUtils.CheckAttributeIsSet(prop, typeof(IsPrimaryKey)) ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP") + ", ");
                    break;
            }
            return retString;
        }

        /// <summary>
        /// Same column rules as the PropertyInfo overload, read from Fields[i]: the name is
        /// upper-cased but not trimmed and StringSize is printed directly. Example: an integer
        /// primary key ID, not auto-increment, in create mode with no type mapping gives "ID
        /// INTEGER NOT NULL PRIMARY KEY, " and adds ID to PKlist.
        /// </summary>
        private string GetSqlForField(int i, bool isAlterTable = false)
        {
            string sqltype = "";
            string retString = "";
            retString = retString + Fields[i].Name.ToUpper() + " ";
            // Gestione key table per init primary key
            if (dbConnection.ConnectionType == DBConnType.SQLite)
            {
                if ((!Fields[i].IsAutoIncrementable) && (!isAlterTable) && Fields[i].IsPrimaryKey)
                    PKlist.Add(Fields[i].Name.ToUpper());
            }
            else if ((!isAlterTable) && Fields[i].IsPrimaryKey)
                PKlist.Add(Fields[i].Name.ToUpper());
            switch (Fields[i].FieldType.ToString().ToLower())
            {
                case "float":
                case "double":
                    if (isAlterTable)
                        retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT"));
                    else retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_FLOAT, "FLOAT") + ", ");
                    break;
                case "integer":
                    if (Fields[i].IsAutoIncrementable)
                        retString += GetIncAutoInc(isAlterTable, Fields[i].IsPrimaryKey);
                    else if (isAlterTable)
                        retString = retString + ((isAlterTable) && (Fields[i].IsPrimaryKey) ? GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER"));
                    else retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_INTEGER, "INTEGER") + ", ");
                    break;
                case "string":
                    if (Fields[i].IsVarChar)
                        sqltype = GetSqlDataType(SqlDataTypes.SQL_VARCHAR, "VARCHAR");
                    else
                        sqltype = GetSqlDataType(SqlDataTypes.SQL_CHAR, "CHAR");
                    if (isAlterTable)
                        retString = retString + (Fields[i].IsPrimaryKey ? sqltype.ToUpper() + "(" + Fields[i].StringSize.ToString() + ") NOT NULL PRIMARY KEY" : sqltype.ToUpper() + "(" + Fields[i].StringSize.ToString() + ")");
                    else retString = retString + (Fields[i].IsPrimaryKey ? sqltype.ToUpper() + "(" + Fields[i].StringSize.ToString() + ") NOT NULL PRIMARY KEY, " : sqltype.ToUpper() + "(" + Fields[i].StringSize.ToString() + "), ");
                    break;
                case "text":
                    if (isAlterTable)
                        retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT"));
                    else retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_LONGVARCHAR, "TEXT") + ", ");
                    break;
                case "blob":
                    if (dbConnection.DBMS.ToLower().Contains("db2"))
                        if (isAlterTable)
                            retString = retString + ((Fields[i].StringSize) > 0 ? GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB") + "(" + Fields[i].StringSize.ToString() + ")" : GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB"));
                        else retString = retString + ((Fields[i].StringSize) > 0 ? GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB") + "(" + Fields[i].StringSize.ToString() + "), " : GetSqlDataType(SqlDataTypes.SQL_DB2_BLOB, "BLOB") + ", ");
                    else if (isAlterTable)
                        retString = retString + GetSqlDataType(SqlDataTypes.SQL_LONGVARBINARY, "BLOB");
                    else retString = retString + GetSqlDataType(SqlDataTypes.SQL_LONGVARBINARY, "BLOB") + ", ";
                    break;
                case "datetime":
                    if (dbConnection.DBMS.ToLower().Contains("mysql") || dbConnection.DBMS.ToLower().Contains("mariadb"))
                    {
                        if (isAlterTable)
                            retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6) NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6)");
                        else
                            retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6) NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "DATETIME") + "(6), ");
                    }
                    else if (isAlterTable)
                        retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP") + " NOT NULL PRIMARY KEY" : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP"));
                    else retString = retString + (Fields[i].IsPrimaryKey ? GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP") + " NOT NULL PRIMARY KEY, " : GetSqlDataType(SqlDataTypes.SQL_TYPE_TIMESTAMP, "TIMESTAMP") + ", ");
                    break;
            }
            return retString;
        }

        /// <summary>
        /// Metodo per validare i campi impostati nella classe prima di effettuare Insert o Update
        /// </summary>
        /// <param name="notvalidfields">Ritorna i campi mancanti o non validi separati da virgola</param>
        /// <returns>0 se tutto OK, altrimenti (int) negativo.</returns>
        public int ValidateDataTable(ref string notvalidfields)
        {
            // Checks only fields that are required and not auto-increment: string and text must be
            // non-empty, blob must give a non-null GetValueBlobToStr, integer and float values
            // must convert. Names of failing fields, or their DisplayName when set, are joined
            // with commas into notvalidfields and -1 returned; 0 means all passed. Example:
            // required Name and Email both empty give "Name, Email". Reflected properties are not
            // checked.
            notvalidfields = "";
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - ValidateDataTable - Inizio funzione");
            Trace.Indent();
            for (int i = 0; i < Fields.Count; i++)
            {
                if (!Fields[i].IsAutoIncrementable && Fields[i].IsRequiredField)
                {
                    // Convert.ToString turns null into an empty string, so a null value counts as
                    // missing.
                    if (((Fields[i].FieldType == FieldTypeEnum.String) || (Fields[i].FieldType == FieldTypeEnum.Text)) && (string.IsNullOrEmpty(Convert.ToString(Fields[i].GetValue(false)))))
                        notvalidfields += (string.IsNullOrEmpty(Fields[i].DisplayName) ? Fields[i].Name + ", " : Fields[i].DisplayName + ", ");
                    if ((Fields[i].FieldType == FieldTypeEnum.Blob) && (Fields[i].GetValueBlobToStr() == null))
                        notvalidfields += (string.IsNullOrEmpty(Fields[i].DisplayName) ? Fields[i].Name + ", " : Fields[i].DisplayName + ", ");
                    if (Fields[i].FieldType == FieldTypeEnum.Integer)
                    {
                        try
                        {
                            // Only a conversion failure counts: Convert.ToInt32 returns 0 for
                            // null, so a null integer passes, while text such as abc throws
                            // FormatException and is reported.
                            int x = Convert.ToInt32(Fields[i].GetValue(false));
                        }
                        catch (Exception)
                        {
                            notvalidfields += (string.IsNullOrEmpty(Fields[i].DisplayName) ? Fields[i].Name + ", " : Fields[i].DisplayName + ", ");
                        }
                    }
                    if ((Fields[i].FieldType == FieldTypeEnum.Float) || (Fields[i].FieldType == FieldTypeEnum.Double))
                    {
                        try
                        {
                            double x = Convert.ToDouble(Fields[i].GetValue(false));
                        }
                        catch (Exception)
                        {
                            notvalidfields += (string.IsNullOrEmpty(Fields[i].DisplayName) ? Fields[i].Name + ", " : Fields[i].DisplayName + ", ");
                        }
                    }
                }
            }
            // The two characters removed are the comma and space after the last name.
            if (string.IsNullOrEmpty(notvalidfields))
                return 0;
            else
                notvalidfields = notvalidfields.Substring(0, notvalidfields.Length - 2);
            return -1;
        }

        /// <summary>
        /// Produces schema statements for the Fields collection into SqlList for immediate
        /// execution by CreateTable. A table found in dbConnection.dbSchema gets one ALTER TABLE
        /// ADD per field missing from the live columns and sqltype 0; otherwise a single CREATE
        /// TABLE, plus a sequence and trigger on Oracle when there is a key, and sqltype 1.
        /// forcecreatescript keeps what SqlList already holds, takes the create path even for an
        /// existing table and ends it with a semicolon. Returns SqlList.Count, or -1 for an empty
        /// TableName.
        /// </summary>
        public int GetStmtCreateUpdateNoStep(ref List<string> SqlList, ref int sqltype, bool forcecreatescript = false)
        {
            if (!forcecreatescript)
                SqlList.Clear();
            // PKlist is emptied before GetSqlForField refills it, so keys from an earlier call do
            // not reach this statement.
            if (PKlist == null)
                PKlist = new List<string>();
            else PKlist.Clear();
            // Without a table name OnError is raised, which also writes the error file, and -1
            // returned before any schema lookup.
            if (string.IsNullOrEmpty(TableName))
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Nome della tabella " + TableName + " non indicato o non valido.");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : Nome della tabella " + TableName + " non indicato o non valido.");
                OnErrorEvent(new OnErrorEventArgs("Nome della tabella non indicato o non valido."));
                return -1;
            }
            bool IsAlterTable = false;
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "IsAlterTable = " + IsAlterTable.ToString());
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - IsAlterTable = " + IsAlterTable.ToString());
            // Existence is tested against the cached schema table. On Oracle the row must also
            // belong to the connecting user, matched as written or upper-cased, so tables of the
            // same name owned by other users are not counted; elsewhere only the upper-cased name
            // is matched.
            if (dbConnection.DBMS.ToLower().Contains("oracle"))
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "DBType = ORACLE ");
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select WHERE = TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - DBType = ORACLE ");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - WHERE = TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')");
                if ((dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')").Count() > 0) && (!forcecreatescript))
                    IsAlterTable = true;
            }
            else
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "DBType = NO ORACLE ");
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select WHERE TABLE_NAME = '" + TableName.ToUpper() + "'");
                if ((dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "'").Count() > 0) && (!forcecreatescript))
                    IsAlterTable = true;
            }
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "IsAlterTable = " + IsAlterTable.ToString());
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - IsAlterTable = " + IsAlterTable.ToString());
            if (IsAlterTable)
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Alter table " + TableName.ToUpper());
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : alter table " + TableName.ToUpper());

                DataTable schemaTable = null;
                try
                {
                    // The live columns come from GetSchema("Columns") with catalog, schema and
                    // table restrictions. On ODBC Oracle the owner is tried upper-cased, then as
                    // written; other ODBC sources try the upper-case table name, then lower-case
                    // when the first returns no rows; SQLite uses the upper-case name.
                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                    {
                        if (dbConnection.DBMS.ToLower().Contains("oracle"))
                        {
                            schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { dbConnection.DBInfo.User.Trim().ToUpper(), null, TableName.ToUpper() });
                            if (schemaTable.Rows.Count == 0)
                                schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { dbConnection.DBInfo.User.Trim(), null, TableName.ToUpper() });
                        }
                        else
                        {
                            schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { null, null, TableName.ToUpper() });
                            if (schemaTable.Rows.Count == 0)
                                schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { null, null, TableName.ToLower() });
                        }
                    }
                    else
                    {
                        schemaTable = ((SQLiteConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { null, null, TableName.ToUpper() });
                    }
                }
                catch (Exception ex)
                {
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Eccezione lettura schema tabella : " + ex.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate eccezione lettura schema tabella : " + ex.Message);
                    // If GetSchema throws on Oracle, the columns are read instead from
                    // USER_TAB_COLUMNS through ExecuteQuery and loaded into a DataTable; that view
                    // also has a COLUMN_NAME column, so the lookup below works on either source.
                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                    {
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Il db è oracle, ricavo il datatable da SQL");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : è oracle, ricavo il datatable da SQL");
                        try
                        {
                            IDataReader result = null;
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "SELECT * FROM USER_TAB_COLUMNS WHERE TABLE_NAME = '" + TableName.ToUpper() + "'");
                            ExecuteQuery("SELECT * FROM USER_TAB_COLUMNS WHERE TABLE_NAME = '" + TableName.ToUpper() + "'", ref result, true, null, false);
                            schemaTable = new DataTable();
                            schemaTable.Load(result);
                        }
                        catch (Exception ex1)
                        {
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Eccezione lettura schema tabella (ORACLE) : " + ex1.Message);
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate eccezione lettura schema tabella (ORACLE) : " + ex1.Message);
                        }
                    }
                }

                // A field is added only when no schema row has its upper-cased COLUMN_NAME. With a
                // non-blank default the column becomes NOT NULL, Oracle getting DEFAULT before NOT
                // NULL and the others NOT NULL DEFAULT. Each ALTER ends with a semicolon. Example
                // without default: a text field NOTE on table T gives "ALTER TABLE T ADD NOTE
                // TEXT;".
                for (int i = 0; i < Fields.Count; i++)
                {
                    if (schemaTable.Select("COLUMN_NAME = '" + Fields[i].Name.ToUpper() + "'").Count() == 0)
                    {
                        if ((Fields[i].DefaultValue != null) && (!String.IsNullOrEmpty(Fields[i].DefaultValue.ToString().Trim())))
                            if (dbConnection.DBMS.ToLower().Contains("oracle"))
                                SqlList.Add("ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(i, true) + " DEFAULT " + Fields[i].GetDefaultValueForSql(true) + " NOT NULL;");
                            else
                                SqlList.Add("ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(i, true) + " NOT NULL DEFAULT " + Fields[i].GetDefaultValueForSql(true) + ";");
                        else
                            SqlList.Add("ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(i, true) + ";");
                    }
                }
                sqltype = 0;
            }
            else
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Create table " + TableName.ToUpper());
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : create table " + TableName.ToUpper());

                // Each column text ends with a comma and space; when a default is present those
                // two characters are cut, the default clause added and the separator put back,
                // e.g. "QTY INTEGER, " becomes "QTY INTEGER NOT NULL DEFAULT <default>, " outside
                // Oracle.
                string sqlres = "CREATE TABLE " + TableName.ToUpper() + " ( ";
                for (int i = 0; i < Fields.Count; i++)
                {
                    sqlres += GetSqlForField(i);
                    if ((Fields[i].DefaultValue != null) && (!String.IsNullOrEmpty(Fields[i].DefaultValue.ToString().Trim())))
                        if (dbConnection.DBMS.ToLower().Contains("oracle"))
                            sqlres = sqlres.Substring(0, sqlres.Length - 2) + " DEFAULT " + Fields[i].GetDefaultValueForSql(true) + " NOT NULL, ";
                        else
                            sqlres = sqlres.Substring(0, sqlres.Length - 2) + " NOT NULL DEFAULT " + Fields[i].GetDefaultValueForSql(true) + ", ";

                }
                // The separator after the last column is removed only when no table-level key
                // clause follows. Outside SQLite the text ends with PRIMARY KEY(...) of the
                // collected names, Oracle first naming the constraint TABLE_PK; on SQLite the keys
                // stay inline. Example with no keys: "CREATE TABLE T ( NAME VARCHAR(20), AGE
                // INTEGER, " loses its last two characters and then receives the closing
                // parenthesis.
                if (PKlist.Count > 0)
                {
                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                        sqlres = sqlres + " constraint  \"" + TableName.ToUpper() + "_PK\" ";
                    if (!((dbConnection.DBMS.ToLower().Contains("sqlite"))))
                    {
                        sqlres += "PRIMARY KEY(";
                        // Keys appear in field order, e.g. ID then CODE give PRIMARY KEY(ID,
                        // CODE).
                        for (int i = 0; i < PKlist.Count; i++)
                        {
                            sqlres = sqlres + PKlist[i] + ", ";
                        }
                        sqlres = sqlres.Substring(0, sqlres.Length - 2);
                        sqlres += ")";
                    }
                    else
                        sqlres = sqlres.Substring(0, sqlres.Length - 2);
                }
                else sqlres = sqlres.Substring(0, sqlres.Length - 2);
                // The trailing semicolon is added only for script output; statements run directly
                // end with the closing parenthesis.
                sqlres += forcecreatescript ? ");" : ")";
                SqlList.Add(sqlres);
                // On Oracle with a key, a sequence TABLE_SEQ and a before-insert trigger are also
                // produced; the trigger fills only the first key column, and only when the insert
                // leaves it null.
                if ((PKlist.Count > 0) && (dbConnection.DBMS.ToLower().Contains("oracle")))
                {
                    SqlList.Add("CREATE sequence " + TableName.ToUpper() + "_SEQ");
                    SqlList.Add("CREATE trigger BI_" + TableName.ToUpper() + " before insert on " + TableName.ToUpper() + " for each row begin if :NEW." + PKlist[0] + " is null then select " + TableName.ToUpper() + "_SEQ.nextval into :NEW." + PKlist[0] + " from dual; end if; end; ");
                }
                sqltype = 1;
            }
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Operazione terminata, trovati statement " + SqlList.Count.ToString());
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : finito, trovati statement " + SqlList.Count.ToString());
            return SqlList.Count;
        }

        /// <summary>
        /// Registers schema statements in dbConnection.UpdateRelease.UpdRelSql, keyed by release
        /// step, instead of running them. An existing table gets ALTER TABLE ADD statements for
        /// missing columns whose step is at least expectedDBver; a missing table gets a CREATE when
        /// expectedDBver is not above TableUpdStep. Index statements from CreateIndexSql are added
        /// in every case. Columns come from TablePropertyInfo when it has entries, otherwise from
        /// Fields. Returns the collection's total count, not only the statements added by this
        /// call.
        /// </summary>
        public int GetStmtCreateUpdate(ref int sqltype, int expectedDBver=-1, bool forcecreatescript = false)
        {
            string sqlres = "";
            if (PKlist == null)
                PKlist = new List<string>();
            else PKlist.Clear();
            if (string.IsNullOrEmpty(TableName))
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Nome della tabella " + TableName + " non indicato o non valido.");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : Nome della tabella " + TableName + " non indicato o non valido.");
                OnErrorEvent(new OnErrorEventArgs("Nome della tabella non indicato o non valido."));
                return -1;
            }
            bool IsAlterTable = false;
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "IsAlterTable = " + IsAlterTable.ToString());
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - IsAlterTable = " + IsAlterTable.ToString());
            if (dbConnection.DBMS.ToLower().Contains("oracle"))
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "DBType = ORACLE ");
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select WHERE = TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - DBType = ORACLE ");
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - WHERE = TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')");
                if ((dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')").Count() > 0) && (!forcecreatescript))
                    IsAlterTable = true;
            }
            else
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "DBType = NO ORACLE ");
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select WHERE TABLE_NAME = '" + TableName.ToUpper() + "'");
                if ((dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "'").Count() > 0) && (!forcecreatescript))
                    IsAlterTable = true;
            }
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "IsAlterTable = " + IsAlterTable.ToString());
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - IsAlterTable = " + IsAlterTable.ToString());
            if (IsAlterTable)
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Alter table " + TableName.ToUpper());
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : alter table " + TableName.ToUpper());

                DataTable schemaTable = null;
                try
                {
                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                    {
                        if (dbConnection.DBMS.ToLower().Contains("oracle"))
                        {
                            schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { dbConnection.DBInfo.User.Trim().ToUpper(), null, TableName.ToUpper() });
                            if (schemaTable.Rows.Count == 0)
                                schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { dbConnection.DBInfo.User.Trim(), null, TableName.ToUpper() });
                        }
                        else
                        {
                            // Unlike GetStmtCreateUpdateNoStep, a non-Oracle ODBC source is
                            // queried with the upper-case table name only.
                            schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { null, null, TableName.ToUpper() });
                        }
                    }
                    else
                    {
                        schemaTable = ((SQLiteConnection)dbConnection.ConnectionObj).GetSchema("Columns", new String[] { null, null, TableName.ToUpper() });
                    }
                }
                catch (Exception ex)
                {
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Eccezione lettura schema tabella : " + ex.Message);
                    Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate eccezione lettura schema tabella : " + ex.Message);
                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                    {
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Il db è oracle, ricavo il datatable da SQL");
                        Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : è oracle, ricavo il datatable da SQL");
                        try
                        {
                            IDataReader result = null;
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "SELECT * FROM USER_TAB_COLUMNS WHERE TABLE_NAME = '" + TableName.ToUpper() + "'");
                            ExecuteQuery("SELECT * FROM USER_TAB_COLUMNS WHERE TABLE_NAME = '" + TableName.ToUpper() + "'", ref result, true, null, false);
                            schemaTable = new DataTable();
                            schemaTable.Load(result);
                        }
                        catch (Exception ex1)
                        {
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Eccezione lettura schema tabella (ORACLE) : " + ex1.Message);
                            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate eccezione lettura schema tabella (ORACLE) : " + ex1.Message);
                        }
                    }
                }

                // verrel holds the current property's UpdRelStep attribute, or -1 when it has
                // none.
                Object tmp = null;
                int verrel = -1;
                if ((TablePropertyInfo != null) && (TablePropertyInfo.Length > 0))
                {
                    foreach (System.Reflection.PropertyInfo prop in TablePropertyInfo)
                    {
                        tmp = AttribUtils.GetAttributeValue(prop, "UpdRelStep");
                        if (tmp != null)
                            verrel = Convert.ToInt32(tmp);
                        else verrel = -1;
                        // A column is considered only when its step is at least expectedDBver.
                        // Example: expectedDBver 20 includes a property with step 25 and skips one
                        // with step 12; a property without a step (-1) passes only with the
                        // default expectedDBver of -1.
                        if (expectedDBver <= verrel)
                        {
                            tmp = AttribUtils.GetAttributeValue(prop, "Name");
                            string propname = tmp != null ? tmp.ToString().Trim().ToUpper() : "";
                            if (schemaTable.Select("COLUMN_NAME = '" + propname + "'").Count() == 0)
                            {
                                // Defaults come from the DefaultFieldValue attribute and are
                                // rendered by the property overload of GetDefaultValueForSql in
                                // create form, e.g. an integer default 5 gives NOT NULL DEFAULT 5
                                // and a string default x gives NOT NULL DEFAULT 'x'.
                                Object defval = AttribUtils.GetAttributeValue(prop, "DefaultFieldValue");
                                if ((defval != null) && (!String.IsNullOrEmpty(defval.ToString().Trim())))
                                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                                        sqlres = "ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(prop, true) + " DEFAULT " + GetDefaultValueForSql(prop, defval, true) + " NOT NULL;";
                                    else
                                        sqlres = "ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(prop, true) + " NOT NULL DEFAULT " + GetDefaultValueForSql(prop, defval, true) + ";";
                                else
                                    sqlres = "ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(prop, true) + ";";
                                // Each ALTER is registered under the property's own step value,
                                // which may be -1.
                                dbConnection.UpdateRelease.UpdRelSql.Add(verrel, sqlres);
                            }
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < Fields.Count; i++)
                    {
                        // Fields mode applies the same rule with each field's UpdRelStep: included
                        // when expectedDBver is not above it.
                        if (expectedDBver <= Fields[i].UpdRelStep)
                        {
                            if (schemaTable.Select("COLUMN_NAME = '" + Fields[i].Name.ToUpper() + "'").Count() == 0)
                            {
                                if ((Fields[i].DefaultValue != null) && (!String.IsNullOrEmpty(Fields[i].DefaultValue.ToString().Trim())))
                                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                                        sqlres = "ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(i, true) + " DEFAULT " + Fields[i].GetDefaultValueForSql(true) + " NOT NULL;";
                                    else
                                        sqlres = "ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(i, true) + " NOT NULL DEFAULT " + Fields[i].GetDefaultValueForSql(true) + ";";
                                else
                                    sqlres = "ALTER TABLE " + TableName.ToUpper() + " ADD " + GetSqlForField(i, true) + ";";
                                dbConnection.UpdateRelease.UpdRelSql.Add(Fields[i].UpdRelStep, sqlres);
                            }
                        }
                    }
                }
                sqltype = 0;
            }
            else if (expectedDBver <= TableUpdStep)
            {
                // Reached only when the expected version is not above TableUpdStep; otherwise
                // nothing is registered for the table itself and sqltype keeps the caller's value,
                // though index statements are still added below.
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Create table " + TableName.ToUpper());
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : create table " + TableName.ToUpper());
                sqlres = "CREATE TABLE " + TableName.ToUpper() + " ( ";
                // Reflected properties take precedence: when TablePropertyInfo has entries, Fields
                // is ignored for the CREATE.
                if ((TablePropertyInfo != null) && (TablePropertyInfo.Length > 0))
                {
                    foreach (System.Reflection.PropertyInfo prop in TablePropertyInfo)
                    {
                        sqlres += GetSqlForField(prop);
                        Object defval = AttribUtils.GetAttributeValue(prop, "DefaultFieldValue");
                        // Property mode applies the same cut-and-append for defaults as Fields
                        // mode, with the default read from the DefaultFieldValue attribute.
                        if ((defval != null) && (!String.IsNullOrEmpty(defval.ToString().Trim())))
                            if (dbConnection.DBMS.ToLower().Contains("oracle"))
                                sqlres = sqlres.Substring(0, sqlres.Length - 2) + " DEFAULT " + GetDefaultValueForSql(prop, defval, true) + " NOT NULL, ";
                            else
                                sqlres = sqlres.Substring(0, sqlres.Length - 2) + " NOT NULL DEFAULT " + GetDefaultValueForSql(prop, defval, true) + ", ";
                    }
                }
                else
                {
                    for (int i = 0; i < Fields.Count; i++)
                    {
                        sqlres += GetSqlForField(i);
                        if ((Fields[i].DefaultValue != null) && (!String.IsNullOrEmpty(Fields[i].DefaultValue.ToString().Trim())))
                            if (dbConnection.DBMS.ToLower().Contains("oracle"))
                                sqlres = sqlres.Substring(0, sqlres.Length - 2) + " DEFAULT " + Fields[i].GetDefaultValueForSql(true) + " NOT NULL, ";
                            else
                                sqlres = sqlres.Substring(0, sqlres.Length - 2) + " NOT NULL DEFAULT " + Fields[i].GetDefaultValueForSql(true) + ", ";

                    }
                }
                // The primary key clause is assembled exactly as in GetStmtCreateUpdateNoStep.
                if (PKlist.Count > 0)
                {
                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                        sqlres = sqlres + " constraint  \"" + TableName.ToUpper() + "_PK\" ";
                    if (!((dbConnection.DBMS.ToLower().Contains("sqlite"))))
                    {
                        sqlres += "PRIMARY KEY(";
                        for (int i = 0; i < PKlist.Count; i++)
                        {
                            sqlres = sqlres + PKlist[i] + ", ";
                        }
                        sqlres = sqlres.Substring(0, sqlres.Length - 2);
                        sqlres += ")";
                    }
                    else
                        sqlres = sqlres.Substring(0, sqlres.Length - 2);
                }
                else sqlres = sqlres.Substring(0, sqlres.Length - 2);
                // Ends the CREATE; the semicolon is only for forcecreatescript, as in the other
                // builder.
                sqlres += forcecreatescript ? ");" : ")";
                // The CREATE goes under TableUpdStep and the Oracle sequence and trigger under the
                // two following step numbers.
                dbConnection.UpdateRelease.UpdRelSql.Add(TableUpdStep, sqlres);
                if ((PKlist.Count > 0) && (dbConnection.DBMS.ToLower().Contains("oracle")))
                {
                    dbConnection.UpdateRelease.UpdRelSql.Add(TableUpdStep + 1, "CREATE sequence " + TableName.ToUpper() + "_SEQ");
                    dbConnection.UpdateRelease.UpdRelSql.Add(TableUpdStep + 2, "CREATE trigger BI_" + TableName.ToUpper() + " before insert on " + TableName.ToUpper() + " for each row begin if :NEW." + PKlist[0] + " is null then select " + TableName.ToUpper() + "_SEQ.nextval into :NEW." + PKlist[0] + " from dual; end if; end; ");
                }
                // TableUpdStep grows by 2 on every create path, whether or not the Oracle
                // statements were registered, so a second call on the same object registers under
                // the advanced step.
                TableUpdStep = TableUpdStep + 2;
                sqltype = 1;
            }

            // Index statements go into a fresh dictionary first and are then copied into UpdRelSql
            // under their own steps; a drop for an existing index sits one step below its create.
            Dictionary<int, string> sqlindex = new Dictionary<int, string>();
            CreateIndexSql(ref sqlindex, expectedDBver, true);
            foreach(int updStep in sqlindex.Keys )
            {
                dbConnection.UpdateRelease.UpdRelSql.Add(updStep, sqlindex[updStep]);
            }


            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Operazione terminata, trovati statement " + dbConnection.UpdateRelease.UpdRelSql.Count);
            Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] DPTableObj - GetStmtCreateUpdate : finito, trovati statement " + dbConnection.UpdateRelease.UpdRelSql.Count);
            return dbConnection.UpdateRelease.UpdRelSql.Count;
        }

        /// <summary>
        /// Picks a statement builder by expectedDBver: -1 or 16 and above use the stepped builder,
        /// which only registers statements, and the method returns 0 without executing them; any
        /// other value, e.g. 10, uses GetStmtCreateUpdateNoStep and runs each statement at once
        /// through ExecuteNoQuery. The immediate path returns -1 when createerr ends up set,
        /// otherwise 0.
        /// </summary>
        public int CreateTable(int expectedDBver = -1)
        {
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Inizio funzione");
            int sqltype = 0;
            List<String> SqlList = new List<string>();
            bool createerr = false;
            // res starts at -1, the value both builders return for an empty table name.
            int res = -1;
            if ((expectedDBver == -1) || (expectedDBver >= 16))
                res = GetStmtCreateUpdate(ref sqltype, expectedDBver);
            else
                res = GetStmtCreateUpdateNoStep(ref SqlList, ref sqltype);
            if (res > 0)
            {
                // Same range as the choice above, so this branch runs exactly when
                // GetStmtCreateUpdateNoStep filled SqlList.
                if ((expectedDBver != -1) && (expectedDBver <= 15))
                {
                    foreach (string sql in SqlList)
                    {
                        if (sqltype == 0)
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Sql di creazione tabella : " + sql);
                        else SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Sql di aggiornamento tabella : " + sql);
                        createerr = false;
                        // Stored in the static lastSqlExecuted so an error raised inside
                        // ExecuteNoQuery, whose OnErrorEventArgs gets no SQL, writes this
                        // statement to the error file.
                        lastSqlExecuted = sql;
                        int errore = ExecuteNoQuery(sql);
                        // A result of 0 counts as success, and so does -1 for statements starting
                        // with create or alter; ExecuteNoQuery uses -1 for an empty SQL text.
                        if ((errore == 0) || ((errore == -1) && ((sql.ToLower().StartsWith("create")) || (sql.ToLower().StartsWith("alter")))))
                        {
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Esecuzione sql su tabella " + TableName.ToUpper() + " eseguita.");
                            OnCommandCompleted(new OnCommandCompleteEventArgs("Esecuzione sql su tabella " + TableName.ToUpper() + " eseguita."));
                        }
                        else
                        {
                            // The failure is logged and raised with the statement itself, so the
                            // error file records that statement.
                            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Errore esecuzione sql sulla tabella " + TableName.ToUpper() + ". " + lastExeption);
                            OnErrorEvent(new OnErrorEventArgs("Errore esecuzione sql sulla tabella " + TableName.ToUpper() + ". " + lastExeption, sql));
                            createerr = true;
                        }
                    }
                    if (createerr)
                        return -1;
                    else return 0;
                }
                else
                {
                    // Raised only when a CREATE TABLE was registered (sqltype 1) and a handler is
                    // attached, giving handlers the point at which to add statements for the new
                    // table.
                    if ((sqltype == 1)&&(OnAfterCreateSQLExecute!=null))
                    {
                        OnAfterCreateSQLExecute(this, new OnAfterCreateSQLExecuteEventArgs("Statement aggiuntivi tabella "+this.TableName));
                    }
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, String.Format("Trovati {0} statemant sql disponibili da eseguire sulla tabella {1}", res, TableName.ToUpper()));
                    return 0;
                }
            }
            else
            {
                // A result of 0 or less, including -1 for an empty table name, is reported as
                // nothing to run and still returns 0.
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Nessun sql disponibile da eseguire sulla tabella " + TableName.ToUpper());
                Trace.WriteLine("[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff") + "] - CreateTable - Nessun sql disponibile da eseguire sulla tabella " + TableName.ToUpper());
                Trace.Unindent();
                OnCommandCompleted(new OnCommandCompleteEventArgs("Nessun sql disponibile da eseguire sulla tabella " + TableName.ToUpper()));
                return 0;
            }
        }

        /// <summary>
        /// Returns 0 when the table exists, -1 when it does not or the check failed, and -2 when
        /// dbConnection is not connected. A cached schema is searched like the existence test in
        /// the statement builders; without it a SELECT COUNT(*) is attempted and a readable row
        /// proves the table exists.
        /// </summary>
        public int TableExists()
        {
            if (dbConnection.IsConnected)
            {
                bool esiste = false;
                // The cached schema is used only when it exists and its DataTable is named tables;
                // otherwise the table is probed with a query.
                if ((dbConnection.dbSchema != null) && (dbConnection.dbSchema.TableName.ToLower() == "tables"))
                {
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "TableExists = " + esiste.ToString());
                    if (dbConnection.DBMS.ToLower().Contains("oracle"))
                    {
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "DBType = ORACLE");
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select WHERE TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')");
                        if (dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "' AND (TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim().ToUpper() + "' OR TABLE_SCHEM = '" + dbConnection.DBInfo.User.Trim() + "')").Count() > 0)
                            esiste = true;
                    }
                    else {
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "DBType = NO ORACLE");
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select WHERE TABLE_NAME = '" + TableName.ToUpper() + "'");
                        if (dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "'").Count() > 0)
                            esiste = true;
                    }
                } else
                {
                    try
                    {
                        IDataReader result=null;
                        // COUNT(*) yields one row even for an empty table, so any query that opens
                        // means the table exists. When the table is missing, ExecuteQuery itself
                        // raises OnError and returns -4, leaving result null; the empty catch
                        // absorbs any other exception.
                        if (ExecuteQuery("SELECT COUNT(*) FROM " + TableName.ToUpper() + " ",ref result) == 0)
                        {
                            if (result.Read())
                                esiste = true;
                        }
                        if (result!=null)
                        {
                            result.Close();
                            result.Dispose();
                        }
                    }     catch (Exception)
                    {

                    }
                }
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "TableExists = " + esiste.ToString());
                if (esiste)
                    return 0;
                else return -1;
            }
            return -2;
        }

        /// <summary>
        /// Produces index statements keyed by step into SqlList and returns how many this call
        /// added, or -1 if building them threw. JustReadTable false clears the dictionary first;
        /// true keeps its entries and counts only additions, e.g. 3 entries before and 5 after
        /// return 2. An index is handled when expectedDBver is 0 or less, or its UpdStep is at
        /// least expectedDBver.
        /// </summary>
        public int CreateIndexSql(ref Dictionary<int, string> SqlList, int expectedDBver = -1, bool JustReadTable = true)
        {
            int Cnt = 0;
            if (!JustReadTable)
                SqlList.Clear();
            else Cnt = SqlList.Count();
            DataTable schemaTable = null;
            try
            {
                string paramname = "";
                // The owner in TABLE_SCHEM of the first cached schema row for this table becomes
                // the schema restriction of the index lookup; it stays empty when the table is not
                // in the cache.
                DataRow[] chkrow = dbConnection.dbSchema.Select("TABLE_NAME = '" + TableName.ToUpper() + "'");
                if (chkrow != null)
                {
                    if (chkrow.Count() > 0)
                        paramname = chkrow[0]["TABLE_SCHEM"].ToString().Trim();
                }
                if (dbConnection.ConnectionType == DBConnType.ODBC)
                {
                    // The four restrictions are database, schema, table and index name, with null
                    // for the index name so every index of the table is returned.
                    schemaTable = ((OdbcConnection)dbConnection.ConnectionObj).GetSchema("Indexes", new String[] { dbConnection.DBInfo.PhysicalDatabase, paramname, TableName.ToUpper(), null });
                }
                else
                {
                    schemaTable = ((SQLiteConnection)dbConnection.ConnectionObj).GetSchema("Indexes", new String[] { dbConnection.DBInfo.PhysicalDatabase, paramname, TableName.ToUpper(), null });
                }
            }
            catch (Exception)
            {
                // A failed lookup leaves schemaTable null, so no DROP statements are produced and
                // every index is only created.
                if (schemaTable != null)
                {
                    schemaTable.Dispose();
                    schemaTable = null;
                }
            }

            try
            {
                foreach (CTableIndex index in TableIndexs)
                {
                    if ((expectedDBver <= 0) || (index.UpdStep >= expectedDBver))
                    {
                        // An index already present by name is dropped one step before its create,
                        // e.g. UpdStep 40 gives DROP at 39 and CREATE at 40. The drop syntax
                        // follows the DBMS text; a DBMS matching none of the tests gets no drop.
                        if ((schemaTable != null) && (schemaTable.Select("INDEX_NAME = '" + index.Name.ToUpper().Trim() + "'").Count() > 0))
                        {
                            if ((dbConnection.DBMS.ToLower().Contains("sql server")) || (dbConnection.DBMS.ToLower().Contains("sqlserver")) || (dbConnection.DBMS.ToLower().Contains("microsoft")))
                            {
                                SqlList.Add(index.UpdStep - 1, "DROP INDEX " + index.Name.ToUpper().Trim() + " ON " + TableName.ToUpper().Trim());
                            }
                            else if ((dbConnection.DBMS.ToLower().Contains("mysql")) || (dbConnection.DBMS.ToLower().Contains("my sql")) || (dbConnection.DBMS.ToLower().Contains("mariadb")))
                            {
                                SqlList.Add(index.UpdStep - 1, "DROP INDEX " + index.Name.ToUpper().Trim() + " ON " + TableName.ToUpper().Trim());
                            }
                            else if ((dbConnection.DBMS.ToLower().Contains("db2")) || (dbConnection.DBMS.ToLower().Contains("oracle")))
                            {
                                SqlList.Add(index.UpdStep - 1, "DROP INDEX " + index.Name.ToUpper().Trim());
                            }
                            else if ((dbConnection.DBMS.ToLower().Contains("postgresql")) || (dbConnection.DBMS.ToLower().Contains("sqlite")))
                            {
                                SqlList.Add(index.UpdStep - 1, "DROP INDEX IF EXISTS " + index.Name.ToUpper().Trim());
                            }
                        }
                        // Columns appear in definition order with the upper-cased Ordering enum
                        // name after each, e.g. fields A and B whose Ordering members are named
                        // Asc and Desc give "CREATE INDEX IX ON T(A ASC, B DESC)"; the final comma
                        // and space are cut before the closing parenthesis.
                        string createsql = "CREATE INDEX " + index.Name.ToUpper().Trim() + " ON " + TableName.ToUpper().Trim() + "(";
                        foreach (CIndexDef indexdef in index.Fields)
                        {
                            createsql += indexdef.Name + " " + indexdef.Ordering.ToString().ToUpper() + ", ";
                        }
                        createsql = createsql.Substring(0, createsql.Length - 2) + ")";
                        // SqlList is a Dictionary, so two indexes with the same UpdStep, or a drop
                        // landing on another index's step, make Add throw ArgumentException, which
                        // the catch turns into -1.
                        SqlList.Add(index.UpdStep, createsql);
                    }
                }
                return (SqlList.Count - Cnt);
            }
            catch (Exception)
            {
                return -1;
            }

        }

        /// <summary>
        /// Metodo per effettuare un inserimento effettivo sul db dei dati del campi valorizzati
        /// </summary>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>0 se tutto OK, altrimenti (int) codice negativo.</returns>
        public int Insert(IDbTransaction trans = null)
        {
            // Inserts one row from the modified values. Three passes over the columns must pick
            // the same set in the same order: column names, question-mark placeholders, then
            // parameters, because placeholders are positional and the @ names only label
            // parameters. A column is written when it is not auto-increment and either was
            // modified or is a DateTime with IsForceDefaultDT. Modified flags are cleared
            // afterwards whatever the outcome.
            string sql = "INSERT INTO " + TableName.ToUpper() + " (";

            if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
            {
                foreach (PropertyInfo prop in TablePropertyInfo)
                {
                    if (!AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable)))
                    {
                        // In TablePropertyInfo mode the column list uses the C# property name
                        // (prop.Name), while the parameters below are labelled with the Name
                        // attribute.
                        if ((ModifiedClassProperties[prop.Name]) || ((((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType")) == FieldTypeEnum.DateTime) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsForceDefaultDT)))))
                            sql += prop.Name.Trim().ToUpper() + ", ";
                    }
                }
            }
            else
            {
                for (int i = 0; i < Fields.Count; i++)
                {
                    if (!Fields[i].IsAutoIncrementable)
                    {
                        if ((Fields[i].IsSetNewValue) || ((Fields[i].FieldType == FieldTypeEnum.DateTime) && (Fields[i].IsForceDefaultDT)))
                            sql += Fields[i].Name.ToUpper() + ", ";
                    }
                }
            }
            // Cuts the comma and space after the last column before the VALUES part is added.
            sql = sql.Substring(0, sql.Length - 2);
            sql += ") VALUES (";
            if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
            {
                foreach (PropertyInfo prop in TablePropertyInfo)
                {
                    if (!AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable)))
                    {
                        if ((ModifiedClassProperties[prop.Name]) || ((((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType")) == FieldTypeEnum.DateTime) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsForceDefaultDT)))))
                            sql += "?, ";
                    }
                }
            }
            else
            {
                for (int i = 0; i < Fields.Count; i++)
                {
                    if (!Fields[i].IsAutoIncrementable)
                    {
                        if ((Fields[i].IsSetNewValue) || ((Fields[i].FieldType == FieldTypeEnum.DateTime) && (Fields[i].IsForceDefaultDT)))
                            sql += "?, ";
                    }
                }
            }

            sql = sql.Substring(0, sql.Length - 2);
            sql += ")";
            IDbCommand mycmd = null;
            // Commands are created from the live connection object; a ConnectionType other than
            // ODBC or SQLite leaves mycmd null.
            if (dbConnection.ConnectionType == DBConnType.ODBC)
            {
                mycmd = ((OdbcConnection)dbConnection.ConnectionObj).CreateCommand();
            }
            else if (dbConnection.ConnectionType == DBConnType.SQLite)
            {
                mycmd = ((SQLiteConnection)dbConnection.ConnectionObj).CreateCommand();
            }

            mycmd.CommandText = sql;

            Object objres = null;
            if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
            {
                foreach (PropertyInfo prop in TablePropertyInfo)
                {
                    if (!AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable)))
                    {
                        if ((ModifiedClassProperties[prop.Name]) || ((((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType")) == FieldTypeEnum.DateTime) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsForceDefaultDT)))))
                        {
                            // FieldType is read again for the switch; its lower-cased member name
                            // picks the parameter type.
                            FieldTypeEnum fieldType = (FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType");
                            switch (fieldType.ToString().ToLower())
                            {
                                case "float":
                                case "double":
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Double).Value = Convert.ToDouble(prop.GetValue(TableRefObj));
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), Convert.ToDouble(prop.GetValue(TableRefObj))));
                                    break;
                                case "integer":
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Int).Value = Convert.ToInt32(prop.GetValue(TableRefObj));
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), Convert.ToInt32(prop.GetValue(TableRefObj))));
                                    break;
                                case "string":
                                    // GetValue with IsInternalReq true hands crypted text over as
                                    // stored, so encrypted columns are written without being
                                    // decrypted; a null result is bound as DBNull.
                                    objres = GetValue(prop, true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Char).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                case "text":
                                    objres = GetValue(prop, true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Text).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                // Without IsBlobFileName the value is cast to byte[], and a null
                                // or empty value is bound as a zero-length array; with
                                // IsBlobFileName the value is bound as it is. The empty test runs
                                // ToString inside a try, so a failure there leaves the value
                                // treated as present.
                                case "blob":
                                    objres = GetValue(prop, true);
                                    if (!AttribUtils.CheckAttributeIsSet(prop, typeof(IsBlobFileName)))
                                    {
                                        bool okflg = true;
                                        if (objres == null)
                                            okflg = false;
                                        else {
                                            try
                                            {
                                                if (String.IsNullOrEmpty(objres.ToString()))
                                                    okflg = false;
                                            } catch (Exception)
                                            {

                                            }
                                        }
                                        if (okflg)
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Image).Value = (byte[])objres;
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (byte[])objres));
                                        } else
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Image).Value = new byte[0];
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), new byte[0]));
                                        }

                                    }
                                    else
                                    {
                                        if (dbConnection.ConnectionType == DBConnType.ODBC)
                                            ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Image).Value = objres;
                                        else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                            ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), objres));
                                    }
                                    break;
                                case "datetime":
                                    // A DateTime with IsForceDefaultDT is always written as
                                    // DateTime.Now, ignoring any value set on the property.
                                    objres = ((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType") == FieldTypeEnum.DateTime) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsForceDefaultDT))) ? DateTime.Now : GetValue(prop, true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                    {
                                        OdbcParameter odbcpa = new OdbcParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.DateTime);
                                        odbcpa.Value = (objres == null) ? (Object)DBNull.Value : objres;
                                        // Precision 23 with scale 3 sends the ODBC timestamp with
                                        // milliseconds.
                                        odbcpa.Precision = 23;
                                        odbcpa.Scale = 3;
                                        ((OdbcCommand)mycmd).Parameters.Add(odbcpa);
                                    }
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                            }
                        }
                    }
                }
            }
            else
            {
                // Fields mode repeats the same per-type binding from FieldClass values; numbers go
                // through GetValue(false), and integers are converted from the value's ToString.
                for (int i = 0; i < Fields.Count; i++)
                {
                    if (!Fields[i].IsAutoIncrementable)
                    {
                        if ((Fields[i].IsSetNewValue) || ((Fields[i].FieldType == FieldTypeEnum.DateTime) && (Fields[i].IsForceDefaultDT)))
                        {
                            FieldTypeEnum fieldType = Fields[i].FieldType;
                            switch (fieldType.ToString().ToLower())
                            {
                                case "float":
                                case "double":
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Double).Value = Convert.ToDouble(Fields[i].GetValue(false));
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), Convert.ToDouble(Fields[i].GetValue(false))));
                                    break;
                                case "integer":
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Int).Value = Convert.ToInt32(Fields[i].GetValue(false).ToString());
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), Convert.ToInt32(Fields[i].GetValue(false).ToString())));
                                    break;
                                case "string":
                                    objres = Fields[i].GetValue(true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Char).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                case "text":
                                    objres = Fields[i].GetValue(true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Text).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                case "blob":
                                    // Blob values are read with GetValue(false) in this mode,
                                    // unlike the string and text cases which pass true.
                                    objres = Fields[i].GetValue(false);
                                    if (!Fields[i].IsBlobFileName)
                                    {
                                        bool okflg = true;
                                        if (objres == null)
                                            okflg = false;
                                        else
                                        {
                                            try
                                            {
                                                if (String.IsNullOrEmpty(objres.ToString()))
                                                    okflg = false;
                                            }
                                            catch (Exception)
                                            {

                                            }
                                        }

                                        if (okflg)
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Image).Value = (byte[])objres;
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (byte[])objres));
                                        } else
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Image).Value = new byte[0];
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), new byte[0]));
                                        }
                                    }
                                    else
                                    {
                                        if (dbConnection.ConnectionType == DBConnType.ODBC)
                                            ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Image).Value = objres;
                                        else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                            ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), objres));
                                    }
                                    break;
                                case "datetime":
                                    objres = (Fields[i].FieldType == FieldTypeEnum.DateTime) && (Fields[i].IsForceDefaultDT) ? DateTime.Now : Fields[i].GetValue(false);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                    {
                                        OdbcParameter odbcpa = new OdbcParameter("@" + Fields[i].Name.ToUpper(), OdbcType.DateTime);
                                        odbcpa.Value = (objres == null) ? (Object)DBNull.Value : objres;
                                        odbcpa.Precision = 23;
                                        odbcpa.Scale = 3;
                                        ((OdbcCommand)mycmd).Parameters.Add(odbcpa);
                                    }
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                            }
                        }
                    }
                }
            }
            // Builds a readable copy of the statement for the log and the error file by replacing
            // each ? in turn with its parameter value: integers as they are, doubles with a dot
            // decimal separator, everything else quoted. Example: "INSERT INTO T (A, B) VALUES (?,
            // ?)" with 5 and x gives "... VALUES (5, 'x')". Only this copy changes; the command
            // still runs with parameters. Any failure replaces the text with the exception
            // message.
            string mystrLog = "@";
            try
            {
                mystrLog = mycmd.CommandText;
                // Regex.Escape makes ? a literal, and the count of 1 in Replace fills only the
                // first remaining placeholder, which keeps values in parameter order.
                Regex regExp = new Regex(Regex.Escape("?"));
                NumberFormatInfo nfi = new NumberFormatInfo();
                nfi.NumberDecimalSeparator = ".";
                if (dbConnection.ConnectionType == DBConnType.ODBC)
                {
                    foreach (OdbcParameter odbc in mycmd.Parameters)
                    {
                        if (odbc.OdbcType == OdbcType.Int)
                            mystrLog = regExp.Replace(mystrLog, odbc.Value.ToString(), 1);
                        else if ((odbc.OdbcType == OdbcType.Double) || (odbc.OdbcType == OdbcType.Decimal) || (odbc.OdbcType == OdbcType.Real))
                            mystrLog = regExp.Replace(mystrLog, Convert.ToDouble(odbc.Value).ToString(nfi), 1);
                        else
                            mystrLog = regExp.Replace(mystrLog, "'" + odbc.Value.ToString() + "'", 1);
                    }
                }
                else if (dbConnection.ConnectionType == DBConnType.SQLite)
                {
                    foreach (SQLiteParameter sqllite in mycmd.Parameters)
                    {
                        if (sqllite.DbType == DbType.Int32)
                            mystrLog = regExp.Replace(mystrLog, sqllite.Value.ToString(), 1);
                        else if ((sqllite.DbType == DbType.Double) || (sqllite.DbType==DbType.Decimal))
                            mystrLog = regExp.Replace(mystrLog, Convert.ToDouble(sqllite.Value).ToString(nfi), 1);
                        else
                            mystrLog = regExp.Replace(mystrLog, "'" + sqllite.Value.ToString() + "'", 1);
                    }
                }
            }
            catch (Exception ex)
            {
                mystrLog = ex.Message;
            }
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Insert sql : " + mystrLog);
            Trace.WriteLine("TableObj insert sql : " + mystrLog);
            int retcode = 0;
            // The filled-in copy, not the parameterised text, becomes lastSqlExecuted and so
            // appears in the error file on failure.
            lastSqlExecuted = mystrLog;
            // With a caller transaction the command joins it and is neither committed nor rolled
            // back here. An exception leaves num at 0, so the count test below also takes its
            // error branch.
            if (trans != null)
            {
                int num = 0;
                mycmd.Transaction = trans;
                try
                {
                    num = mycmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    lastExeption = ex.Message;
                    OnErrorEvent(new OnErrorEventArgs("Errore inserimento dati tabella " + TableName.ToUpper() + ". " + ex.Message));
                    mycmd.Dispose();
                    retcode = -1;
                }
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Insert (ExecuteNonQuery) ret = " + num.ToString());
                Trace.WriteLine("TableObj insert (ExecuteNonQuery) ret = " + num.ToString());
                if (num >= 1)
                {
                    OnCommandCompleted(new OnCommandCompleteEventArgs("Record inserito correttamente nella tabella " + TableName.ToUpper()));
                    mycmd.Dispose();
                    retcode = 0;
                }
                else
                {
                    OnErrorEvent(new OnErrorEventArgs("Errore inserimento dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                    mycmd.Dispose();
                    retcode = -1;
                }
                ClearSetNewValue();
                return retcode;
            }
            else
            {
                // Without a caller transaction a new one comes from dbConnection.StartTransaction;
                // it is committed when at least one row was inserted and rolled back otherwise or
                // on an exception.
                IDbTransaction mytrans = dbConnection.StartTransaction();
                mycmd.Transaction = mytrans;
                try
                {
                    if (mycmd.ExecuteNonQuery() >= 1)
                    {
                        mytrans.Commit();
                        OnCommandCompleted(new OnCommandCompleteEventArgs("Record inserito correttamente nella tabella " + TableName.ToUpper()));
                        mycmd.Dispose();
                        mytrans.Dispose();
                        retcode = 0;
                    }
                    else
                    {
                        mytrans.Rollback();
                        OnErrorEvent(new OnErrorEventArgs("Errore inserimento dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                        mycmd.Dispose();
                        mytrans.Dispose();
                        retcode = -1;
                    }
                }
                catch (Exception ex)
                {
                    mytrans.Rollback();
                    OnErrorEvent(new OnErrorEventArgs("Errore inserimento dati tabella " + TableName.ToUpper() + ". " + ex.Message));
                    mycmd.Dispose();
                    mytrans.Dispose();
                    retcode = -1;
                }
                // Flags are cleared on success and failure alike, so a retry after a failed insert
                // must set the values again.
                ClearSetNewValue();
                return retcode;
            }
        }

        /// <summary>
        /// Metodo per effettuare un aggiornamento effettivo sul db sulla tabella impostata attraverso la proprietà TableName
        /// </summary>
        /// <param name="clausole">Clausole where applicate all'update</param>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>0 se tutto OK, altrimenti (int) codice negativo.</returns>
        public int Update(string clausole, IDbTransaction trans = null)
        {
            // Updates rows with the modified, non-auto-increment columns; the SET list and the
            // parameters follow the same column choice and order because placeholders are
            // positional. The caller's clausole is appended as raw text after WHERE, and with no
            // clausole every row is updated. Example: NAME and AGE modified with clausole ID = 3
            // give "UPDATE T SET NAME = ?, AGE = ?  WHERE ID = 3".
            string sql = "UPDATE " + TableName.ToUpper() + " ";
            int num = 0;
            if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
            {
                foreach (PropertyInfo prop in TablePropertyInfo)
                {
                    if ((!AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable))) && (ModifiedClassProperties[prop.Name]))
                    {
                        // Only the first chosen column gets the SET keyword; num counts the chosen
                        // columns and is later reused for the -1 return.
                        sql += num == 0 ? "SET " + AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim().ToUpper() + " = ?, " : AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim().ToUpper() + " = ?, ";
                        num++;
                    }
                }
            }
            else
            {
                for (int i = 0; i < Fields.Count; i++)
                {
                    if ((!Fields[i].IsAutoIncrementable) && (Fields[i].IsSetNewValue))
                    {
                        sql += num == 0 ? "SET " + Fields[i].Name.ToUpper() + " = ?, " : Fields[i].Name.ToUpper() + " = ?, ";
                        num++;
                    }
                }
            }
            // Cuts the comma and space after the last assignment and adds a space before any
            // WHERE.
            sql = sql.Substring(0, sql.Length - 2) + " ";
            if (!string.IsNullOrEmpty(clausole))
                sql = sql + " WHERE " + clausole;
            IDbCommand mycmd = null;

            // fieldname and fieldval follow the column being bound, so a failure while preparing
            // parameters logs the table, the field and its value; blobs are logged as a
            // placeholder text.
            string fieldname = "";
            string fieldval = "";
            try
            {
                if (dbConnection.ConnectionType == DBConnType.ODBC)
                {
                    mycmd = ((OdbcConnection)dbConnection.ConnectionObj).CreateCommand();
                }
                else if (dbConnection.ConnectionType == DBConnType.SQLite)
                {
                    mycmd = ((SQLiteConnection)dbConnection.ConnectionObj).CreateCommand();
                }

                mycmd.CommandText = sql;

                Object objres = null;
                if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
                {
                    foreach (PropertyInfo prop in TablePropertyInfo)
                    {
                        if ((!AttribUtils.CheckAttributeIsSet(prop, typeof(IsAutoIncrementable))) && (ModifiedClassProperties[prop.Name]))
                        {
                            fieldname = AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper();
                            FieldTypeEnum fieldType = (FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType");
                            switch (fieldType.ToString().ToLower())
                            {
                                case "float":
                                case "double":
                                    fieldval = prop.GetValue(TableRefObj).ToString();
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Double).Value = Convert.ToDouble(prop.GetValue(TableRefObj));
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), Convert.ToDouble(prop.GetValue(TableRefObj))));
                                    break;
                                case "integer":
                                    fieldval = prop.GetValue(TableRefObj).ToString();
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Int).Value = Convert.ToInt32(prop.GetValue(TableRefObj));
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), Convert.ToInt32(prop.GetValue(TableRefObj))));

                                    break;
                                case "string":
                                    objres = GetValue(prop, true);
                                    fieldval = objres != null ? objres.ToString().Trim() : "";
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Char).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                case "text":
                                    objres = GetValue(prop, true);
                                    fieldval = objres != null ? objres.ToString().Trim() : "";
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Text).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                case "blob":
                                    fieldval = "<blob content omitted>";
                                    objres = GetValue(prop, true);
                                    if (!AttribUtils.CheckAttributeIsSet(prop, typeof(IsBlobFileName)))
                                    {
                                        bool okflg = true;
                                        if (objres == null)
                                            okflg = false;
                                        else
                                        {
                                            try
                                            {
                                                if (String.IsNullOrEmpty(objres.ToString()))
                                                    okflg = false;
                                            }
                                            catch (Exception)
                                            {

                                            }
                                        }
                                        if (okflg)
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Image).Value = (byte[])objres;
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (byte[])objres));
                                        } else
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Image).Value = new byte[0];
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), new byte[0]));
                                        }
                                    } else {
                                        if (dbConnection.ConnectionType == DBConnType.ODBC)
                                            ((OdbcCommand)mycmd).Parameters.Add("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.Image).Value = objres;
                                        else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                            ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), objres));
                                    }
                                    break;
                                case "datetime":
                                    // As in Insert, a forced DateTime binds DateTime.Now, but only
                                    // when the column is already in the SET list because it was
                                    // modified.
                                    objres = ((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType") == FieldTypeEnum.DateTime) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsForceDefaultDT))) ? DateTime.Now : GetValue(prop, true);
                                    // The log value is formatted day first with milliseconds; a
                                    // value that is not a DateTime makes this cast throw, which
                                    // the outer catch reports with this field's name.
                                    fieldval = objres == null ? "" : ((DateTime)objres).ToString("dd-MM-yyyy HH:mm:ss.fff");
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                    {
                                        OdbcParameter odbcpa = new OdbcParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), OdbcType.DateTime);
                                        odbcpa.Value = (objres == null) ? (Object)DBNull.Value : objres;
                                        odbcpa.Precision = 23;
                                        odbcpa.Scale = 3;
                                        ((OdbcCommand)mycmd).Parameters.Add(odbcpa);
                                    }
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + AttribUtils.GetAttributeValue(prop, "Name").ToString().ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                            }
                        }
                    }
                }
                else
                {
                    // Fields mode works in two passes per column: the first only computes fieldval
                    // for the log, the second binds the parameter.
                    for (int i = 0; i < Fields.Count; i++)
                    {
                        if ((!Fields[i].IsAutoIncrementable) && (Fields[i].IsSetNewValue))
                        {
                            fieldname = Fields[i].Name.ToUpper();
                            FieldTypeEnum fieldType = Fields[i].FieldType;
                            switch (fieldType.ToString().ToLower())
                            {
                                case "blob":
                                    fieldval = "<blob content omitted>";
                                    break;
                                case "text":
                                    fieldval = Fields[i].GetValue(true).ToString();
                                    break;
                                case "string":
                                    fieldval = Fields[i].GetValue(true).ToString();
                                    break;
                                case "datetime":
                                    // A stored value that is not a DateTime makes this cast throw;
                                    // the catch below reports it with the field name.
                                    DateTime value = (DateTime)Fields[i].GetValue(false);
                                    fieldval = value.ToString("dd-MM-yyyy HH:mm:ss.fff");
                                    break;
                                default:
                                    fieldval = Fields[i].GetValue(false).ToString();
                                    break;
                            }
                            fieldType = Fields[i].FieldType;
                            switch (fieldType.ToString().ToLower())
                            {
                                case "float":
                                case "double":
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Double).Value = Convert.ToDouble(Fields[i].GetValue(false));
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), Convert.ToDouble(Fields[i].GetValue(false))));
                                    break;
                                case "integer":
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Int).Value = Convert.ToInt32(Fields[i].GetValue(false).ToString());
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), Convert.ToInt32(Fields[i].GetValue(false).ToString())));

                                    break;
                                case "string":
                                    objres = Fields[i].GetValue(true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Char).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                                case "text":
                                    objres = Fields[i].GetValue(true);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                        ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Text).Value = (objres == null) ? (Object)DBNull.Value : objres;
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));

                                    break;
                                case "blob":
                                    objres = Fields[i].GetValue(false);
                                    bool okflg = true;
                                    if (objres == null)
                                        okflg = false;
                                    else
                                    {
                                        try
                                        {
                                            if (String.IsNullOrEmpty(objres.ToString()))
                                                okflg = false;
                                        }
                                        catch (Exception)
                                        {

                                        }
                                    }
                                    if (okflg)
                                    {
                                        if (!Fields[i].IsBlobFileName)
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Image).Value = (byte[])objres;
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (byte[])objres));
                                        }
                                        else
                                        {
                                            if (dbConnection.ConnectionType == DBConnType.ODBC)
                                                ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Image).Value = objres;
                                            else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                                ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), objres));
                                        }
                                    }
                                    else
                                    {
                                        // The SET list holds this field, so an empty value is bound as an empty blob.
                                        if (dbConnection.ConnectionType == DBConnType.ODBC)
                                            ((OdbcCommand)mycmd).Parameters.Add("@" + Fields[i].Name.ToUpper(), OdbcType.Image).Value = new byte[0];
                                        else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                            ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), new byte[0]));
                                    }
                                    break;
                                case "datetime":
                                    // No forced timestamp in Fields mode: the stored value is
                                    // bound, or DBNull when it is null.
                                    objres = Fields[i].GetValue(false);
                                    if (dbConnection.ConnectionType == DBConnType.ODBC)
                                    {
                                        OdbcParameter odbcpa = new OdbcParameter("@" + Fields[i].Name.ToUpper(), OdbcType.DateTime);
                                        odbcpa.Value = (objres == null) ? (Object)DBNull.Value : objres;
                                        odbcpa.Precision = 23;
                                        odbcpa.Scale = 3;
                                        ((OdbcCommand)mycmd).Parameters.Add(odbcpa);
                                    }
                                    else if (dbConnection.ConnectionType == DBConnType.SQLite)
                                        ((SQLiteCommand)mycmd).Parameters.Add(new SQLiteParameter("@" + Fields[i].Name.ToUpper(), (objres == null) ? (Object)DBNull.Value : objres));
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A preparation error returns -1 without raising OnError; only lastExeption and
                // the log carry the message.
                lastExeption = "Eccezione in preparazione Update sql : " + ex.Message;
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Eccezione in preparazione Update sql : " + ex.Message);
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Tabella: " + this.TableName + " campo: " + fieldname + " valore: " + fieldval);
                num = -1;
                return num;
            }

            Object result;
            string mystrLog = "@";
            try
            {
                mystrLog = mycmd.CommandText;
                // Same placeholder filling as in Insert, used only for the log and
                // lastSqlExecuted.
                Regex regExp = new Regex(Regex.Escape("?"));
                NumberFormatInfo nfi = new NumberFormatInfo();
                nfi.NumberDecimalSeparator = ".";

                if (dbConnection.ConnectionType == DBConnType.ODBC)
                {
                    foreach (OdbcParameter odbc in mycmd.Parameters)
                    {
                        if (odbc.OdbcType == OdbcType.Int)
                            mystrLog = regExp.Replace(mystrLog, odbc.Value.ToString(), 1);
                        else if ((odbc.OdbcType == OdbcType.Double) || (odbc.OdbcType == OdbcType.Decimal) || (odbc.OdbcType == OdbcType.Real))
                            mystrLog = regExp.Replace(mystrLog, Convert.ToDouble(odbc.Value).ToString(nfi), 1);
                        else
                            mystrLog = regExp.Replace(mystrLog, "'" + odbc.Value.ToString() + "'", 1);
                    }
                }
                else if (dbConnection.ConnectionType == DBConnType.SQLite)
                {
                    foreach (SQLiteParameter sqllite in mycmd.Parameters)
                    {
                        if (sqllite.DbType == DbType.Int32)
                            mystrLog = regExp.Replace(mystrLog, sqllite.Value.ToString(), 1);
                        else if ((sqllite.DbType == DbType.Double) || (sqllite.DbType == DbType.Decimal))
                            mystrLog = regExp.Replace(mystrLog, Convert.ToDouble(sqllite.Value).ToString(nfi), 1);
                        else
                            mystrLog = regExp.Replace(mystrLog, "'" + sqllite.Value.ToString() + "'", 1);
                    }
                }
            }
            catch (Exception ex)
            {
                mystrLog = ex.Message;
            }
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Update sql : " + mystrLog);
            Trace.WriteLine("TableObj update sql : " + mystrLog);
            int retcode = 0;
            lastSqlExecuted = mystrLog;
            if (trans != null)
            {
                result = null;
                mycmd.Transaction = trans;
                try
                {
                    // The row count is kept as an object; after an exception it stays null and
                    // Convert.ToInt32 below turns that into 0.
                    result = mycmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    lastExeption = ex.Message;
                    OnErrorEvent(new OnErrorEventArgs("Errore aggiornamento dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                    mycmd.Dispose();
                    retcode = -1;
                }
                if ((Convert.ToInt32(result) >= 1) || (((dbConnection.DBMS.ToLower().Contains("mysql")) || (dbConnection.DBMS.ToLower().Contains("mariadb"))) && Convert.ToInt32(result) >= 0)) //lo 0 è errore, ma mysql con type.odbc genera 0 senza errore
                {
                    OnCommandCompleted(new OnCommandCompleteEventArgs("Record aggiornato correttamente nella tabella " + TableName.ToUpper()));
                    mycmd.Dispose();
                    retcode = 0;
                }
                else
                {
                    OnErrorEvent(new OnErrorEventArgs("Errore aggiornamento dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                    mycmd.Dispose();
                    retcode = -1;
                }
                // Flags are cleared whatever the result, as in Insert.
                ClearSetNewValue();
                return retcode;
            }
            else
            {
                // Without a caller transaction any non-negative count commits, whatever the DBMS,
                // so an update matching no rows still returns 0 and reports 0 records updated.
                IDbTransaction mytrans = dbConnection.StartTransaction();
                mycmd.Transaction = mytrans;
                int ret = 0;
                try
                {
                    ret = mycmd.ExecuteNonQuery();
                    if (ret >= 0) //lo 0 è errore, ma mysql con type.odbc genera 0 senza errore
                    {
                        mytrans.Commit();
                        OnCommandCompleted(new OnCommandCompleteEventArgs(String.Format("{0} record aggiornato/i correttamente nella tabella {1}", ret, TableName.ToUpper())));
                        mycmd.Dispose();
                        mytrans.Dispose();
                        retcode = 0;
                    }
                    else
                    {
                        mytrans.Rollback();
                        OnErrorEvent(new OnErrorEventArgs("Errore aggiornamento dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                        mycmd.Dispose();
                        mytrans.Dispose();
                        retcode = -1;
                    }
                }
                catch (Exception ex)
                {
                    mytrans.Rollback();
                    OnErrorEvent(new OnErrorEventArgs("Errore aggiornamento dati tabella " + TableName.ToUpper() + ". " + ex.Message));
                    mycmd.Dispose();
                    mytrans.Dispose();
                    retcode = -1;
                }
                ClearSetNewValue();
                return retcode;
            }
        }

        /// <summary>
        /// Metodo per effettuare una cancellazione di dati su db sulla tabella impostata
        /// </summary>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>0 se tutto OK, altrimenti (int) codice negativo.</returns>
        public int Delete(string clausole = null, IDbTransaction trans = null)
        {

            // Deletes the rows matching the caller's raw clausole, or every row when it is null or
            // empty. Returns 0 or -1; with a caller transaction the command joins it and is left
            // uncommitted.
            string sql = "DELETE FROM " + TableName.ToUpper() + " ";
            if (!string.IsNullOrEmpty(clausole))
                sql = sql + "WHERE " + clausole;
            IDbCommand mycmd = null;
            try
            {
                if (dbConnection.ConnectionType == DBConnType.ODBC)
                {
                    mycmd = ((OdbcConnection)dbConnection.ConnectionObj).CreateCommand();
                }
                else if (dbConnection.ConnectionType == DBConnType.SQLite)
                {
                    mycmd = ((SQLiteConnection)dbConnection.ConnectionObj).CreateCommand();
                }
                mycmd.CommandText = sql;
            }
            catch (Exception ex)
            {
                lastExeption = "Eccezione in preparazione Update sql : " + ex.Message;
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Eccezione in preparazione Update sql : " + ex.Message);
                return -1;
            }

            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Delete sql : " + mycmd.CommandText);
            int retcode = 0;
            if (trans != null)
            {
                int ret = 0;
                mycmd.Transaction = trans;
                try
                {
                    ret = mycmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {

                    lastExeption = ex.Message;
                    OnErrorEvent(new OnErrorEventArgs("Errore cancellazione dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                    mycmd.Dispose();
                    retcode = -1;
                }
                // Success needs at least one deleted row, or on MySQL and MariaDB any non-negative
                // count; elsewhere a delete that matches nothing is reported as an error.
                if ((ret >= 1) || (((dbConnection.DBMS.ToLower().Contains("mysql")) || (dbConnection.DBMS.ToLower().Contains("mariadb"))) && ret >= 0))
                {
                    OnCommandCompleted(new OnCommandCompleteEventArgs("Record cancellati correttamente dalla tabella " + TableName.ToUpper()));
                    mycmd.Dispose();
                    retcode = 0;
                }
                else
                {
                    OnErrorEvent(new OnErrorEventArgs("Errore cancellazione dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                    mycmd.Dispose();
                    retcode = -1;
                }
                ClearSetNewValue();
                return retcode;
            }
            else
            {
                // Own transaction: committed on the same row-count rule, rolled back otherwise or
                // on an exception.
                IDbTransaction mytrans = dbConnection.StartTransaction();
                mycmd.Transaction = mytrans;
                int ret = 0;
                try
                {
                    ret = mycmd.ExecuteNonQuery();
                    if ((ret >= 1) || (((dbConnection.DBMS.ToLower().Contains("mysql")) || (dbConnection.DBMS.ToLower().Contains("mariadb"))) && ret >= 0))
                    {
                        mytrans.Commit();
                        OnCommandCompleted(new OnCommandCompleteEventArgs("Record cancellati correttamente dalla tabella " + TableName.ToUpper()));
                        mycmd.Dispose();
                        mytrans.Dispose();
                        retcode = 0;
                    }
                    else
                    {
                        mytrans.Rollback();
                        OnErrorEvent(new OnErrorEventArgs("Errore cancellazione dati tabella " + TableName.ToUpper() + ". " + lastExeption));
                        mycmd.Dispose();
                        mytrans.Dispose();
                        retcode = -1;
                    }
                }
                catch (Exception ex)
                {
                    mytrans.Rollback();
                    OnErrorEvent(new OnErrorEventArgs("Errore cancellazione dati tabella " + TableName.ToUpper() + ". " + ex.Message));
                    mycmd.Dispose();
                    mytrans.Dispose();
                    retcode = -1;
                }
                return retcode;
            }


        }

        /// <summary>
        /// Metodo per effettuare una Select di dati sulla tabella impostata e con opzioni
        /// </summary>
        /// <param name="where">Clausole where formattata (senza where)</param>
        /// <param name="orderby">Ordinamento dati formattato (senza order by)</param>
        /// <param name="setError">True se deve essere inviato OnError</param>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>Una linked list con i dati ritornati in forma di CDataCursor (elementi DBTableObj) o null se non trova alcunché</returns>
        public CDataCursor Select2(string where, string orderby = null, bool setError = false, IDbTransaction trans = null)
        {
            // Runs a SELECT of the non-excluded columns and returns a CDataCursor, never null: Eof
            // and Bof are true when nothing was read or the query failed. In TablePropertyInfo
            // mode rows are flattened into recordList entries of row number, column and value, and
            // the first row is also copied into TableRefObj; in Fields mode each row becomes a new
            // DBTableObj in retList. Exclusions are reset on every exit so they apply to one call.
            lastExeption = "";
            IDataReader result = null;
            string sql = "SELECT ";
            if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
            {
                foreach (PropertyInfo prop in TablePropertyInfo)
                {
                    // Exclusions are looked up by prop.Name, while the selected column text comes
                    // from the Name attribute.
                    if (!ExcludedPropertiesFromSelect[prop.Name])
                        sql += AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim().ToUpper() + ", ";
                }
            }
            else
            {
                for (int i = 0; i < Fields.Count; i++)
                {
                    if (!Fields[i].ExcludedFromSelect)
                        sql += Fields[i].Name.ToUpper() + ", ";
                }
            }
            // Cuts the comma and space after the last column; the list follows TablePropertyInfo
            // or Fields order.
            sql = sql.Substring(0, sql.Length - 2);
            sql += " FROM " + TableName.ToUpper();
            if (!string.IsNullOrEmpty(where))
            {
                // A where text starting with ORDER or GROUP is appended as is, without WHERE, e.g.
                // ORDER BY NAME gives "SELECT A, B FROM T ORDER BY NAME"; orderby then appends its
                // own ORDER BY.
                if ((where.Trim().ToUpper().StartsWith("ORDER")) || (where.Trim().ToUpper().StartsWith("GROUP")))
                    sql = sql + " " + where;
                else sql = sql + " WHERE " + where;
            }
            if (!string.IsNullOrEmpty(orderby))
                sql = sql + " ORDER BY " + orderby;

            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select sql : " + sql);
            Trace.WriteLine("DBTableObj - Select : " + sql);
            CDataCursor retList = null;
            // Property mode hands TableRefObj and the property list to the cursor; Fields mode
            // uses the parameterless constructor.
            if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
            {
                retList = new CDataCursor(TableRefObj,TablePropertyInfo);
            } else
            {
                retList = new CDataCursor();
            }
            lastSqlExecuted = sql;
            int num = -1;
            try
            {
                // skipResetExcluded is true because the exclusion flags are still needed to read
                // columns back in the order the SELECT listed them.
                if (ExecuteQuery(sql, ref result, setError, trans, true) == 0)
                {
                    // Both flags start true and are set false once any row has been read, so an
                    // empty result leaves the cursor at Eof.
                    retList.Eof = true;
                    retList.Bof = true;
                    while (result.Read())
                    {
                        if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
                        {
                            // num is the zero-based row number; afterwards TotRec is num + 1, e.g.
                            // three rows give num 2 and TotRec 3.
                            num++;
                            for (int c=0;c<result.FieldCount;c++)
                            {
                                foreach (PropertyInfo prop in TablePropertyInfo)
                                {
                                    // Reader columns are matched to properties by the trimmed Name
                                    // attribute with an exact, case-sensitive comparison, so a
                                    // column whose name differs in case matches no property.
                                    if (AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim() == result.GetName(c).Trim())
                                    {
                                            // Only the first row is written into TableRefObj;
                                            // later rows exist only in recordList.
                                            if (num == 0)
                                                prop.SetValue(TableRefObj, result.GetValue(c));
                                        retList.recordList.Add(new CDataCursor.CRecElement() { recNum = num, fieldName = AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim(), value=result.GetValue(c) });
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Each row becomes a fresh DBTableObj whose FieldClass copies carry
                            // the source field's name, type and flags; its dbConnection is not
                            // set.
                            DBTableObj dbtb = new DBTableObj();
                            // readerIndex advances only over non-excluded fields, matching the
                            // order in which the SELECT list was built, so Fields must not change
                            // between building the SQL and reading.
                            int readerIndex = 0;
                            for (int i = 0; i < Fields.Count; i++)
                            {
                                if (!Fields[i].ExcludedFromSelect)
                                {
                                    FieldClass fc = new FieldClass();
                                    fc.Name = Fields[i].Name.ToUpper();
                                    fc.FieldType = Fields[i].FieldType;
                                    fc.IsAutoIncrementable = Fields[i].IsAutoIncrementable;
                                    fc.IsCrypted = Fields[i].IsCrypted;
                                    fc.IsPrimaryKey = Fields[i].IsPrimaryKey;
                                    fc.IsVarChar = Fields[i].IsVarChar;
                                    fc.StringSize = Fields[i].StringSize;
                                    fc.IsBlobFileName = Fields[i].IsBlobFileName;
                                    fc.DisplayName = Fields[i].DisplayName;
                                    fc.IsRequiredField = Fields[i].IsRequiredField;
                                    fc.IsSearchable = Fields[i].IsSearchable;
                                    // A null blob becomes an empty array; any other null takes the
                                    // source field's GetValueDefault; other values are stored with
                                    // the field's IsCrypted flag passed to SetValue.
                                    if (fc.FieldType.ToString().ToLower().Equals("blob"))
                                    {
                                        if (result[readerIndex] == DBNull.Value)
                                            fc.SetValue(new byte[0], false);
                                        else fc.SetValue((byte[])result.GetValue(readerIndex), false);
                                    }
                                    else
                                    {
                                        if (result[readerIndex] == DBNull.Value)
                                            fc.SetValue(Fields[i].GetValueDefault(), false);
                                        else
                                            fc.SetValue(result[readerIndex], fc.IsCrypted);
                                    }
                                    dbtb.Fields.Add(fc);
                                    readerIndex++;
                                }
                            }
                            retList.retList.Add(dbtb);
                        }
                        retList.Bof = false;
                        retList.Eof = false;
                    }
                    if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
                    {
                        retList.TotRec = num + 1;
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select : records found = " + (num + 1).ToString());
                    } else
                    {
                        SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select : records found = " + (retList.retList.Count()).ToString());
                        Trace.WriteLine("DBTableObj - Select : records found = " + (retList.retList.Count()).ToString());
                    }
                    // The reader is closed and disposed, and the exclusions reset, before the
                    // filled cursor is returned.
                    result.Close();
                    result.Dispose();
                    ResetExcludedSelectedFields();
                    return retList;
                }
                else
                {
                    // ExecuteQuery normally leaves its own error text here; the no-records message
                    // is only a fallback.
                    if (String.IsNullOrEmpty(lastExeption))
                        lastExeption = "Nessun record trovato per la selezione immessa.";
                    retList.Bof = true;
                    retList.Eof = true;
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select : record not found");
                    Trace.WriteLine("DBTableObj - Select : record not found");
                    ResetExcludedSelectedFields();
                    return retList;
                }
            }
            catch (Exception ex)
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "Select : no record found, exception = " + ex.Message);
                Trace.WriteLine("DBTableObj - Select : no record found, exception = " + ex.Message);
                retList.Bof = true;
                retList.Eof = true;
                ResetExcludedSelectedFields();
                return retList;
            }
        }

        /// <summary>
        /// Metodo per effettuare una Select di dati sulla tabella impostata e con opzioni
        /// </summary>
        /// <param name="where">Clausole where formattata (senza where)</param>
        /// <param name="setError">True se deve essere inviato OnError</param>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>Una linked list con i dati ritornati in forma di DBTableObj o null se non trova alcunché</returns>
        public List<DBTableObj> Select(string where = null, bool setError = false, IDbTransaction trans = null)
        {
            // Wraps Select2 and returns its retList, or null when no row was read or the query
            // failed. In TablePropertyInfo mode rows go to recordList, so the list returned is
            // empty even when rows were found.
            CDataCursor retList = Select2(where,null,setError,trans);
            if (retList.Eof)
                return null;
            return retList.retList;
        }

        /// <summary>
        /// Metodo per effettuare una Select di dati sulla tabella impostata e con opzioni
        /// </summary>
        /// <param name="select_sql">Statement sql da eseguire</param>
        /// <param name="setError">True se deve essere inviato OnError</param>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>Una linked list con i dati ritornati in forma di DBTableObj o null se non trova alcunché</returns>
        public List<DBTableObj> SelectBySql(string select_sql, bool setError = false, IDbTransaction trans = null)
        {
            // Runs caller-supplied SQL and builds one DBTableObj per row from the non-excluded
            // Fields, reading each column by name through GetOrdinal on the upper-cased field
            // name, so the result must contain every such column, in any order. Returns the list,
            // empty when the query ran but found nothing, or null for empty SQL, a failed query,
            // or any exception such as a missing column.
            lastExeption = "";
            if (String.IsNullOrEmpty(select_sql))
            {
                lastExeption = "Nussuno statament sql impostato.";
                // OnError is raised here only when setError is true, and with a null sender rather
                // than this object.
                if ((setError) && (OnError != null))
                    OnError(null, new OnErrorEventArgs(lastExeption));
                ResetExcludedSelectedFields();
                return null;
            }
            IDataReader result=null;
            List<DBTableObj> retList = null;
            try
            {
                if (ExecuteQuery(select_sql, ref result, setError, trans, true) == 0){
                    retList = new List<DBTableObj>();
                    while (result.Read())
                    {
                        DBTableObj dbtb = new DBTableObj();
                        for (int i = 0; i < Fields.Count; i++)
                        {
                            if (!Fields[i].ExcludedFromSelect)
                            {
                                FieldClass fc = new FieldClass();
                                fc.Name = Fields[i].Name.ToUpper();
                                fc.FieldType = Fields[i].FieldType;
                                fc.IsAutoIncrementable = Fields[i].IsAutoIncrementable;
                                fc.IsCrypted = Fields[i].IsCrypted;
                                fc.IsPrimaryKey = Fields[i].IsPrimaryKey;
                                fc.IsVarChar = Fields[i].IsVarChar;
                                fc.StringSize = Fields[i].StringSize;
                                fc.IsBlobFileName = Fields[i].IsBlobFileName;
                                fc.DisplayName = Fields[i].DisplayName;
                                fc.IsRequiredField = Fields[i].IsRequiredField;
                                fc.IsSearchable = Fields[i].IsSearchable;
                                // DBNull takes the new field's GetValueDefault; any other value
                                // goes to SetValue with the field's IsCrypted flag.
                                if (result.GetValue(result.GetOrdinal(Fields[i].Name.ToUpper())) == DBNull.Value)
                                    fc.SetValue(fc.GetValueDefault(), false);
                                else
                                    fc.SetValue(result.GetValue(result.GetOrdinal(Fields[i].Name.ToUpper())), fc.IsCrypted);
                                dbtb.Fields.Add(fc);
                            }
                        }
                        retList.Add(dbtb);
                        // The row object is disposed right after being added; it stays in the list
                        // with its Fields.
                        dbtb.Dispose();
                        dbtb = null;
                    }
                    result.Close();
                    result.Dispose();
                    result = null;
                    ResetExcludedSelectedFields();
                    return retList;
                }
                else
                {
                    ResetExcludedSelectedFields();
                    if (result != null && (!result.IsClosed))
                        result.Close();
                    lastExeption = "Nessun record trovato per la selezione immessa.";
                    if ((setError) && (OnError != null))
                        OnError(null, new OnErrorEventArgs(lastExeption));
                    return null;
                }
            }
            catch (Exception ex)
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "No record found, exception = " + ex.Message);
                ResetExcludedSelectedFields();
                if (result != null && (!result.IsClosed))
                    result.Close();
                return null;
            }
        }

        /// <summary>
        /// Metodo per effettuare una Select di dati sulla tabella impostata e con opzioni
        /// </summary>
        /// <param name="select_sql">Statement sql da eseguire</param>
        /// <param name="setError">True se deve essere inviato OnError</param>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>Una linked list con i dati ritornati in forma di DBTableObj o null se non trova alcunché</returns>
        public CDataCursor SelectBySql2(string select_sql, bool setError = false, IDbTransaction trans = null)
        {
            // Like SelectBySql but returns a CDataCursor and, in Fields mode, reads columns by
            // position: the SELECT must list the non-excluded fields in Fields order. In
            // TablePropertyInfo mode columns are matched by name, the first row goes into
            // TableRefObj and every row into recordList. Returns null only for empty SQL;
            // otherwise a cursor, with Eof and Bof true when nothing was read.
            lastExeption = "";
            if (String.IsNullOrEmpty(select_sql))
            {
                lastExeption = "Nussuno statament sql impostato.";
                if ((setError) && (OnError != null))
                    OnError(null, new OnErrorEventArgs(lastExeption));
                ResetExcludedSelectedFields();
                return null;
            }
            IDataReader result = null;
            CDataCursor retList = new CDataCursor();
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "SelectBySql sql : " + select_sql);
            try
            {
                if (ExecuteQuery(select_sql, ref result, setError, trans, true) == 0)
                {
                    retList.Eof = true;
                    retList.Bof = true;
                    int num = -1;
                    while (result.Read())
                    {
                        if (TablePropertyInfo != null && TablePropertyInfo.Length > 0)
                        {
                            num++;
                            for (int c = 0; c < result.FieldCount; c++)
                            {
                                foreach (PropertyInfo prop in TablePropertyInfo)
                                {
                                    if (AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim() == result.GetName(c).Trim())
                                    {
                                        if (num == 0)
                                            prop.SetValue(TableRefObj, result.GetValue(c));
                                        retList.recordList.Add(new CDataCursor.CRecElement() { recNum = num, fieldName = AttribUtils.GetAttributeValue(prop, "Name").ToString().Trim(), value = result.GetValue(c) });
                                    }
                                }
                            }
                        }
                        else
                        {
                            DBTableObj dbtb = new DBTableObj();
                            int readerIndex = 0;
                            for (int i = 0; i < Fields.Count; i++)
                            {
                                if (!Fields[i].ExcludedFromSelect)
                                {
                                    FieldClass fc = new FieldClass();
                                    fc.Name = Fields[i].Name.ToUpper();
                                    fc.FieldType = Fields[i].FieldType;
                                    fc.IsAutoIncrementable = Fields[i].IsAutoIncrementable;
                                    fc.IsCrypted = Fields[i].IsCrypted;
                                    fc.IsPrimaryKey = Fields[i].IsPrimaryKey;
                                    fc.IsVarChar = Fields[i].IsVarChar;
                                    fc.StringSize = Fields[i].StringSize;
                                    fc.IsBlobFileName = Fields[i].IsBlobFileName;
                                    fc.DisplayName = Fields[i].DisplayName;
                                    fc.IsRequiredField = Fields[i].IsRequiredField;
                                    fc.IsSearchable = Fields[i].IsSearchable;
                                    if (fc.FieldType.ToString().ToLower().Equals("blob"))
                                    {
                                        if (result[readerIndex] == DBNull.Value)
                                            fc.SetValue(new byte[0], false);
                                        else
                                            fc.SetValue((byte[])result[readerIndex], false);
                                    }
                                    else
                                    {
                                        // Unlike Select2, DBNull is not replaced by a default
                                        // here; it is passed to SetValue as it is.
                                        fc.SetValue(result[readerIndex], fc.IsCrypted);
                                    }
                                    dbtb.Fields.Add(fc);
                                    readerIndex++;
                                }
                            }
                            retList.retList.Add(dbtb);
                        }
                        retList.Bof = false;
                        retList.Eof = false;
                    }
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "SelectBySql : records found = " + (retList.retList.Count()).ToString());
                    result.Close();
                }
                else
                {
                    if (String.IsNullOrEmpty(lastExeption))
                        lastExeption = "Nessun record trovato per la selezione immessa.";
                    retList.Bof = true;
                    retList.Eof = true;
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Select : record not found");

                }
            }
            catch (Exception ex)
            {
                SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "SelectBySql : no record found, exception = " + ex.Message);
                retList.Bof = true;
                retList.Eof = true;
            }
            ResetExcludedSelectedFields();
            return retList;
        }

        /// <summary>
        /// Renders a default for SQL text from a property's FieldType. Numbers use
        /// Convert.ToString, and so the current culture, with 0 for a missing default; string and
        /// text are quoted only for isCreate, e.g. abc gives 'abc'; a DateTime becomes
        /// day-month-year with milliseconds, quoted for isCreate, and empty when missing. A
        /// property without FieldType gives an empty string.
        /// </summary>
        public string GetDefaultValueForSql(PropertyInfo prop, Object DefaultValue = null, bool isCreate = false)
        {
            string retString = "";
            Object objres = AttribUtils.GetAttributeValue(prop, "FieldType");
            if (objres == null)
                return retString;
            objres = (FieldTypeEnum)objres;
            switch (objres.ToString().Trim().ToLower())
            {
                case "float":
                case "double":
                    retString = DefaultValue != null ? Convert.ToString(Convert.ToDouble(DefaultValue)) : "0";
                    break;
                case "integer":
                    retString = DefaultValue != null ? Convert.ToString(Convert.ToInt32(DefaultValue)) : "0";
                    break;
                case "string":
                case "text":
                    retString = DefaultValue != null ? (isCreate ? "'" + Convert.ToString(DefaultValue) + "'" : Convert.ToString(DefaultValue)) : "";
                    break;
                case "blob":
                    // An empty blob: '' in table creation, "" as a value (bound as an empty array).
                    retString = isCreate ? "''" : "";
                    break;
                case "datetime":
                    if (DefaultValue != null)
                        if (isCreate)
                            retString = "'" + Convert.ToDateTime(DefaultValue).ToString("dd-MM-yyyy HH:mm:ss.fff") + "'";
                        else
                            retString = Convert.ToDateTime(DefaultValue).ToString("dd-MM-yyyy HH:mm:ss.fff");
                    break;
            }
            return retString;
        }

        /// <summary>
        /// Metodo per ritornare il valore di un campo specificato
        /// </summary>
        /// <param name="prop">Proprietà del campo</param>
        /// <returns>Un oggetto con il valore, esegue la conversione automatica se il campo era crypted</returns>
        public Object GetValue(PropertyInfo prop, bool IsInternalReq = false)
        {
            // Returns a reflected property's value from TableRefObj for binding. A null value is
            // replaced by GetDefaultValueForSql(prop) with no default, i.e. 0 for numbers and an
            // empty string for text, dates and blobs. Crypted string or text values come back as
            // stored when IsInternalReq is true and through RijndaelAlg.DeCryptData otherwise;
            // blank crypted values give an empty string.
            if (prop.GetValue(TableRefObj) == null)
                return GetDefaultValueForSql(prop);
            // This branch is taken only when the Name attribute itself reads blob, ignoring case,
            // and IsBlobFileName is set; the value is returned as byte[] when the cast works,
            // otherwise as the raw object.
            if ((AttribUtils.GetAttributeValue(prop, "Name").ToString().ToLower().Equals("blob")) && (AttribUtils.CheckAttributeIsSet(prop, typeof(IsBlobFileName))))
            {
                if (prop.GetValue(TableRefObj) != null)
                {
                    try
                    {
                        return (byte[])prop.GetValue(TableRefObj);
                    }
                    catch (Exception)
                    {
                        return prop.GetValue(TableRefObj);
                    }
                }
                else return "";
            }
            else if (AttribUtils.CheckAttributeIsSet(prop, typeof(IsCrypted)))
            {
                if (((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType") == FieldTypeEnum.String) || ((FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType") == FieldTypeEnum.Text))
                {
                    if (prop.GetValue(TableRefObj) == null)
                        return null;
                    if (String.IsNullOrEmpty(Convert.ToString(prop.GetValue(TableRefObj)).Trim()))
                        return "";
                    else
                    {
                        if (IsInternalReq)
                        {
                            return prop.GetValue(TableRefObj);
                        }
                        else
                        {
                            return RijndaelAlg.DeCryptData(Convert.ToString(prop.GetValue(TableRefObj)));
                        }
                    }
                }
                else
                {
                    return prop.GetValue(TableRefObj);
                }
            }
            else
            {
                return prop.GetValue(TableRefObj);
            }
        }

        /// <summary>
        /// Metodo per eseguire una query sul db di tipo No Query (insert, update, delete, create)
        /// </summary>
        /// <param name="sql">statement Sql da eseguire</param>
        /// <param name="setError">True se deve essere inviato OnError</param>
        /// <param name="trans">transazione opzionale</param>
        /// <returns>0 se tutto ok altrimenti negativo. Se trans==null la funzione provvede a committare le modifiche sul db </returns>

        public int ExecuteNoQuery(string sql, bool setError = false, IDbTransaction trans = null)
        {
            // Runs one non-query statement inside a transaction. Returns 0 on success, -1 for
            // empty SQL, -2 when the connection is not open, -99 when an ODBC transaction cannot
            // begin, -3 when a SQLite transaction cannot begin, and -4 when the statement fails. A
            // caller transaction is used but never committed, rolled back or disposed here;
            // otherwise the method's own transaction is committed on success and rolled back on
            // failure.
            lastExeption = "";
            IDbTransaction mytrans = trans;
            IDbCommand mycmd = null;
            if (String.IsNullOrEmpty(sql))
            {
                lastExeption = "Comando sql non impostato.";
                OnErrorEvent(new OnErrorEventArgs(lastExeption));
                return -1;
            }
            if (dbConnection.ConnectionObj.State != ConnectionState.Open)
            {
                lastExeption = "Connessione non impostata o non aperta.";
                OnErrorEvent(new OnErrorEventArgs(lastExeption));
                return -2;
            }
            int dbcIter = 0;
            bool transok = (mytrans != null);
            if (((dbConnection.ConnectionType == DBConnType.SQLite) && (!transok)))
            {
                // SQLite BeginTransaction is tried up to three times in a row, with no pause,
                // while the exception's HResult is 5; any other exception sets the counter to 4
                // and stops at once. Either way an unopened transaction ends in the -3 branch.
                // Example: three failures with HResult 5 leave dbcIter 3 and transok false.
                while ((dbcIter < 3) && (!transok))
                {
                    try
                    {
                        mytrans = ((SQLiteConnection)dbConnection.ConnectionObj).BeginTransaction();
                        transok = true;
                    }
                    catch (Exception ex)
                    {
                        if (ex.HResult == 5)
                            dbcIter++;
                        else
                            dbcIter = 4;
                    }
                }
            }
            else if (((dbConnection.ConnectionType == DBConnType.ODBC) && (!transok)))
            {
                try
                {
                    // ODBC transactions use ReadCommitted isolation and get a single attempt.
                    mytrans = ((OdbcConnection)dbConnection.ConnectionObj).BeginTransaction(System.Data.IsolationLevel.ReadCommitted);
                    transok = true;
                    dbcIter = 0;
                }
                catch (Exception ex)
                {
                    lastExeption = "Transazione non aperta : " + ex.Message;
                    OnErrorEvent(new OnErrorEventArgs(lastExeption));
                    return -99;
                }
            }
            int retval = 0;
            // When transok is true dbcIter is always below 4, since only a failed attempt sets it
            // to 4, so this test passes exactly when a transaction is open.
            if ((transok) && (dbcIter < 4))
            {
                if (dbConnection.ConnectionType == DBConnType.ODBC)
                {
                    mycmd = ((OdbcConnection)dbConnection.ConnectionObj).CreateCommand();
                }
                else if (dbConnection.ConnectionType == DBConnType.SQLite)
                {
                    mycmd = ((SQLiteConnection)dbConnection.ConnectionObj).CreateCommand();
                }
                try
                {
                    mycmd.CommandText = sql;
                    mycmd.Transaction = mytrans;
                    // The affected-row count is only logged; it does not change the return value.
                    int num = mycmd.ExecuteNonQuery();
                    if (trans == null)
                        mytrans.Commit();
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "Record influenzati : " + num.ToString());
                    Trace.WriteLine("DBTableObj - Record influenzati : " + num.ToString());
                }
                catch (Exception ex)
                {
                    // Only the method's own transaction is rolled back; a caller transaction is
                    // left for the caller to end.
                    if (trans == null)
                        mytrans.Rollback();
                    lastExeption = "SQL error : " + ex.Message;
                    OnErrorEvent(new OnErrorEventArgs(lastExeption));
                    retval = -4;
                }
                mycmd.Dispose();
                if (trans == null)
                    mytrans.Dispose();
                return retval;
            }
            else
            {
                lastExeption = "Apertura transazione fallita (Database locked).";
                OnErrorEvent(new OnErrorEventArgs(lastExeption));
                return -3;
            }
        }

        /// <summary>
        /// Metodo per eseguire una query sul db di tipo Query (es. Select)
        /// </summary>
        /// <param name="sql">statement Sql da eseguire</param>
        /// <param name="result">Cursore reader di ritorno</param>
        /// <param name="setError">True se deve essere inviato OnError</param>
        /// <param name="trans">transazione opzionale</param>
        /// <param name="skipResetExcluded">se true non esegue il reset dei campi esclusi dalla select</param>
        /// <returns>0 se tutto ok altrimenti negativo. Se trans==null la funzione provvede a committare le modifiche sul db </returns>
        public int ExecuteQuery(string sql, ref IDataReader result, bool setError = true, IDbTransaction trans = null, bool skipResetExcluded=false)
        {
            // Opens a data reader for sql and returns 0 with result holding it; the caller owns
            // the reader and must close it. A reader already in result is closed first. Returns -1
            // for empty SQL, -2 when the connection is not open and -4 on execution errors,
            // raising OnError in each case. Unless skipResetExcluded is true the select exclusions
            // are reset on every path, so callers that still need them pass true.
            lastExeption = "";
            if (result != null)
                result.Close();
            IDbCommand mycmd = null;
            if (String.IsNullOrEmpty(sql))
            {
                if (!skipResetExcluded)
                    ResetExcludedSelectedFields();
                lastExeption = "Comando sql non impostato.";
                OnErrorEvent(new OnErrorEventArgs(lastExeption));
                return -1;
            }
            if (dbConnection.ConnectionObj.State != ConnectionState.Open)
            {
                if (!skipResetExcluded)
                    ResetExcludedSelectedFields();
                lastExeption = "Connessione non impostata o non aperta.";
                OnErrorEvent(new OnErrorEventArgs(lastExeption));
                return -2;
            }
            int retval = 0;
            if (dbConnection.ConnectionType == DBConnType.ODBC)
            {
                mycmd = ((OdbcConnection)dbConnection.ConnectionObj).CreateCommand();
            } else if (dbConnection.ConnectionType == DBConnType.SQLite)
            {
                mycmd = ((SQLiteConnection)dbConnection.ConnectionObj).CreateCommand();
            }
            try
            {
                mycmd.CommandText = sql;
                // The caller's transaction is attached only when given; otherwise the command runs
                // without one.
                if (trans != null)
                    mycmd.Transaction = trans;
                result = mycmd.ExecuteReader();
                if (!skipResetExcluded)
                    ResetExcludedSelectedFields();
            }
            catch (Exception ex)
            {
                if (!skipResetExcluded)
                    ResetExcludedSelectedFields();
                lastExeption = "SQL error : " + ex.Message;
                OnErrorEvent(new OnErrorEventArgs(lastExeption));
                retval = -4;
            }
            mycmd.Dispose();
            return retval;
        }


        #endregion Metodi pubblici riservati della classe (utilizzati ad esempio da CCursor)

        /// <summary>
        /// Evento generato in caso di operazioni fallite
        /// </summary>
        [Category("AlmeDex"),
        Description("Occurs when an action fail (for all sql command).")]
        public event OnErrorEventHandler OnError;

        /// <summary>
        /// Every error path goes through here: the message is logged at error level and OnError
        /// raised with this object as sender when a handler is attached; the args' constructor has
        /// already traced it and written the error file.
        /// </summary>
        public virtual void OnErrorEvent(OnErrorEventArgs e)
        {
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_ERROR, "OnError : " + e.Message);
            if (OnError != null)
                OnError(this, e);
        }

        /// <summary>
        /// Evento correttamente eseguito
        /// </summary>
        [Category("AlmeDex"),
        Description("Occurs when an action completed (for all sql command).")]
        public event OnCommandCompleteEventHandler OnCommandComplete;

        /// <summary>
        /// Logs at debug level, then raises OnCommandComplete when a handler is attached.
        /// </summary>
        public virtual void OnCommandCompleted(OnCommandCompleteEventArgs e)
        {
            SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.LEV_DEBUG, "OnCommandComplete : " + e.Message);
            if (OnCommandComplete != null)
                OnCommandComplete(this, e);
        }

        /// <summary>
        /// Evento per effettuare controlli sulla tabella
        /// </summary>
        [Category("AlmeDex"),
        Description("Check if the record is present in the table.")]
        public event CheckRecInTableEventHandler CheckRecInTable;


        /// <summary>
        /// Evento per eseguire statement sulla tabella dopo la creazione
        /// </summary>
        [Category("AlmeDex"),
        Description("It allows to manage additional sql statemet after the table creation.")]
        public event OnAfterCreateSQLExecuteEventHandler OnAfterCreateSQLExecute;

        /// <summary>
        /// Disposes the container created by InitializeComponent before the base Component
        /// disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the container that Dispose releases; both constructors call it.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
        }

    }

}
