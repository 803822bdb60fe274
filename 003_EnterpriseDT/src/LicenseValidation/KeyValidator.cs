/*
 * Reads an expiry date and a set of boolean flags out of a license key tied to a user name. Both
 * decoders keep only the key's decimal digits, require an exact digit count, and run a rolling
 * checksum that starts at a seed and adds each raw digit in turn. The primary and secondary entry
 * points differ only in which seed they pass.
 */
using System;
using System.Collections;
using System.Text;
using EnterpriseDT.Util.License;
using System.Runtime.CompilerServices;
namespace LicenseValidation
{
	internal class KeyValidator
	{
		/// <summary>
		/// Starting checksum values shared by every instance; changing them changes which keys
		/// later calls accept.
		/// </summary>
		internal static int SecondarySeed = 0;
		internal static int PrimarySeed = 7;

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal DateTime GetPrimaryDate(string userName, string licenseKey)
		{
			return this.DecodeDate(userName, licenseKey, KeyValidator.PrimarySeed);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal DateTime GetSecondaryDate(string userName, string licenseKey)
		{
			return this.DecodeDate(userName, licenseKey, KeyValidator.SecondarySeed);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private DateTime DecodeDate(string userName, string licenseKey, int seed)
		{
			if (userName.Length < LicenseRules.KeyFormat.MinNameLength)
			{
				return DateTime.MinValue;
			}
			StringBuilder digits = new StringBuilder(licenseKey.Length);
			for (int i = 0; i < licenseKey.Length; i++)
			{
				char ch = licenseKey[i];
				if (ch >= '0' && ch <= '9')
				{
					digits.Append(ch);
				}
			}
			// Letters and separators are ignored, but the number of digits is fixed; any other
			// count gives MinValue.
			if (digits.Length != LicenseRules.KeyFormat.MinNameLength + LicenseRules.KeyFormat.CheckDigitCount + LicenseRules.KeyFormat.FlagCount / LicenseRules.KeyFormat.BitsPerDigit)
			{
				return DateTime.MinValue;
			}
			StringBuilder dateDigits = new StringBuilder();
			int checksum = seed;
			for (int i = 0; i < LicenseRules.KeyFormat.MinNameLength + LicenseRules.KeyFormat.CheckDigitCount; i++)
			{
				char digit = (char)(digits.ToString()[i] - '0');
				// Even positions carry date digits, which are decoded against the running
				// checksum.
				if (i % 2 == 0 && i % 2 < LicenseRules.KeyFormat.MinNameLength)
				{
					int val = (int)digit;
					// Adds 10 until the difference is non-negative, giving (digit - checksum) mod
					// 10; for example digit 3 with checksum 7 becomes 13 - 7 = 6.
					for (; val - checksum < 0; val += 10)
					{
					}
					dateDigits.Append((val - checksum) % 10);
				}
				else if (i % 2 < LicenseRules.KeyFormat.CheckDigitCount && (userName[i / 2] + checksum) % 10 != (int)digit)
				{
					return DateTime.MinValue;
				}
				// The raw digit, not the decoded one, feeds the checksum, so each position depends
				// on every digit before it.
				checksum += (int)digit;
			}
			try
			{
				// A date ending in "99" is read as never expiring.
				if (dateDigits.ToString().EndsWith("99"))
				{
					return DateTime.MaxValue;
				}
				// Inserts "20" at index 4 before parsing; any parse failure falls through to
				// MinValue.
				dateDigits.Insert(4, "20");
				return DateTime.ParseExact(dateDigits.ToString(), LicenseRules.KeyFormat.DateFormat, null);
			}
			catch (FormatException)
			{
			}
			return DateTime.MinValue;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal bool[] GetPrimaryFlags(string userName, string licenseKey)
		{
			return this.DecodeFlags(userName, licenseKey, KeyValidator.PrimarySeed);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal bool[] GetSecondaryFlags(string userName, string licenseKey)
		{
			return this.DecodeFlags(userName, licenseKey, KeyValidator.SecondarySeed);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private bool[] DecodeFlags(string userName, string licenseKey, int seed)
		{
			if (userName.Length < LicenseRules.KeyFormat.MinNameLength)
			{
				// Unlike DecodeDate, a bad name or key throws here instead of returning a
				// sentinel.
				throw new NORREMEXLicenseException("License key is invalid");
			}
			StringBuilder digits = new StringBuilder();
			for (int i = 0; i < licenseKey.Length; i++)
			{
				char ch = licenseKey[i];
				if (ch >= '0' && ch <= '9')
				{
					digits.Append(ch);
				}
			}
			if (digits.Length != LicenseRules.KeyFormat.MinNameLength + LicenseRules.KeyFormat.CheckDigitCount + LicenseRules.KeyFormat.FlagCount / LicenseRules.KeyFormat.BitsPerDigit)
			{
				throw new NORREMEXLicenseException("License key is invalid");
			}
			int checksum = seed;
			int j;
			// Only accumulates the checksum over the leading digits without checking them, so flag
			// decoding resumes with the same checksum that date decoding would reach.
			for (j = 0; j < LicenseRules.KeyFormat.MinNameLength + LicenseRules.KeyFormat.CheckDigitCount; j++)
			{
				checksum += (int)(digits[j] - '0');
			}
			IList flags = new ArrayList();
			while (j < digits.Length)
			{
				int val = (int)((char)(digits[j] - '0'));
				int shifted = val;
				while (shifted - checksum < 0)
				{
					shifted += 10;
				}
				int value = (shifted - checksum) % 10;
				checksum += val;
				for (int k = 0; k < LicenseRules.KeyFormat.BitsPerDigit; k++)
				{
					// Least significant bit first; for example value 5 with 3 bits per digit gives
					// true, false, true.
					flags.Add((value & 1 << k) != 0);
				}
				j++;
			}
			bool[] result = new bool[flags.Count];
			for (int k = 0; k < flags.Count; k++)
			{
				result[k] = (bool)flags[k];
			}
			return result;
		}
	}
}
