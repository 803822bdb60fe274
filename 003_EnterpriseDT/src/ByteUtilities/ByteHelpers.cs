/*
 * Converts unsigned 32-bit integers to and from four bytes in little- or big-endian order, XORs
 * one byte range into another, and compares two byte ranges byte by byte. The methods share no
 * state and work only on the arrays and offsets the caller passes.
 */
namespace ByteUtilities
{
	internal class ByteHelpers
	{
		internal static uint ReadUInt32LittleEndian(byte[] buffer, int offset)
		{
			// The byte at offset is the lowest, so bytes 01 02 03 04 give 0x04030201.
			return (uint)(buffer[offset] | buffer[offset + 1] << 8 | buffer[offset + 2] << 16 | buffer[offset + 3] << 24);
		}

		internal static void WriteUInt32LittleEndian(uint value, byte[] buffer, int offset)
		{
			buffer[offset] = (byte)(value & 255u);
			buffer[offset + 1] = (byte)(value >> 8 & 255u);
			buffer[offset + 2] = (byte)(value >> 16 & 255u);
			buffer[offset + 3] = (byte)(value >> 24 & 255u);
		}

		internal static uint ReadUInt32BigEndian(byte[] buffer, int offset)
		{
			// The byte at offset is the highest, so bytes 01 02 03 04 give 0x01020304.
			return (uint)buffer[offset] << 24 | (uint)buffer[offset + 1] << 16 | (uint)buffer[offset + 2] << 8 | (uint)buffer[offset + 3];
		}

		internal static void WriteUInt32BigEndian(uint value, byte[] buffer, int offset)
		{
			buffer[offset] = (byte)(value >> 24 & 255u);
			buffer[offset + 1] = (byte)(value >> 16 & 255u);
			buffer[offset + 2] = (byte)(value >> 8 & 255u);
			buffer[offset + 3] = (byte)(value & 255u);
		}

		internal static void XorBuffer(byte[] source, int sourceOffset, int count, byte[] target, int targetOffset)
		{
			while (count > 0)
			{
				// Target is changed in place; a count of zero or less leaves it untouched.
				target[targetOffset++] ^= source[sourceOffset++];
				count--;
			}
		}

		public static int CompareBytes(byte[] first, int firstOffset, byte[] second, int secondOffset, int length)
		{
			// The first differing byte decides, compared as unsigned values; a zero length returns
			// 0.
			for (int i = 0; i < length; i++)
			{
				byte left = first[firstOffset + i];
				byte right = second[secondOffset + i];
				if (left < right)
				{
					return -1;
				}
				if (left > right)
				{
					return 1;
				}
			}
			return 0;
		}
	}
}
