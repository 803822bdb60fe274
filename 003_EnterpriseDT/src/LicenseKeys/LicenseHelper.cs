/*
 * Converts between a licensed product, its key name and a three-flag array. FlagsFromProductKey
 * sets flags 1 and 2 from the key name and stores the caller's flag in slot 0. ProductFromFlags
 * reads only slots 1 and 2, and ProductKeyName maps a product back to its key name, so key, flags
 * and product can be translated in either direction.
 */
using System;
using System.Security.Cryptography;
using EnterpriseDT.Util.License;
using System.Runtime.CompilerServices;

namespace LicenseKeys
{
	/// <summary>
	/// Helper class with license-related functionality.
	/// </summary>
	internal class LicenseHelper
	{
		internal static readonly string ProRouteKeyName = "melbetra";

		internal static readonly string ExpressKeyName = "zalvotroexpress";

		internal static readonly string CompactKeyName = "zalvotrocompact";

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static NorremexProduct ProductFromFlags(bool[] flags)
		{
			// Both flags set or both clear yield MelbeTra, only flag 1 yields ZalvoTroExpress, and
			// only flag 2 yields ZalvoTroCompact; for example, { x, true, false } gives
			// ZalvoTroExpress.
			if (flags[1] && flags[2])
			{
				return NorremexProduct.MelbeTra;
			}
			if (!flags[1] && !flags[2])
			{
				return NorremexProduct.MelbeTra;
			}
			if (flags[1] && !flags[2])
			{
				return NorremexProduct.ZalvoTroExpress;
			}
			if (!flags[1] && flags[2])
			{
				return NorremexProduct.ZalvoTroCompact;
			}
			throw new ApplicationException("Failed to obtain product name from license key (invalid flags)");
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static string ProductKeyName(NorremexProduct product)
		{
			if (product.Equals(NorremexProduct.MelbeTra))
			{
				return ProRouteKeyName;
			}
			if (product.Equals(NorremexProduct.ZalvoTroExpress))
			{
				return ExpressKeyName;
			}
			if (product.Equals(NorremexProduct.ZalvoTroCompact))
			{
				return CompactKeyName;
			}
			// Returns null for any product other than the three handled above.
			return null;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool[] FlagsFromProductKey(string productKey, bool firstFlag)
		{
			bool[] array = new bool[3];
			array[0] = firstFlag;
			// The comparison is ordinal and case-sensitive, so a key that differs only in case
			// falls through to the exception.
			if (productKey == ProRouteKeyName)
			{
				array[1] = true;
				array[2] = true;
			}
			else if (productKey == ExpressKeyName)
			{
				array[1] = true;
				array[2] = false;
			}
			else
			{
				if (!(productKey == CompactKeyName))
				{
					throw new ApplicationException("Unknown product '" + productKey + "'");
				}
				array[1] = false;
				array[2] = true;
			}
			return array;
		}
	}
}
