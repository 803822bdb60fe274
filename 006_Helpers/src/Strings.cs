using System;
using System.Text.RegularExpressions;
namespace Helpers
{
    public class Strings
    {
        public Strings()
        {

        }
        public class Version
        {
            /// <summary>
            /// Method to compare two versions formatted as (major).(minor).(build).(revision) or similar
            /// </summary>
            /// <param name="version1">First version for comparison, must be in the form of numbers separated by periods</param>
            /// <param name="version2">Second version for comparison, must be in the form of numbers separated by periods</param>
            /// <returns>-1 if version1 is less than version2, 0 if version1 is equal to version2, 1 if version1 is greater than version2</returns>
            public static int Compare(string version1, string version2)
            {
                // Validation allows only digit groups separated by single dots. "1..2", "1.", ""
                // and "v1" all throw. A null argument makes Regex.IsMatch throw
                // ArgumentNullException.
                if (!Regex.IsMatch(version1, @"^\d+(\.\d+)*$"))
                {
                    throw new Exception(
                        string.Format("Version compare failed. Parameter 1 '{0}' is not a valid version number.",
                                      version1));
                }

                if (!Regex.IsMatch(version2, @"^\d+(\.\d+)*$"))
                {
                    throw new Exception(
                        string.Format("Version compare failed. Parameter 2 '{0}' is not a valid version number.",
                                      version2));
                }

                // Each match is one dotted part, in order.
                MatchCollection v1 = Regex.Matches(version1, "[\\d]+");
                MatchCollection v2 = Regex.Matches(version2, "[\\d]+");

                for (int i = 0; i < Math.Min(v1.Count, v2.Count); i++)
                {
                    string s1 = v1[i].Value;
                    string s2 = v2[i].Value;

                    //pad parts with zeros so string comparison will work
                    int length = Math.Max(s1.Length, s2.Length);
                    // Padding makes an ordinal-length string compare act numerically: "9" and "10"
                    // become "09" and "10", so 9 < 10.
                    s1 = s1.PadLeft(length, '0');
                    s2 = s2.PadLeft(length, '0');

                    //compare the two substrings
                    int c = String.Compare(s1, s2);
                    // String.Compare may return any nonzero sign value, not strictly -1 or 1, so
                    // callers should test the sign.
                    if (0 != c)
                        return c;
                }

                //all substrings that could be compared are equal
                if (v1.Count == v2.Count)
                    return 0;
                // A longer version with an equal prefix is greater, so "1.0" < "1.0.0" even though
                // the extra part is zero.
                return v1.Count > v2.Count ? 1 : -1;
            }
        }
    }
}
