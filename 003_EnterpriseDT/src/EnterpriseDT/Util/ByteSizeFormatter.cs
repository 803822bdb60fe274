// Missing core of 003, written from its callers (FTPFileListItem, the file lists and the transfer
// status bar): EnterpriseDT.Util.ByteSizeFormatter, which shows a byte count for people.
using System;
using System.Globalization;

namespace EnterpriseDT.Util
{
    public class ByteSizeFormatter
    {
        private static readonly string[] units = { "KB", "MB", "GB", "TB" };

        /// <summary>"512 B" below 1 KB, else the size in the largest unit that keeps it at 1 or more, to one decimal ("1.5 MB").</summary>
        public static string Format(long size)
        {
            if (size < 1024)
            {
                return size.ToString(CultureInfo.CurrentCulture) + " B";
            }
            double value = size;
            int unit = -1;
            while (value >= 1024 && unit < units.Length - 1)
            {
                value /= 1024;
                unit++;
            }
            return value.ToString("0.#", CultureInfo.CurrentCulture) + " " + units[unit];
        }
    }
}
