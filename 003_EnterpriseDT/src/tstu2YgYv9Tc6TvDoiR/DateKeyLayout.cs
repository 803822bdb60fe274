/*
 * Holds fixed layout values: a month count, three gap sizes and the ddMMyyyy date format string.
 */
namespace tstu2YgYv9Tc6TvDoiR {
   internal class DateKeyLayout {
	internal static readonly int MonthCount = 12;

	internal static readonly int FirstGap = 3;

	internal static readonly int SecondGap = 5;

	internal static readonly int ThirdGap = 6;

	internal static readonly string DateFormat = "ddMMyyyy";
}
}
