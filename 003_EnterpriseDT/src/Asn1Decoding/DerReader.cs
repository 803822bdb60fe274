using System;
using System.IO;

namespace Asn1Decoding
{
    /// <summary>
    /// A buffer that provides various ways of reading data at a read index,
    /// and informs of the buffer's current state.
    /// </summary>
    internal class DerReader
    {
        private byte[] buffer;

        private int index;

        /// <summary>
        /// Constructs a new buffer wrapping the supplied array
        /// </summary>
        /// <param name="data"> the array to wrap </param>
        public DerReader(byte[] data)
        {
            buffer = data;
            index = 0;
        }

        /// <summary>
        /// Asserts next octet is of a value
        /// </summary>
        /// <param name="expected"> value to assert </param>
        public void ExpectByte(int expected)
        {
            int value = ReadByte();
            if (value != expected)
            {
                // Both values are shown in hex without a 0x prefix, for example 30 for 48.
                throw new System.IO.IOException("Assertion failed, next byte value is " + System.Convert.ToString(value, 16) + " instead of asserted " + Convert.ToString(expected, 16));
            }
        }
        /// <summary>
        /// Gets all bytes from the current index to the end of the buffer,
        /// the index is not moved
        /// </summary>
        /// <returns> all bytes from and with current index as byte[] </returns>
        public byte[] ReadRemaining()
        {
            // At the end of the buffer this yields an empty array rather than throwing.
            int length = buffer.Length - index;
            byte[] dst = new byte[length];
            System.Array.Copy(buffer, index, dst, 0, length);
            return dst;
        }
        /// <summary>
        /// reads next byte from the buffer
        /// the index is moved forwards 1 byte
        /// </summary>
        /// <returns>  the 8 bits of the next byte as an int </returns>
        public int ReadByte()
        {
            // The & 0xff keeps the result in 0..255, since a cast byte never carries a sign here;
            // reading past the end throws IndexOutOfRangeException, not IOException.
            return buffer[index++] & 0xff;
        }
        /// <summary>
        /// Returns the next byte without moving the index
        /// </summary>
        public int PeekByte()
        {
            // Unlike ReadByte, this checks the bound first so the caller gets IOException.
            if (index >= buffer.Length)
            {
                throw new System.IO.IOException("No more data available to peek");
            }
            return buffer[index] & 0xff;
        }

        /// <summary>
        /// Reads a BER encoded length followed by that many bytes
        /// </summary>
        /// <returns> the bytes following the length, moving the reader index
        /// past them. </returns>
        public byte[] ReadLengthPrefixedBytes()
        {
            int length = ReadLength();
            return ReadBytes(length);
        }
        /// <summary>
        /// Length is encoded BER, with this scheme
        /// all left bits in byte except the most significant bit is reserved
        /// for the length of the complete BER package - this function
        /// will take the value/term from the current index, interpret that
        /// as a length according to BER and return the length as an int
        /// </summary>
        /// <returns> decoded BER length as int
        ///
        /// </returns>
        public int ReadLength()
        {
            int i = buffer[index++] & 0xff;
            // Short form: with the top bit clear the byte itself is the length, 0 to 127.
            if ((i & 0x80) != 0)
            {
                int len = 0;
                // Long form: the low seven bits give how many length bytes follow, big-endian. For
                // 0x82 0x01 0x00 two bytes follow and the length is 256.
                for (int n = i & 0x7f; n > 0; n--)
                {
                    // Four or more length bytes can shift into the sign bit or drop high bits;
                    // ReadBytes then rejects a negative or oversized result.
                    len <<= 8;
                    len |= buffer[this.index++] & 0xff;
                }
                return len;
            }
            return i;
        }

        internal byte[] ReadBytes(int length)
        {
            // Checked before allocating so a bad decoded length fails with IOException instead of
            // a huge array or a partial copy.
            if (length < 0 || length > buffer.Length - index)
            {
                throw new System.IO.IOException("Invalid length " + length + ", only " + (buffer.Length - index) + " bytes available");
            }
            byte[] destBytes = new byte[length];
            System.Array.Copy(buffer, index, destBytes, 0, length);
            this.index += length;
            return destBytes;
        }
        /// <summary>
        /// returns true if the buffer's current index
        /// is less than the size of the buffer
        /// </summary>
        /// <returns> true if there is still data to read
        /// </returns>
        public bool HasMoreData()
        {
            return index < buffer.Length;
        }
    }
}
