/*
 * Holds fixed calendar counts and a date format string, all assigned once in the static
 * constructor.
 */
using System;


namespace Formatting
{
	internal class DateFormatConstants
	{
		internal static readonly int MonthsInYear;
		internal static readonly int MonthsInQuarter;
		internal static readonly int ShortLength;
		internal static readonly int HalfYearMonths;
		internal static readonly String DateFormat;

		static DateFormatConstants()
		{
			MonthsInYear = 12;
			MonthsInQuarter = 3;
			ShortLength = 5;
			HalfYearMonths = 6;
			// Two-digit day, two-digit month, four-digit year, no separators.
			DateFormat = "ddMMyyyy";
		}
	}
}
