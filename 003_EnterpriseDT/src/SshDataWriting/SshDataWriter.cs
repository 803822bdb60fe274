/*
 * Builds SSH wire data in a growable memory buffer: big-endian integers, one-byte booleans and
 * length-prefixed strings, with big-integer encoding left to subclasses. GetBytes copies out
 * everything written so far, and Reset empties the buffer for reuse. Dispose releases the buffer
 * and sets it to null, so no other call can be used afterwards.
 */
using EnterpriseDT.Util;
using System;
using System.IO;
using System.Text;

namespace SshDataWriting;

internal abstract class SshDataWriter : Ssh.Writers.IBigIntegerWriter, IDisposable
{
	public SshDataWriter()
	{
		buffer = new MemoryStream(512);
	}

	public SshDataWriter(int capacity)
	{
		buffer = new MemoryStream(capacity);
	}

	public void Dispose()
	{
		if (buffer != null)
		{
			buffer.Close();
			buffer = null;
		}
	}

	public void Reset()
	{
		buffer.Position = 0L;
		buffer.SetLength(0L);
	}

	public byte[] GetBytes()
	{
		return buffer.ToArray();
	}

	public long GetLength()
	{
		return buffer.Length;
	}

	public void WriteBytes(byte[] data)
	{
		buffer.Write(data, 0, data.Length);
	}

	public void WriteBytes(byte[] data, int offset, int count)
	{
		buffer.Write(data, offset, count);
	}

	public void WriteByte(byte value)
	{
		buffer.WriteByte(value);
	}

	public void WriteBool(bool value)
	{
		buffer.WriteByte((byte)((!value) ? 0 : 1));
	}

	public void WriteInt(int value)
	{
		WriteUInt((uint)value);
	}

	public void WriteUInt(uint value)
	{
		// Bytes are written most significant first, so 0x12345678 gives 12 34 56 78. WriteInt
		// reuses this method, so -1 gives FF FF FF FF.
		uint part = value & 0xFF000000u;
		part >>= 24;
		buffer.WriteByte((byte)part);
		part = (value & 0xFF0000);
		part >>= 16;
		buffer.WriteByte((byte)part);
		part = (value & 0xFF00u);
		part >>= 8;
		buffer.WriteByte((byte)part);
		part = (value & 0xFFu);
		buffer.WriteByte((byte)part);
	}

	public void WriteInt64(long value)
	{
		byte[] padded = new byte[8];
		byte[] bytes = new BigInteger(value).getBytes();
		// Right-aligns the BigInteger bytes in an 8-byte zero-filled block, so a 3-byte result
		// gets 5 leading zero bytes.
		System.Buffer.BlockCopy(bytes, 0, padded, padded.Length - bytes.Length, bytes.Length);
		WriteBytes(padded);
	}

	public void WriteString(string value)
	{
		WriteByteString(Encoding.UTF8.GetBytes(value));
	}

	public void WriteByteString(byte[] data)
	{
		// An empty array still writes its zero length, which is four zero bytes.
		WriteInt(data.Length);
		if (data.Length != 0)
		{
			WriteBytes(data);
		}
	}

	public void WriteByteRange(byte[] data, int offset, int length)
	{
		WriteInt(length);
		if (length > 0)
		{
			WriteBytes(data, offset, length);
		}
	}

	public abstract void Write(BigInteger value);

	protected MemoryStream buffer;
}
