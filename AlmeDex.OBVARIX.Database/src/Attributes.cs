/*
 * Declares attributes that annotate properties with field metadata: a stored name, a field type, a
 * default value, a string size and a display name, plus marker attributes whose presence alone
 * flags a property. Each is limited to properties and may appear at most once per property; valued
 * attributes keep their constructor argument in a public field.
 */
using System;

namespace AlmeDex.OBVARIX.Database
{
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class Name : System.Attribute
    {
        /// <summary>
        /// Initialized to empty, but the constructor always overwrites it, so a null argument
        /// leaves it null.
        /// </summary>
        public string NameValue = "";
        public Name(string value)
        {
            NameValue = value;
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class FieldType : System.Attribute
    {
        public FieldTypeEnum NameFieldType;
        public FieldType(FieldTypeEnum value)
        {
            NameFieldType = value;
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class DefaultFieldValue : System.Attribute
    {
        /// <summary>
        /// The initial 0 is always replaced by the constructor argument, so a default of null stays
        /// null rather than falling back to 0.
        /// </summary>
        public object TheDefaultValue = 0;
        public DefaultFieldValue(object value)
        {
            TheDefaultValue = value;
        }
    }
    /// <summary>
    /// Marker attribute with no fields; like the other parameterless attributes below, it carries
    /// meaning only by being present on a property.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsAutoIncrementable : System.Attribute
    {
        public IsAutoIncrementable()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsPrimaryKey : System.Attribute
    {
        public IsPrimaryKey()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsVarChar : System.Attribute
    {
        public IsVarChar()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsBlobFileName : System.Attribute
    {
        public IsBlobFileName()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsRequiredField : System.Attribute
    {
        public IsRequiredField()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class StringSize : System.Attribute
    {
        /// <summary>
        /// Stored as passed, without any range check, so zero or negative sizes are accepted.
        /// </summary>
        public int SizeValue;
        public StringSize(int value)
        {
            SizeValue = value;
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class DisplayName : System.Attribute
    {
        public string DisplayNameValue = "";
        public DisplayName(string value)
        {
            DisplayNameValue = value;
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsCrypted : System.Attribute
    {
        public IsCrypted()
        {
        }
    }

    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsSearchable : System.Attribute
    {
        public IsSearchable()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsSearchViewable : System.Attribute
    {
        public IsSearchViewable()
        {
        }
    }
}
