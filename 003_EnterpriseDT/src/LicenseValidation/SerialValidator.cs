namespace LicenseValidation;

using System;
using System.Text;
using System.Runtime.CompilerServices;
using System.Collections;

/// <summary>
/// Validates license keys and extracts their feature flags and expiry dates.
/// </summary>
internal class SerialValidator
{
    /// <summary>
    /// Offset mixed into the running checksum by ParseDate and DecodeFlags; a key only decodes
    /// correctly with the offset it was built for.
    /// </summary>
    internal static int BaseOffset = 0;

    /// <summary>
    /// Offset used by the Alt variants, so one key cannot decode under both offsets.
    /// </summary>
    internal static int AltOffset = 7;

    /// <summary>
    /// Decodes the feature flags of a license key, using the alternative offset
    /// </summary>
    /// <param name="name">The name (owner) of the key</param>
    /// <param name="key">The license key</param>
    /// <returns>An array of booleans representing the decoded flags</returns>
    [MethodImpl(MethodImplOptions.NoInlining)]
    internal bool[] DecodeFlagsAlt(string name, string key)
    {
        return DecodeFlagsCore(name, key, AltOffset);
    }

    /// <summary>
    /// Decodes the feature flags of a license key, using the base offset
    /// </summary>
    /// <param name="name">The name (owner) of the key</param>
    /// <param name="key">The license key</param>
    /// <returns>An array of booleans representing the decoded flags</returns>
    [MethodImpl(MethodImplOptions.NoInlining)]
    internal bool[] DecodeFlags(string name, string key)
    {
        return DecodeFlagsCore(name, key, BaseOffset);
    }

    /// <summary>
    /// Throws on a short name or a wrong digit count rather than returning an empty array.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    private bool[] DecodeFlagsCore(string name, string key, int v)
    {
        // The name must have at least as many characters as there are check positions in the key.
        if (name.Length < oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR)
        {
            throw new EnterpriseDT.Util.License.NORREMEXLicenseException("License key is invalid");
        }

        // Key must only consist of digits, remove all that are not.
        StringBuilder ek = new StringBuilder();
        // Separators and any other non-digits are dropped, so keys with or without dashes decode
        // the same.
        for (int n = 0; n < key.Length; n++)
        {
            char c = key[n];
            if (c >= '0' && c <= '9')
                ek.Append(c);
        }

        // Key must be correct length
        if (ek.Length != oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR + oetLHN1dUj3xnjbK59.LicenseSpec.wkNMsxj8Rj + oetLHN1dUj3xnjbK59.LicenseSpec.nIBM9uSLGw / oetLHN1dUj3xnjbK59.LicenseSpec.kYtMENF23F)
            throw new EnterpriseDT.Util.License.NORREMEXLicenseException("License key is invalid");

        // The running sum starts at the offset and grows by every raw digit, so each decoded digit
        // depends on all earlier ones.
        int sum = v;
        int i = 0;
        // The header digits are only summed here, not checked; ParseDateCore does the checking.
        for (; i < oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR + oetLHN1dUj3xnjbK59.LicenseSpec.wkNMsxj8Rj; i++)
        {
            sum += ek[i] - '0';
        }

        IList ar = new ArrayList();
        // i continues from the end of the header, so only the trailing flag digits are decoded.
        for (; i < ek.Length; i++)
        {
            char dig = (char)(ek[i] - '0');
            // restore correct digit: 0 <= input[i] <= 9, 0 <= sum <= 9
            int pd;
            // Adds 10 until pd is at least sum, so that (pd - sum) % 10 is a digit in 0..9. For
            // example, dig 3 with sum 15 gives pd 23 and rd 8.
            for (pd = dig; pd - sum < 0; pd += 10)
                ;
            int rd = (pd - sum) % 10;
            // The raw digit is added, not the restored one, to match how the key was built.
            sum += dig;
            // unpack bits into bool array
            for (int j = 0; j < oetLHN1dUj3xnjbK59.LicenseSpec.kYtMENF23F; j++)
                ar.Add((rd & (1 << j)) != 0);
        }
        // Each flag digit yields one bool per bit, least significant bit first, so the length is
        // the digit count times the bits per digit.
        bool[] res = new bool[ar.Count];
        for (int k = 0; k < ar.Count; k++)
        {
            res[k] = (bool)ar[k];
        }
        return res;
    }


    /// <summary>
    /// Determines the expiry date of a license key, using the alternative offset
    /// </summary>
    /// <param name="name">The name (owner) of the key</param>
    /// <param name="key">The license key</param>
    /// <returns>Expiry date if valid key, DateTime.MaxValue if good for ever, DateTime.MinValue if invalid key</returns>
    [MethodImpl(MethodImplOptions.NoInlining)]
    internal DateTime ParseDateAlt(string name, string key)
    {
        return ParseDateCore(name, key, AltOffset);
    }


    /// <summary>
    /// Determines the expiry date of a license key, using the base offset
    /// </summary>
    /// <param name="name">The name (owner) of the key</param>
    /// <param name="key">The license key</param>
    /// <returns>Expiry date if valid key, DateTime.MaxValue if good for ever, DateTime.MinValue if invalid key</returns>
    [MethodImpl(MethodImplOptions.NoInlining)]
    internal DateTime ParseDate(string name, string key)
    {
        return ParseDateCore(name, key, BaseOffset);
    }

    /// <summary>
    /// Returns DateTime.MinValue for any invalid key, and never throws on a bad format.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    private DateTime ParseDateCore(string name, string key, int pos)
    {
        if (name.Length < oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR)
            return DateTime.MinValue;

        // Key must only consist of digits, remove all that are not.
        StringBuilder ek = new StringBuilder(key.Length);
        for (int i = 0; i < key.Length; i++)
        {
            char c = key[i];
            if (c >= '0' && c <= '9')
                ek.Append(c);
        }

        // Key must be correct length
        if (ek.Length != oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR + oetLHN1dUj3xnjbK59.LicenseSpec.wkNMsxj8Rj + oetLHN1dUj3xnjbK59.LicenseSpec.nIBM9uSLGw / oetLHN1dUj3xnjbK59.LicenseSpec.kYtMENF23F)
            return DateTime.MinValue;

        // Check checkbytes and restore the date digits
        StringBuilder ek2 = new StringBuilder();
        int sum = pos;
        for (int i = 0; i < oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR + oetLHN1dUj3xnjbK59.LicenseSpec.wkNMsxj8Rj; i++)
        {
            int cb = (ek[i] - '0');
            // Even positions hold encoded date digits. Odd positions are check digits tied to the
            // name.
            if ((i % 2 == 0) && ((i % 2) < oetLHN1dUj3xnjbK59.LicenseSpec.axEMjy1LVR))
            {
                int pd;
                // This is the same modular un-shift as in DecodeFlagsCore: it restores a date
                // digit in 0..9.
                for (pd = cb; pd - sum < 0; pd += 10)
                    ;
                ek2.Append((pd - sum) % 10);
            }
            else if ((i % 2 < oetLHN1dUj3xnjbK59.LicenseSpec.wkNMsxj8Rj) && ((name[i / 2] + sum) % 10) != cb)
                return DateTime.MinValue;
            // The raw digit is added whether it was a date digit or a check digit.
            sum += cb;
        }

        try
        {
            // ..and a year of 99 means good for ever

            if (ek2.ToString().EndsWith("99"))
            {
                // A year of 99 means the key is good for ever.
                return DateTime.MaxValue;
            }
            // Inserts "20" before the year digits, turning a two-digit year into a four-digit year
            // in the 2000s.
            ek2.Insert(4, "20");
            // .... and parse.
            return DateTime.ParseExact(ek2.ToString(), oetLHN1dUj3xnjbK59.LicenseSpec.kPpMdLbTJF, null);
        }
        catch (FormatException)
        {
            // Digits that pass the checks but do not form a real date are treated as an invalid
            // key.
            return DateTime.MinValue;
        }
    }
}
