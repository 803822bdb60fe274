/*
 * Reads DER-encoded bytes in order from an in-memory buffer, moving one shared cursor forward. A
 * tag check with AssertByte or PeekByte, followed by ReadValue, consumes one tag-length-value
 * element.
 */
using System;
using System.IO;

namespace App.Encoding
{

	internal class DerReader
	{
		private byte[] data;

		private int position;
		public DerReader(byte[] buffer)
		{
			data = buffer;
			position = 0;
		}

		public void AssertByte(int expected)
		{
			int actual = ReadByte();
			if (actual != expected)
			{
				throw new IOException("Assertion failed, next byte value is " + Convert.ToString(actual, 16) + " instead of asserted " + Convert.ToString(expected, 16));
			}
		}

		public byte[] ReadRemaining()
		{
			int count = data.Length - position;
			byte[] result = new byte[count];
			Array.Copy(data, position, result, 0, count);
			return result;
		}

		public int ReadByte()
		{
			return data[position++] & 0xFF;
		}

		public int PeekByte()
		{
			if (position >= data.Length)
			{
				throw new IOException("No more data available to peek");
			}
			return data[position] & 0xFF;
		}

		public byte[] ReadValue()
		{
			int length = ReadLength();
			return ReadBytes(length);
		}

		public int ReadLength()
		{
			// With the high bit set, the low seven bits count the big-endian length bytes that
			// follow. For example, 0x82 0x01 0x00 gives 256. Otherwise the byte is the length
			// itself, so 0x30 gives 48.
			int first = data[position++] & 0xFF;
			if ((first & 0x80) != 0)
			{
				int length = 0;
				for (int remaining = first & 0x7F; remaining > 0; remaining--)
				{
					length <<= 8;
					length |= data[position++] & 0xFF;
				}
				return length;
			}
			return first;
		}

		internal byte[] ReadBytes(int count)
		{
			// A negative count or one larger than the remaining bytes throws before any copying,
			// so position is left unchanged.
			if (count < 0 || count > data.Length - position)
			{
				throw new IOException("Invalid length " + count + ", only " + (data.Length - position) + " bytes available");
			}
			byte[] result = new byte[count];
			Array.Copy(data, position, result, 0, count);
			position += count;
			return result;
		}

		public bool HasMoreData()
		{
			return position < data.Length;
		}
	}
}
