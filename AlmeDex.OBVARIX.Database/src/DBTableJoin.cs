/*
 * Runs a SELECT written by the caller across several tables and turns each row into a DBTableObj
 * whose fields are named after the joined columns. GetFieldListForSelect builds the column list
 * with aliases of the form TABLENAMEFIELDNAME, and SelectBySql reads columns back by the same
 * aliases, so the SQL should use that list. The query runs through the first table's ExecuteQuery.
 * Every exit from SelectBySql clears the per-table ExcludedFromSelect flags, so an exclusion lasts
 * for one query only. CDataCursor steps through either a list of DBTableObj rows or flat field
 * entries that it copies onto a reference object by reflection.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace AlmeDex.OBVARIX.Database
{
    public partial class DBTableJoin : Component
    {
        /// <summary>
        /// Carries the text of a failure; SelectBySql stores the same text in lastExeption before
        /// raising OnError.
        /// </summary>
        public class OnErrorEventArgs : EventArgs
        {
            public string Message { get; }
            public OnErrorEventArgs(string error)
            {
                Message = error;
            }
        }
        public class OnCommandCompleteEventArgs : EventArgs
        {
            public string Message { get; }
            public OnCommandCompleteEventArgs(string message)
            {
                Message = message;
            }
        }
        public delegate void OnErrorEventHandler(object sender, OnErrorEventArgs e);
        public delegate void OnCommandCompleteEventHandler(object sender, OnCommandCompleteEventArgs e);

        [Description("Occurs when an action fail (for all sql command)."), Category("AlmeDex")]
        public event OnErrorEventHandler OnError;
        [Description("Occurs when an action completed (for all sql command)."), Category("AlmeDex")]
        public event OnCommandCompleteEventHandler OnCommandComplete;

        /// <summary>
        /// A flat copy of every field from every non-null table, named table plus field in upper
        /// case. GetFieldsList fills it.
        /// </summary>
        private Collection<FieldClass> Fields;
        private string lastExeption;
        /// <summary>
        /// Becomes true after the first successful GetFieldsList. Only the constructors set it back
        /// to false, so Fields is not rebuilt when Tables changes later.
        /// </summary>
        private bool isFieldSet;

        private const int MaxArrayFields = 10;

        /// <summary>
        /// Starts with ten null slots. Every loop here skips null entries, so a join can use fewer
        /// tables than slots.
        /// </summary>
        private DBTableObj[] tables = new DBTableObj[MaxArrayFields];

        /// <summary>
        /// The setter can replace the array with one of any length. Code here uses Count(), not
        /// MaxArrayFields, to bound its loops.
        /// </summary>
        [Description("Get or set the table's list"), Category("AlmeDex"), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), EditorBrowsable(EditorBrowsableState.Always)]
        public DBTableObj[] Tables { get => tables; set => tables = value; }

        /// <summary>
        /// Clears the exclusion flags on every table so that fields excluded for one query are
        /// selected again by the next. SelectBySql calls it on every return path.
        /// </summary>
        public void ResetExcludedSelFields()
        {
            if (Tables == null)
            {
                return;
            }
            if (Tables.Count() <= 0)
            {
                return;
            }
            foreach (var tlb in Tables)
            {
                if (tlb != null)
                {
                    tlb.ResetExcludedSelectedFields();
                }
            }
        }

        public DBTableJoin()
        {
            InitializeComponent();

            Fields = new Collection<FieldClass>();
            isFieldSet = false;
        }

        public DBTableJoin(IContainer container)
        {
            container.Add(this);

            InitializeComponent();

            Fields = new Collection<FieldClass>();
            isFieldSet = false;
        }

        /// <summary>
        /// Returns -1 for a zero-length Tables array and 0 otherwise, even when every slot is null
        /// and Fields stays empty.
        /// </summary>
        private int GetFieldsList()
        {
            Fields.Clear();
            if (Tables.Count() <= 0)
            {
                return -1;
            }
            foreach (var tlb in Tables)
            {
                if (tlb != null)
                {
                    foreach (var fld in tlb.Fields)
                    {
                        var covfld = new FieldClass();
                        // Example: table name "orders " and field "id" give "ORDERSID".
                        covfld.Name = tlb.TableName.Trim().ToUpper() + fld.Name.ToUpper();
                        covfld.FieldType = fld.FieldType;
                        covfld.IsAutoIncrementable = fld.IsAutoIncrementable;
                        covfld.IsPrimaryKey = fld.IsPrimaryKey;
                        covfld.IsVarChar = fld.IsVarChar;
                        covfld.StringSize = fld.StringSize;
                        covfld.IsBlobFileName = fld.IsBlobFileName;
                        covfld.IsRequiredField = fld.IsRequiredField;
                        covfld.IsCrypted = fld.IsCrypted;
                        covfld.DisplayName = fld.DisplayName;
                        covfld.IsSearchable = fld.IsSearchable;
                        covfld.IsSearchViewable = fld.IsSearchViewable;

                        Fields.Add(covfld);
                    }
                }
            }
            return 0;
        }
        /// <summary>
        /// Example: table ORDERS with fields ID and QTY gives "ORDERS.ID AS ORDERSID, ORDERS.QTY AS
        /// ORDERSQTY ". Fields marked ExcludedFromSelect are left out, which keeps this list in
        /// step with the columns SelectBySql reads.
        /// </summary>
        public string GetFieldListForSelect()
        {
            string retString = "";
            foreach (var tlb in Tables)
            {
                if(tlb != null)
                {
                    foreach (var fld in tlb.Fields)
                    {
                        if (!fld.ExcludedFromSelect)
                        {
                            retString += tlb.TableName.ToUpper().Trim() + "." + fld.Name.ToUpper().Trim() + " AS " + tlb.TableName.ToUpper().Trim() + fld.Name.ToUpper().Trim() + ", ";
                        }
                    }
                }
            }
            // Drops the final ", " and appends a space. At least one selected field must exist:
            // with none, the length passed to Substring is negative and it throws.
            retString = retString.Substring(0, retString.Length - 2) + " ";
            return retString;
        }

        /// <summary>
        /// Wraps SelectBySql in a cursor over retList. A null result becomes an empty list, so the
        /// cursor starts with Eof set to true when nothing came back.
        /// </summary>
        public CDataCursor SelectBySql2(string select_sql, bool setError = false)
        {
            var ret = SelectBySql(select_sql, setError) ?? new List<DBTableObj>();
            return new CDataCursor() { retList = ret, Eof = ret.Count > 0 ? false : true };
        }

        /// <summary>
        /// Returns null on any failure: empty SQL, no tables, no field list, a nonzero result from
        /// ExecuteQuery, or an exception. When the query succeeds but yields no rows, it returns an
        /// empty list instead. In every case lastExeption holds the reason, and OnError is raised
        /// with a null sender only when setError is true.
        /// </summary>
        public List<DBTableObj> SelectBySql(string select_sql, bool setError = false)
        {
            lastExeption = "";
            if (String.IsNullOrEmpty(select_sql))
            {
                lastExeption = "Nessuno statament sql impostato.";
                if (setError && OnError != null)
                {
                    OnError(null, new OnErrorEventArgs(lastExeption));
                }
                ResetExcludedSelFields();
                return null;
            }
            if (Tables.Count() <= 0)
            {
                lastExeption = "Nessuna tabella impostata per la join.";
                if (setError && OnError != null)
                {
                    OnError(null, new OnErrorEventArgs(lastExeption));
                }
                ResetExcludedSelFields();
                return null;
            }
            // The field list is built only on the first call. A failure here, meaning a
            // zero-length Tables array, ends the call.
            if (!isFieldSet)
            {
                if (GetFieldsList() != 0)
                {
                    lastExeption = "Impossibile generare l'elenco dei campi.";
                    if (setError && OnError != null)
                    {
                        OnError(null, new OnErrorEventArgs(lastExeption));
                    }
                    ResetExcludedSelFields();
                    return null;
                }
                isFieldSet = true;
            }
            System.Data.IDataReader dRead = null;
            try
            {
                // The query always goes through slot 0, so Tables[0] must be non-null. Otherwise
                // the call throws, and the catch below reports it as a query error.
                if (Tables[0].ExecuteQuery(select_sql, ref dRead, setError, null, true) == 0)
                {
                    var ret = new List<DBTableObj>();
                    while (dRead.Read())
                    {
                        // Each row gets a fresh DBTableObj. Its fields follow the order of the
                        // table slots and then each table's field order, and each field carries
                        // copied metadata plus the value read from the row.
                        var newTable = new DBTableObj();
                        for (int i = 0; i < Tables.Count(); i++)
                        {
                            if (Tables[i] != null)
                            {
                                for (int z = 0; z < Tables[i].Fields.Count; z++)
                                {
                                    if (!Tables[i].Fields[z].ExcludedFromSelect)
                                    {
                                        var fld = new FieldClass();
                                        fld.Name = Tables[i].TableName.ToUpper() + Tables[i].Fields[z].Name.ToUpper();
                                        fld.FieldType = Tables[i].Fields[z].FieldType;
                                        fld.IsAutoIncrementable = Tables[i].Fields[z].IsAutoIncrementable;
                                        fld.IsPrimaryKey = Tables[i].Fields[z].IsPrimaryKey;
                                        fld.IsVarChar = Tables[i].Fields[z].IsVarChar;
                                        fld.StringSize = Tables[i].Fields[z].StringSize;
                                        fld.IsBlobFileName = Tables[i].Fields[z].IsBlobFileName;
                                        fld.IsRequiredField = Tables[i].Fields[z].IsRequiredField;
                                        fld.IsCrypted = Tables[i].Fields[z].IsCrypted;
                                        fld.DisplayName = Tables[i].Fields[z].DisplayName;
                                        fld.IsSearchable = Tables[i].Fields[z].IsSearchable;
                                        fld.IsSearchViewable = Tables[i].Fields[z].IsSearchViewable;
                                        // The column is found by the TABLENAMEFIELDNAME alias. If
                                        // the SQL lacks that alias, GetOrdinal throws and the
                                        // catch block ends the whole call. The value is stored
                                        // through FieldClass.SetValue, so that method's null
                                        // handling and length limits apply.
                                        fld.SetValue(dRead.GetValue(dRead.GetOrdinal(Tables[i].TableName.ToUpper() + Tables[i].Fields[z].Name.ToUpper())));
                                        newTable.Fields.Add(fld);
                                    }
                                }
                            }
                        }
                        ret.Add(newTable);
                    }
                    // On success the reader is closed here, before the exclusion flags are reset.
                    dRead.Close();
                    ResetExcludedSelFields();
                    return ret;
                }
                // A nonzero result from ExecuteQuery lands here. It is reported as no record found
                // and returns null.
                ResetExcludedSelFields();
                if (dRead != null && !dRead.IsClosed)
                {
                    dRead.Close();
                }
                lastExeption = "Nessun record trovato per la selezione immessa.";
                if (setError && OnError != null)
                {
                    OnError(null, new OnErrorEventArgs(lastExeption));
                }
                return null;
            }
            catch (Exception ex)
            {
                // Any exception raised while running or reading, including a missing alias column,
                // comes here. The reader is closed if it is still open, and the exception message
                // is appended to the reported text.
                ResetExcludedSelFields();
                if (dRead != null && !dRead.IsClosed)
                {
                    dRead.Close();
                }
                lastExeption = "Errore esecuzione query : " + ex.Message;
                if (setError && OnError != null)
                {
                    OnError(null, new OnErrorEventArgs(lastExeption));
                }
                return null;
            }
        }
    }

    /// <summary>
    /// Works in one of two modes. If recordList has entries, the current record's values are copied
    /// onto TableRefObj and GetCurrentItem returns null. Otherwise ActualIndex indexes retList. In
    /// recordList mode the caller must set TotRec, because only the constructors assign it, and
    /// only to 0.
    /// </summary>
    public class CDataCursor
    {
        public struct CRecElement {
            public int recNum;
            public string fieldName;
            public object value;
        }
        private int ActualIndex;

        private PropertyInfo[] TablePropertyInfo;
        private DBTableObj TableRefObj;
        public List<DBTableObj> retList;
        /// <summary>
        /// Entries must be sorted by ascending recNum, because SetNewRecordValues stops at the
        /// first entry beyond the current record.
        /// </summary>
        public List<CRecElement> recordList;

        public int TotRec;

        public bool Eof;
        public bool Bof;

        #region private method
        /// <summary>
        /// Resets each property to a zero value chosen by the constructor argument of its FieldType
        /// attribute. Numbers get 0, String and Text get "", Blob gets an empty byte array, and
        /// DateTime gets MinValue. Every property in TablePropertyInfo needs that attribute,
        /// because unboxing a null result into the enum throws.
        /// </summary>
        private void ClearObjectField()
        {
            if (TableRefObj == null || TablePropertyInfo == null || TablePropertyInfo.Length == 0)
            {
                return;
            }
            foreach (var prop in TablePropertyInfo)
            {
                FieldTypeEnum fType = (FieldTypeEnum)AttribUtils.GetAttributeValue(prop, "FieldType");
                switch (fType)
                {
                    case FieldTypeEnum.Integer:
                    case FieldTypeEnum.Float:
                    case FieldTypeEnum.Double:
                        prop.SetValue(TableRefObj, 0);
                        break;
                    case FieldTypeEnum.String:
                    case FieldTypeEnum.Text:
                        prop.SetValue(TableRefObj, "");
                        break;
                    case FieldTypeEnum.Blob:
                        prop.SetValue(TableRefObj, new Byte[0]);
                        break;
                    case FieldTypeEnum.DateTime:
                        prop.SetValue(TableRefObj, DateTime.MinValue);
                        break;
                    default:
                        break;
                }
            }
        }
        /// <summary>
        /// Loads record ActualIndex onto the reference object. Example: at ActualIndex 2 with entry
        /// recNums 0,0,1,1,2,2,3, the first four are passed over, both entries with recNum 2 are
        /// applied, and the loop returns at recNum 3. Entries whose value is null or DBNull are
        /// skipped, so those properties keep the values ClearObjectField gave them.
        /// </summary>
        private void SetNewRecordValues()
        {
            if (TableRefObj == null || TablePropertyInfo == null || TablePropertyInfo.Length == 0 || recordList.Count == 0)
            {
                return;
            }

            // cerch tutti i campi per il record corrente e li assegno all'oggetto di riferimento
            for (int i = 0; i < recordList.Count; i++)
            {
                if(recordList[i].recNum > ActualIndex)
                {
                    return;
                }
                if (recordList[i].recNum == ActualIndex)
                {
                    foreach (var prop in TablePropertyInfo)
                    {
                        // An entry's fieldName is matched against the trimmed first argument of
                        // the property's Name attribute. A property without that attribute makes
                        // ToString throw.
                        if(AttribUtils.GetAttributeValue(prop,"Name").ToString().Trim() == recordList[i].fieldName && recordList[i].value != null && recordList[i].value != DBNull.Value)
                        {
                            prop.SetValue(TableRefObj, recordList[i].value);
                        }
                    }
                }
            }
        }
        #endregion
        #region public method
        /// <summary>
        /// In recordList mode this always returns null, since the data sits on the reference
        /// object. Otherwise it returns null for an empty list or an out-of-range index.
        /// </summary>
        public DBTableObj GetCurrentItem()
        {
            if (recordList.Count > 0)
            {
                return null;
            }
            else
            {
                if(retList.Count > 0)
                {
                    if(ActualIndex < 0 || ActualIndex >= retList.Count)
                    {
                        return null;
                    }
                    return retList[ActualIndex];
                }
            }
            return null;
        }
        /// <summary>
        /// In recordList mode the index moves first. Example: with TotRec 3, going from index 1 to
        /// 2 loads record 2 and returns true. The next call sets the index to 3, sets Eof, returns
        /// false, and leaves record 2's values in place. In retList mode the index moves only when
        /// a next item exists. Example: with 3 items at index 2, Eof becomes true and the index
        /// stays 2. A loop should read the current item before calling MoveNext.
        /// </summary>
        public bool MoveNext()
        {
            if (retList.Count <= 0 && recordList.Count <= 0)
            {
                Bof = true;
                Eof = true;
            }
            else
            {
                if (recordList.Count > 0)
                {
                    Eof = false;
                    ActualIndex++;
                    if (ActualIndex > 0 || ActualIndex < this.TotRec)
                    {
                        if(ActualIndex >= this.TotRec)
                        {
                            Eof = true;
                        }
                        else
                        {
                            ClearObjectField();
                            SetNewRecordValues();
                        }
                        Bof = false;
                    }
                    else
                    {
                        Eof = true;
                    }
                    if (!Eof)
                    {
                        Bof = false;
                    }
                }
                else
                {
                    if (retList.Count > 0)
                    {
                        Eof = false;
                        if (ActualIndex > 0 || ActualIndex < retList.Count)
                        {
                            if (ActualIndex >= retList.Count || ActualIndex + 1 >= retList.Count)
                            {
                                Eof = true;
                            }
                        }
                        else
                        {
                            Eof = true;
                        }
                        if (!Eof)
                        {
                            Bof = false;
                            ActualIndex++;
                        }
                    }
                }
            }
            return !Eof;
        }
        /// <summary>
        /// In recordList mode, stepping below 0 puts the index back to 0 and sets Bof without
        /// reloading, so record 0's values stay. In retList mode the index drops only when index
        /// minus 1 is at least 0. Example: at index 0, the call sets Bof and returns false.
        /// </summary>
        public bool MovePrev()
        {
            if (retList.Count <= 0 && recordList.Count <= 0)
            {
                Bof = true;
                Eof = true;
            }
            else
            {
                if (recordList.Count > 0)
                {
                    Bof = false;
                    ActualIndex--;
                    if (ActualIndex > 0 || ActualIndex < this.TotRec)
                    {
                        if (ActualIndex < 0)
                        {
                            ActualIndex = 0;
                            Bof = true;
                        }
                        else
                        {
                            ClearObjectField();
                            SetNewRecordValues();
                            Bof = false;
                        }
                    }
                    else
                    {
                        Eof = true;
                    }
                    if (!Bof)
                    {
                        Eof = false;
                    }
                }
                else
                {
                    if (retList.Count > 0)
                    {
                        Bof = false;
                        if (ActualIndex > 0 || ActualIndex < retList.Count)
                        {
                            if (ActualIndex < 0 || ActualIndex - 1 < 0)
                            {
                                Bof = true;
                            }
                        }
                        else
                        {
                            Bof = true;
                        }
                        if (!Bof)
                        {
                            Eof = false;
                            ActualIndex--;
                        }
                    }
                }
            }
            return !Bof;
        }
        /// <summary>
        /// Moves to index 0, reloads record 0 in recordList mode, and clears both flags. It returns
        /// false only when both lists are empty.
        /// </summary>
        public bool Firts()
        {
            if (retList.Count <= 0 && recordList.Count <= 0)
            {
                Eof = true;
                Bof = true;
                return false;
            }
            ActualIndex = 0;
            if (recordList.Count > 0)
            {
                ClearObjectField();
                SetNewRecordValues();
            }
            Eof = false;
            Bof = false;
            return true;
        }
        /// <summary>
        /// In recordList mode the last record is taken as TotRec minus 1, not recordList.Count, so
        /// TotRec must already count the records.
        /// </summary>
        public bool Last()
        {
            if (retList.Count <= 0 && recordList.Count <= 0)
            {
                Eof = true;
                Bof = true;
                return false;
            }
            if (recordList.Count > 0)
            {
                this.ActualIndex = this.TotRec - 1;
                ClearObjectField();
                SetNewRecordValues();
            }
            else
            {
                if (retList.Count > 0)
                {
                    ActualIndex = retList.Count - 1;
                }
            }
            Eof = false;
            Bof = false;
            return true;
        }
        #endregion
        /// <summary>
        /// With no reference object, the recordList-mode helpers return at once, so this form suits
        /// retList use.
        /// </summary>
        public CDataCursor()
        {
            ActualIndex = 0;
            TotRec = 0;
            retList = new List<DBTableObj>();
            recordList = new List<CRecElement>();
            TableRefObj = null;
            TablePropertyInfo = null;
            Eof = true;
        }
        /// <summary>
        /// Nothing is copied onto tableRefObj here. Once recordList and TotRec are filled, Firts
        /// loads record 0, whereas a first MoveNext goes straight to record 1.
        /// </summary>
        public CDataCursor(DBTableObj tableRefObj, PropertyInfo[] tablePropertyInfo)
        {
            ActualIndex = 0;
            TotRec = 0;
            retList = new List<DBTableObj>();
            recordList = new List<CRecElement>();
            TableRefObj = tableRefObj;
            TablePropertyInfo = tablePropertyInfo;
            Eof = true;
        }
    }
}
