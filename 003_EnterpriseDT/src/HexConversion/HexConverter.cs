using System;
using System.Text;

namespace HexConversion
{
    /// <summary>
    /// A utility class handling hex byte stream to string.
    /// </summary>
    internal class HexConverter
    {
        /// <summary>
        /// Encode a byte array to hex string
        /// </summary>
        public static string ToHex(byte[] bytes)
        {
            var sb = new StringBuilder();
            // Two uppercase digits per byte, e.g. {0x0A, 0xFF} gives "0AFF".
            for (var i = 0; i < bytes.Length; i++)
            {
                sb.Append(bytes[i].ToString("X2"));
            }
            return sb.ToString();
        }

        /// <summary>
        /// Encode a portion of a byte array to hex string.
        /// </summary>
        public static string ToHexSegment(byte[] bytes, int start, int count)
        {
            var sb = new StringBuilder();
            // The caller must keep start + count within the array, or indexing throws.
            for (var i = start; i < (start + count); i++) sb.Append(bytes[i].ToString("X2"));
            return sb.ToString();
        }

        /// <summary>
        /// Decode a well formed hex string to a byte array.
        /// </summary>
        public static byte[] FromHex(string hex)
        {
            var length = hex.Length;
            // Rounds up so an odd-length string still fits, e.g. 3 digits need 2 bytes.
            var bytes = new byte[(length + 1) / 2];
            var offset = 0;
            var j = 0;
            // An odd leading digit stands alone as the first byte, e.g. "ABC" gives {0x0A, 0xBC}.
            if ((length % 2) == 1)
                bytes[j++] = (byte)HexDigitValue(hex[offset++]);

            while (offset < length)
                bytes[j++] = (byte)((HexDigitValue(hex[offset++]) << 4) | HexDigitValue(hex[offset++]));
            return bytes;
        }

        /// <summary>
        /// Decode an Ascii char to a hex char, 'a' => 10
        /// </summary>
        public static int HexDigitValue(char digit)
        {
            if (digit >= '0' && digit <= '9') return digit - '0';
            if (digit >= 'A' && digit <= 'F') return digit - 'A' + 10;
            if (digit >= 'a' && digit <= 'f') return digit - 'a' + 10;
            // Any character outside 0-9, A-F and a-f is rejected, so decoding fails on spaces or
            // separators.
            throw new ArgumentException("invalid hex digit '" + digit + "'");
        }

    }
}
