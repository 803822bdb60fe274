namespace App.Converters {
    using System;
    using System.ComponentModel;
    using System.Globalization;
    
    /// <summary>
    /// Type converter that masks a non-empty password when it is displayed.
    /// </summary>
    class MaskedPasswordConverter : TypeConverter {
        /// <summary>
        /// The same fixed mask is shown for every non-empty password, so the display never reveals
        /// its length.
        /// </summary>
        public const string MaskedValue = "**********";

        public MaskedPasswordConverter () {
        }

        /// <summary>
        /// <para>
        /// Overrides the parent's implementation to allow conversion
        /// from a String
        /// </para>
        /// </summary>
        /// <param name="context">ignored</param>
        /// <param name="sourceType">the source type</param>
        /// <returns>true if the source type is String</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) {
            // Only strings can be converted from, so the property can be edited as text.
            return sourceType == typeof(string);
        }

        /// <summary>
        /// <para>
        /// Overrides the parent's implementation to allow the conversion
        /// to the String type
        /// </para>
        /// </summary>
        /// <param name="context">ignored</param>
        /// <param name="destinationType">the desitination type</param>
        /// <returns>true if the destination type is String</returns>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) {
            return destinationType == typeof(string);
        }

        /// <summary>
        /// <para>
        /// Overrides the parent's implementation to allow the conversion
        /// from a String
        /// </para>
        /// </summary>
        /// <param name="context">ignored</param>
        /// <param name="culture">ignored</param>
        /// <param name="value">the value to convert</param>
        /// <returns>the value unchanged</returns>
        public override object ConvertFrom (ITypeDescriptorContext context, CultureInfo culture, object value) {
            // Strings are passed through unchanged; a value equal to MaskedValue is not recognised
            // and is returned like any other.
            return value;
        }

        /// <summary>
        /// <para>
        /// Overrides the parent's implementation to convert the value
        /// to a masked String.
        /// </para>
        /// </summary>
        /// <param name="context">ignored</param>
        /// <param name="culture">ignored</param>
        /// <param name="value">the password string</param>
        /// <param name="destinationType">ignored</param>
        /// <returns>the mask if the value is a non-empty string,
        /// otherwise an empty string
        /// </returns>
        public override object ConvertTo (ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            // Null and the empty string both display as "". A non-string value throws
            // InvalidCastException from the cast, and destinationType is not checked.
            if ((value != null) && (((string)value).Length > 0))
                return MaskedValue;
            else
                return "";
        }
    }
}
