/*
 * TypeConverter that masks passwords for display. Any non-empty string converts to a fixed row of
 * asterisks, and null or empty converts to "". ConvertFrom returns the input unchanged, so the
 * real text is kept.
 */
using System;
using System.Globalization;
using System.ComponentModel;

namespace PasswordConversion
{
	internal class PasswordConverter : TypeConverter
	{
		public const string MaskedValue = "**********";

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return sourceType == typeof(string);
		}

		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			return destinationType == typeof(string);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			return value;
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			// A non-null value that is not a string makes this cast throw.
			if(value != null && ((string)value).Length > 0) 
				return MaskedValue;
			return "";
		}
	}
}
