/*
 * Writes text to a StreamWriter in fixed-width lines, and exposes a 15-byte constant prefix that
 * the static constructor builds once.
 */
using System;
using System.IO;

namespace Pem
{
    internal class PemWriter
    {
        static PemWriter()
        {
            Sha1DigestInfoPrefix = new System.Byte[15]
            {
                0x30, 0x21, 0x30, 0x09, 0x06, 0x05, 0x2B, 0x0E, 0x03, 0x02,
                0x1A, 0x05, 0x00, 0x04, 0x14
            };
        }

        internal static readonly System.Byte[] Sha1DigestInfoPrefix;

        /// <summary>
        /// Breaks text into 70-character lines. With continuation set, each non-final line holds 69
        /// characters plus a backslash, and pos-- makes that step advance 69. For example, 150
        /// characters give lines of 70, 70 and 10 without continuation, or 69, 69 and 12 with it.
        /// Empty text writes nothing.
        /// </summary>
        internal static void WriteBase64Lines(System.IO.StreamWriter writer, System.String text, System.Boolean continuation)
        {
            System.Char[] chars = text.ToCharArray();
            for (System.Int32 pos = 0; pos < chars.Length; pos += 70)
            {
                if (70 >= (chars.Length - pos))
                {
                    writer.WriteLine(chars, pos, (chars.Length - pos));
                }
                else if (continuation)
                {
                    writer.Write(chars, pos, 69);
                    writer.WriteLine('\\');
                    pos--;
                }
                else
                {
                    writer.WriteLine(chars, pos, 70);
                }
            }
        }
    }
}
