/*
 * Masks a password in property displays: entered text is kept as the value, while any non-empty
 * value is shown as a fixed row of asterisks.
 */
namespace PasswordMasking
{
    using System;
    using System.ComponentModel;
    using System.Globalization;

    internal class PasswordMaskConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return (sourceType == typeof(string));
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            return (destinationType == typeof(string));
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // Typed text is stored unchanged, so the real password stays the property value.
            return value;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // The mask has a fixed length, so it never shows how long the password is; null or
            // empty values show blank.
            if ((value != null) && (((string) value).Length > 0))
            {
                return "**********";
            }
            return "";
        }
    }
}
