/*
 * Builds a byte array in memory. Its helpers write single bytes, raw bytes, or data preceded by
 * its length in ASN.1 BER/DER definite-length form.
 */
using System.IO;

namespace SshDataWriter
{
	internal class SshDataWriter2
	{
		public SshDataWriter2()
		{
			stream = new MemoryStream();
		}

		public void WriteByte(int value)
		{
			stream.WriteByte((byte)value);
		}

		public void WriteBytesWithLength(byte[] data)
		{
			WriteLength(data.Length);
			stream.Write(data, 0, data.Length);
		}

		public void WriteRaw(byte[] data)
		{
			stream.Write(data, 0, data.Length);
		}

		public void WriteLength(int length)
		{
			// Below 128 the length is one byte. Otherwise 0x80 plus the count of length bytes
			// comes first, followed by those bytes big-endian; for example, 300 gives 82 01 2C.
			if (length < 128)
			{
				stream.WriteByte((byte)length);
				return;
			}
			if (length < 256)
			{
				stream.WriteByte(129);
				stream.WriteByte((byte)length);
				return;
			}
			if (length < 65536)
			{
				stream.WriteByte(130);
				stream.WriteByte((byte)(length >> 8));
				stream.WriteByte((byte)length);
				return;
			}
			if (length < 16777216)
			{
				stream.WriteByte(131);
				stream.WriteByte((byte)(length >> 16));
				stream.WriteByte((byte)(length >> 8));
				stream.WriteByte((byte)length);
				return;
			}
			stream.WriteByte(132);
			stream.WriteByte((byte)(length >> 24));
			stream.WriteByte((byte)(length >> 16));
			stream.WriteByte((byte)(length >> 8));
			stream.WriteByte((byte)length);
		}

		public byte[] ToByteArray()
		{
			return stream.ToArray();
		}

		private MemoryStream stream;
	}
}
