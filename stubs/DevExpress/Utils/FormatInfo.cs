// Stands in for DevExpress (DevExpress.Utils.FormatInfo): a format type and string, applied with string.Format rules.
using System;

namespace DevExpress.Utils
{
    public class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; } = "";

        /// <summary>The text of a value under this format (its plain text when no format applies).</summary>
        public string GetDisplayText(object value)
        {
            if (value == null || value is DBNull) return "";
            if (FormatType == FormatType.None || string.IsNullOrEmpty(FormatString)) return value.ToString();
            string format = FormatString.Contains("{") ? FormatString : "{0:" + FormatString + "}";
            return string.Format(format, value);
        }
    }
}
