// Stands in for DevExpress (DevExpress.XtraEditors.Mask): the input mask of a text editor. A Numeric mask lets only
// digits, sign and separators be typed, and the typed text comes back as a number; the other kinds are kept and not
// enforced.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace DevExpress.XtraEditors.Mask
{
    public enum MaskType { None, Numeric, DateTime, DateTimeAdvancingCaret, RegEx, Regular, Simple, Custom }
    public enum AutoCompleteType { Default, None, Strong, Optimistic }

    public class MaskProperties
    {
        public MaskType MaskType { get; set; }
        public string EditMask { get; set; } = "";
        public AutoCompleteType AutoComplete { get; set; }
        public bool BeepOnError { get; set; }
        public bool UseMaskAsDisplayFormat { get; set; }
        public bool IgnoreMaskBlank { get; set; } = true;
        public bool ShowPlaceHolders { get; set; } = true;
        public bool SaveLiteral { get; set; } = true;

        /// <summary>True when a typed character is refused by the mask.</summary>
        internal bool Refuses(char c)
        {
            if (MaskType != MaskType.Numeric || char.IsControl(c) || char.IsDigit(c)) return false;
            var nf = CultureInfo.CurrentCulture.NumberFormat;
            return !(c == '-' || nf.NumberDecimalSeparator.IndexOf(c) >= 0 || nf.NumberGroupSeparator.IndexOf(c) >= 0);
        }

        /// <summary>The value that typed text stands for: under a Numeric mask the number (0 for no number), of the
        /// numeric type of the value the editor held (decimal when it held none; one too big for it keeps the value
        /// held), else the text itself.</summary>
        internal object ValueOf(string text, object held)
        {
            if (MaskType != MaskType.Numeric) return text;
            decimal number;
            decimal.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out number);
            var type = held == null ? TypeCode.Empty : Type.GetTypeCode(held.GetType());
            if (type < TypeCode.SByte || type > TypeCode.Decimal) return number;
            try { return Convert.ChangeType(number, type, CultureInfo.CurrentCulture); }
            catch (OverflowException) { return held; }
        }
    }
}
