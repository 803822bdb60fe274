/*
 * Static byte helpers. They pack and unpack 32-bit unsigned integers in little- or big-endian
 * order at an offset, XOR one byte range into another, and compare ranges byte by byte.
 */
namespace Crypto.ByteOps
{
	internal class ByteConverter
	{
		internal static uint ReadUInt32LittleEndian(byte[] buffer, int offset)
		{
			// The first byte is least significant: bytes 01 02 03 04 read as 0x04030201.
			return (uint)((int)buffer[offset++] | (int)buffer[offset++] << 8 | (int)buffer[offset++] << 16 | (int)buffer[offset] << 24);
		}
		internal static void WriteUInt32LittleEndian(uint value, byte[] buffer, int offset)
		{
			buffer[offset++] = (byte)(value & 255u);
			buffer[offset++] = (byte)(value >> 8 & 255u);
			buffer[offset++] = (byte)(value >> 16 & 255u);
			buffer[offset] = (byte)(value >> 24 & 255u);
		}
		internal static uint ReadUInt32BigEndian(byte[] buffer, int offset)
		{
			// The first byte is most significant: bytes 01 02 03 04 read as 0x01020304.
			return (uint)((int)buffer[offset++] << 24 | (int)buffer[offset++] << 16 | (int)buffer[offset++] << 8 | (int)buffer[offset]);
		}
		internal static void WriteUInt32BigEndian(uint value, byte[] buffer, int offset)
		{
			buffer[offset++] = (byte)(value >> 24 & 255u);
			buffer[offset++] = (byte)(value >> 16 & 255u);
			buffer[offset++] = (byte)(value >> 8 & 255u);
			buffer[offset] = (byte)(value & 255u);
		}
		internal static void XorBlock(byte[] source, int sourceOffset, int length, byte[] target, int targetOffset)
		{
			// Each target byte is XORed with the matching source byte in place, and length bytes
			// are processed. A length of zero or less changes nothing.
			while (0 < length--)
			{
				target[targetOffset++] ^= source[sourceOffset++];
			}
		}
		public static int CompareBytes(byte[] left, int leftOffset, byte[] right, int rightOffset, int length)
		{
			// Bytes are compared as unsigned values, and the first difference decides the order. A
			// length of 0 returns 0.
			for (int i = 0; i < length; i++)
			{
				byte leftByte = left[leftOffset + i];
				byte rightByte = right[rightOffset + i];
				if (leftByte < rightByte)
				{
					return -1;
				}
				if (leftByte > rightByte)
				{
					return 1;
				}
			}
			return 0;
		}
	}
}
