using AlmeDex.OBVARIX.Rijndael;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text;
using System.ComponentModel;

namespace AlmeDex.OBVARIX.Database
{
    [Serializable()]
    public class CIndexDef
    {
        //nome e ordinamento del campo per la definizinoe di un indice
        public string Name { get; set; }
        public OrderType Ordering { get; set; }

        public CIndexDef()
        {
        }
        public CIndexDef(string name, OrderType ordering)
        {
            Name = name;
            Ordering = ordering;
        }
    }

    [Serializable()]
    public class CTableIndex
    {
        //nome dell'indice che viene creato in automatico in fase di creazione della tabella
        public string Name { get; set; }
        //step a cui appartiene l'indice
        public int UpdStep { get; set; }
        //Collezione dei campi che compongono l'indice
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), EditorBrowsable(EditorBrowsableState.Always)]
        public Collection<CIndexDef> Fields { get => fields; set => fields = value; }

        private Collection<CIndexDef> fields = new Collection<CIndexDef>();
    
        public CTableIndex()
        {
        }
        /// <summary>
        /// Copies the items into Fields. A null list throws.
        /// </summary>
        public CTableIndex(string name, int updSetp, List<CIndexDef> fields)
        {
            Name = name;
            UpdStep = updSetp;
            foreach (var item in fields)
            {
                Fields.Add(item);
            }
        }
    }

    [Serializable()]
    public class FieldClass
    {
        public string Name { get; set; }
        private object FieldValue { get; set; }
        public FieldTypeEnum FieldType { get; set; }
        public int StringSize { get; set; }
        public bool IsAutoIncrementable { get; set; }
        public bool IsPrimaryKey { get; set; }
        public bool IsVarChar { get; set; }
        public bool IsBlobFileName { get; set; }
        /// <summary>
        /// Specifica se il campo è un campo obligatorio, cioè che non deve essere lasciato vuoto
        /// </summary>
        public bool IsRequiredField { get; set; }
        /// <summary>
        /// Conterrà il nome da mostrare nella form di modifica o in quelle generiche
        /// </summary>
        public string DisplayName { get; set; }
        /// <summary>
        /// Specifica se il compo deve essere cryptato o no
        /// </summary>
        public bool IsCrypted { get; set; }
        /// <summary>
        /// Specifca se il campo può essere considerato parte integrante per costruire la frse di ricerca
        /// </summary>
        public bool IsSearchable { get; set; }
        /// <summary>
        /// Specidica se il campo può essere visualizzato o meno nel form di livello zero della ricerca
        /// </summary>
        public bool IsSearchViewable { get; set; }
        /// <summary>
        /// Specifica se è stata impostata una nuova valore rispetto a quello di default
        /// </summary>
        public bool IsSetNewValue { get; set; }
        /// <summary>
        /// Forza l'esclusione dalla query di select di questo campo anche se fa parte di un record estratto
        /// </summary>
        [DefaultValue(false)]
        public bool ExcludedFromSelect { get; set; }
        /// <summary>
        /// Specifica se il compo deve essere aggiornato con la data corrente quando viene creato il record nella tabella
        /// </summary>
        public bool IsForceDefaultDT { get; set; }
        /// <summary>
        /// Specifica il valore di default del campo
        /// </summary>
        [Bindable(true)]
        [TypeConverter(typeof(StringConverter)), DefaultValue(null)]
        public object DefaultValue { get; set; }
        /// <summary>
        /// A quale step di aggiornamento appartiene: in fase di creazione della tabella le colonne create si riferiscono alla step indicato 
        /// </summary>
        [DefaultValue(0)]
        public int UpdRelStep { get; set; }

        public FieldClass()
        {
        }

        public FieldClass(string _Name, object _FieldValue, FieldTypeEnum _FieldType, int _StringSize, bool _IsAutoIncrementable, bool _IsPrimaryKey, bool _IsVarChar, bool _IsBlobFileName, bool _IsRequiredField, string _DisplayName, bool _IsCrypted, bool _IsSearchable, bool _IsSearchViewable, bool _IsSetNewValue, bool _IsForceDefaultDT,bool _ExcludedFromSelect, object _DefaultValue, int updRelStep = 0)
        {
            Name = _Name;
            FieldValue = _FieldValue;
            FieldType = _FieldType;
            StringSize = _StringSize;
            IsAutoIncrementable = _IsAutoIncrementable;
            IsPrimaryKey = _IsPrimaryKey;
            IsVarChar = _IsVarChar;
            IsBlobFileName = _IsBlobFileName;
            IsRequiredField = _IsRequiredField;
            DisplayName = _DisplayName;
            IsCrypted = _IsCrypted;
            IsSearchable = _IsSearchable;
            IsSearchViewable = _IsSearchViewable;
            IsSetNewValue = _IsSetNewValue;
            IsForceDefaultDT = _IsForceDefaultDT;
            this.ExcludedFromSelect = _ExcludedFromSelect;
            this.DefaultValue = _DefaultValue;
            this.UpdRelStep = updRelStep;
        }
        /// <summary>
        /// Crypted String/Text values are encrypted unless IsInternal is true, which marks the
        /// value as already encrypted. For crypted fields the length check applies to the
        /// ciphertext, and the plaintext is shortened until its ciphertext fits. Other strings
        /// longer than StringSize keep StringSize-1 characters: size 10 with a
        /// 12-character input keeps 9. Null becomes "" for strings and 0 for Double/Float, and
        /// other types are stored as given. IsSetNewValue is always set to true.
        /// </summary>
        public void SetValue(object value, bool IsInternal = false) 
        {
            if (this.IsCrypted)
            {
                if(this.FieldType == FieldTypeEnum.String || this.FieldType == FieldTypeEnum.Text)
                {
                    if (value != null)
                    {
                        string plain = Convert.ToString(value);
                        string strSet = IsInternal ? plain : RijndaelAlg.EncryptData(plain);
                        while (!IsInternal && strSet.Length > this.StringSize && plain.Length > 0)
                        {
                            plain = plain.Substring(0, plain.Length - 1);
                            strSet = RijndaelAlg.EncryptData(plain);
                        }
                        if (strSet.Length > this.StringSize)
                        {
                            this.FieldValue = strSet.Substring(0, this.StringSize - 1);
                        }
                        else
                        {
                            this.FieldValue = strSet;
                        }
                    }
                    else
                    {
                        this.FieldValue = "";
                    }
                    this.IsSetNewValue = true;
                    return;
                }
            }
            // Plain Text fields are not length-limited. Only String is truncated here.
            if(this.FieldType == FieldTypeEnum.String)
            {
                if(value != null)
                {
                    if(Convert.ToString(value).Length > this.StringSize)
                    {
                        this.FieldValue = Convert.ToString(value).Substring(0, this.StringSize - 1);
                    }
                    else
                    {
                        this.FieldValue = value;
                    }
                }
                else
                {
                    this.FieldValue = "";
                }
            }
            else
            {
                if(this.FieldType == FieldTypeEnum.Double || this.FieldType == FieldTypeEnum.Float)
                {
                    if(value != null)
                    {
                        this.FieldValue = value;
                    }
                    else
                    {
                        this.FieldValue = 0;
                    }
                }
                else
                {
                    this.FieldValue = value;
                }
            }
            this.IsSetNewValue = true;
        }

        /// <summary>
        /// Matches on the lowercased enum member name, so renaming a FieldTypeEnum member silently
        /// falls to null. Blob gets "" here, not a byte array.
        /// </summary>
        public object GetValueDefault()
        {
            object retValue = null;
            switch (this.FieldType.ToString().ToLower())
            {
                case "float":
                case "double":
                case "integer":
                    retValue = 0;
                    break;
                case "string":
                case "text":
                case "blob":
                    retValue = "";
                    break;
                case "datetime":
                    retValue = DateTime.MinValue;
                    break;
                default:
                    break;
            }
            return retValue;
        }
        /// <summary>
        /// Returns SQL text for DefaultValue. With isCreate, strings and dates are quoted for use
        /// in table creation. Numbers convert with the current culture. A DateTime with no default
        /// yields "". Blob yields an empty blob: '' with isCreate, else "" (bound as an empty array).
        /// </summary>
        public string GetDefaultValueForSql(bool isCreate = false)
        {
            string retValue = "";
            switch (this.FieldType.ToString().ToLower())
            {
                case "float":
                case "double":
                    if (DefaultValue != null)
                    {
                        retValue = Convert.ToString(Convert.ToDouble(DefaultValue));
                    }
                    else
                    {
                        retValue = "0";
                    }
                    break;
                case "integer":
                    if (DefaultValue != null)
                    {
                        retValue = Convert.ToString(Convert.ToInt32(DefaultValue));
                    }
                    else
                    {
                        retValue = "0";
                    }
                    break;
                case "string":
                case "text":
                    if (DefaultValue != null)
                    {
                        retValue = isCreate ? ("'" + Convert.ToString(DefaultValue) + "'") : Convert.ToString(DefaultValue);
                    }
                    else
                    {
                        retValue = "";
                    }
                    break;
                case "blob":
                    retValue = isCreate ? "''" : "";
                    break;
                case "datetime":
                    if(DefaultValue != null)
                    {
                        retValue = isCreate ? "'" + Convert.ToDateTime(DefaultValue).ToString("dd-MM-yyyy HH:mm:ss.fff") + "'" : Convert.ToDateTime(DefaultValue).ToString("dd-MM-yyyy HH:mm:ss.fff");
                    }
                    break;
                default:
                    break;
            }
            return retValue;
        }
        /// <summary>
        /// A null stored value returns the SQL default string, so a numeric field gives "0" as a
        /// string. Crypted String/Text values are decrypted unless IsInternalReq is true, and blank
        /// values return "".
        /// </summary>
        public object GetValue(bool IsInternalReq = false) 
        {
            if(FieldValue == null)
            {
                return GetDefaultValueForSql();
            }
            if (this.FieldType.ToString().ToLower().Equals("blob") && !this.IsBlobFileName)
            {
                if(FieldValue != null)
                {
                    try
                    {
                        return FieldValue;
                    }
                    catch (Exception)
                    {
                        return FieldValue;
                    }
                }
                else
                {
                    return "";
                }
            }
            else
            {
                if(this.IsCrypted)
                {
                    if(this.FieldType == FieldTypeEnum.String || this.FieldType == FieldTypeEnum.Text)
                    {
                        if (FieldValue == null)
                        {
                            return null;
                        }
                        if (String.IsNullOrEmpty(Convert.ToString(FieldValue).Trim()))
                        {
                            return "";
                        }
                        if (IsInternalReq) 
                        {
                            return FieldValue;
                        }
                        return RijndaelAlg.DeCryptData(Convert.ToString(FieldValue).Trim());
                    }
                }
                return FieldValue;
            }
        }

        /// <summary>
        /// FieldValue must be a byte[] for non-file blobs, or the cast throws.
        /// </summary>
        public object GetValueBlobToStr()
        {
            if (this.FieldType.ToString().ToLower().Equals("blob") && !this.IsBlobFileName)
            {
                return System.Text.Encoding.UTF8.GetString((byte[])this.FieldValue);
            }
            else
            {
                return FieldValue;
            }
        }
    }
}
