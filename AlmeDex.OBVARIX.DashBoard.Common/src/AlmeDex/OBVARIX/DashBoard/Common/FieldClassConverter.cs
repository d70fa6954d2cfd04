using System;
using System.ComponentModel;
using System.Globalization;
using AlmeDex.OBVARIX.Database;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>
    /// Reads a FieldClass from the text that DataModule.resx keeps for each column, for example
    /// "Name=CODICE; FieldType=Integer; IsRequiredField=true": each pair sets the FieldClass
    /// property of that name. The resource reader asks for it when the designer calls
    /// resources.GetObject, and gives a new FieldClass on each call.
    /// </summary>
    public class FieldClassConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (!(value is string text))
                return base.ConvertFrom(context, culture, value);

            FieldClass field = new FieldClass();
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(typeof(FieldClass));
            foreach (string pair in text.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] nameValue = pair.Split(new[] { '=' }, 2);
                PropertyDescriptor property = properties[nameValue[0].Trim()];
                if (property == null || nameValue.Length < 2)
                    throw new FormatException("FieldClass: '" + pair.Trim() + "' is not a property=value pair");
                property.SetValue(field, property.Converter.ConvertFromInvariantString(nameValue[1].Trim()));
            }
            return field;
        }
    }

    public partial class DataModule
    {
        /// <summary>Lets the resource reader turn DataModule.resx's column text into FieldClass objects.</summary>
        static DataModule()
        {
            TypeDescriptor.AddAttributes(typeof(FieldClass), new TypeConverterAttribute(typeof(FieldClassConverter)));
        }
    }
}
