/*
 * Decodes an expiry date and a list of boolean flags from the digits of a key, checked against a
 * name. Both paths keep only the key's digits and require an exact digit count. They then walk the
 * digits with a running seed that starts at 0 or 7 and grows by each raw digit, so every decoded
 * digit depends on all the digits before it. ParseDate reads the leading digits and checks some of
 * them against name. GetFlags folds those same leading digits into the seed and turns each
 * trailing digit into bits. ParseDate reports failure with DateTime.MinValue; GetFlags throws.
 */
namespace LicenseKeyDecoding
{
	using System;
	using System.Text;
	using System.Collections;
	
	internal class KeyDateDecoder
	{
		/// <summary>
		/// Starting seed values; the Seed7 and Seed0 entry points differ only in which one they
		/// pass, so a key decodes correctly under just one of them.
		/// </summary>
		internal static int ChecksumSeedSeven = 7;
		internal static int ChecksumSeedZero = 0;
		
		internal System.DateTime ParseDateSeed7(System.String name, System.String key)
		{
			return ParseDate(name, key, LicenseKeyDecoding.KeyDateDecoder.ChecksumSeedSeven);
		}
		
		internal System.DateTime ParseDateSeed0(System.String name, System.String key)
		{
			return ParseDate(name, key, LicenseKeyDecoding.KeyDateDecoder.ChecksumSeedZero);
		}
		
		private System.DateTime ParseDate(System.String name, System.String key, int initialSeed)
		{
			
			// A shorter name cannot supply a character for each check position; MinValue is the
			// single failure value for every case in ParseDate.
			if (name.Length < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG)
			{
				return System.DateTime.MinValue;
			}
			
			// Grab digits for decoding
			System.Text.StringBuilder digits = new System.Text.StringBuilder(key.Length);
			int index;
			// Non-digit characters are skipped, so "12-34 56" yields "123456".
			for (index = 0; index < key.Length; index++)
			{
				char ch = key[index];
				if (ch >= '0' && ch <= '9')
				{
					digits.Append(ch);
				}
			}
			
			// Check length
			if (digits.Length != oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG + oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.dcSEYIAdxU + oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.JAcE99f1w6 / oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.CYlEVtfJar)
			{
				// The digit count must equal H4bEaoDuyG + dcSEYIAdxU + JAcE99f1w6 / CYlEVtfJar
				// exactly, with integer division; any other count fails.
				return System.DateTime.MinValue;
			}
			
			// Start decode
			System.Text.StringBuilder decoded = new System.Text.StringBuilder();
			int seed = initialSeed;
			for (index = 0; index < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG + oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.dcSEYIAdxU; index++)
			{
				char digit = (char) (digits.ToString()[index] - '0');
				
				// Even digits in key
				if (index % 2 == 0 && index % 2 < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG)
				{
					// It's a data digit
					int value = digit;
					// Adding tens until the difference is non-negative makes this a mod-10
					// subtraction even when seed is large; e.g. digit 3 with seed 7 gives 13, and
					// (13 - 7) % 10 = 6.
					while (value - seed < 0)
						value += 10;
					decoded.Append((value - seed) % 10);
				}
				// Odd digits in key
				else if (index % 2 < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.dcSEYIAdxU)
				{
					// It's a check digit
					if ((name[index / 2] + seed) % 10 != digit)
					{
						// A check digit must equal (character code of name[index / 2] + seed) mod
						// 10, so a changed name or a changed earlier digit breaks the check.
						return System.DateTime.MinValue;
					}
				}
				// The seed grows by the raw key digit, not the decoded value, at every position.
				seed += digit;
			}
			
			// Decode done - now convert to date
			try
			{
				// A decoded value ending in "99" stands for no expiry, and MaxValue is returned
				// without parsing.
				if (decoded.ToString().EndsWith("99"))
				{
					return System.DateTime.MaxValue;
				}
				// "20" goes in at offset 4 before parsing with the format in xEIErek75g; digits
				// that do not form a valid date raise FormatException, which becomes MinValue.
				decoded.Insert(4, "20");
				return System.DateTime.ParseExact(decoded.ToString(), oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.xEIErek75g, null);
			}
			catch (System.FormatException)
			{
				return System.DateTime.MinValue;
			}
		}
		
		
		
		internal System.Boolean[] GetFlagsSeed7(System.String name, System.String key)
		{
			return GetFlags(name, key, LicenseKeyDecoding.KeyDateDecoder.ChecksumSeedSeven);
		}
		
		internal System.Boolean[] GetFlagsSeed0(System.String name, System.String key)
		{
			return GetFlags(name, key, LicenseKeyDecoding.KeyDateDecoder.ChecksumSeedZero);
		}
		
		private System.Boolean[] GetFlags(System.String name, System.String key, int initialSeed)
		{
			// Unlike ParseDate, each failure here throws NORREMEXLicenseException with the same
			// generic message.
			if (name.Length < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG)
			{
				System.Text.StringBuilder message = new System.Text.StringBuilder("Name must be > ").Append(oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG).Append(" chars");
				throw new EnterpriseDT.Util.License.NORREMEXLicenseException("License key is invalid");
			}
			
			// Grab digits for decoding
			System.Text.StringBuilder digits = new System.Text.StringBuilder();
			int seed, index;
			
			for (index = 0; index < key.Length; index++)
			{
				char ch = key[index];
				if (ch >= '0' && ch <= '9')
				{
					digits.Append(ch);
				}
			}
			
			// Check length
			if (digits.Length != oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG + oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.dcSEYIAdxU + oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.JAcE99f1w6 / oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.CYlEVtfJar)
			{
				throw new EnterpriseDT.Util.License.NORREMEXLicenseException("License key is invalid");
			}
			
			// Generate "seed" for check digits
			seed = initialSeed;
			// Summing the leading digits reproduces the seed that ParseDate holds after its loop,
			// so the flag digits continue the same seed chain.
			for (index = 0; index < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.H4bEaoDuyG + oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.dcSEYIAdxU; index++)
			{
				seed += digits[index] - '0';
			}
			
			// Start decode
			IList bits = new System.Collections.ArrayList();
			for (; index < digits.Length; index++)
			{
				char digit = (char) (digits[index] - '0');
				int value = digit;
				while (value - seed < 0)
					value += 10;
				// The same mod-10 subtraction as in ParseDate; the raw digit is then added to the
				// seed for the next one.
				int decodedValue = (value - seed) % 10;
				seed += digit;
				
				for (int bit = 0; bit < oPn9CHEU4q4oC6Z3Ndc.DateKeyConstants.CYlEVtfJar; bit++)
				{
					// Each decoded digit adds CYlEVtfJar flags, lowest bit first; a decoded 5
					// starts with true, false, true.
					bits.Add(((decodedValue & (1 << bit)) != 0));
				}
			}
			
			// Convert decoded array into bool[]
			System.Boolean[] flags = new System.Boolean[bits.Count];
			// The result length is the number of trailing digits times CYlEVtfJar.
			for (int position = 0; position < bits.Count; position++)
			{
				flags[position] = (System.Boolean) bits[position];
			}
			return flags;
		}
	}
}
