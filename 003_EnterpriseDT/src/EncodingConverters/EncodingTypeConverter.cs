/*
 * Lets an Encoding property be shown and edited as text. ConvertFrom and ConvertTo share the same
 * logic and ignore the requested destination type.
 */
namespace EncodingConverters
{
    using System;
    using System.ComponentModel;
    using System.Globalization;
    using System.Text;

    internal class EncodingTypeConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return ((sourceType == typeof(string)) || (sourceType == typeof(Encoding)));
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            return ((destinationType == typeof(string)) || (destinationType == typeof(Encoding)));
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // Both conversion directions share one body: a string becomes an Encoding and an
            // Encoding becomes its web name.
            if (value is string)
            {
                // An empty name maps to ASCII instead of being looked up.
                if (string.IsNullOrEmpty((string) value))
                {
                    return Encoding.ASCII;
                }
                // GetEncoding takes a name such as "utf-8". An unknown name throws, and nothing
                // here catches it.
                return Encoding.GetEncoding((string) value);
            }
            if (value == null)
            {
                // A null value becomes an empty string, which converts back to ASCII.
                return "";
            }
            // Any other value is cast to Encoding, so Encoding.UTF8 gives "utf-8".
            return ((Encoding) value).WebName;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (value is string)
            {
                if (string.IsNullOrEmpty((string) value))
                {
                    return Encoding.ASCII;
                }
                return Encoding.GetEncoding((string) value);
            }
            if (value == null)
            {
                return "";
            }
            return ((Encoding) value).WebName;
        }
    }
}
