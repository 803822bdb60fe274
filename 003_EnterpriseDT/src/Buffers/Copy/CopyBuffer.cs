/*
 * Keeps a window of bytes in a fixed array, starting at readOffset and length bytes long; Append
 * copies data just past the window and throws rather than run past the array's end.
 */
using System;

namespace Buffers.Copy
{
	internal class CopyBuffer
	{
		private byte[] buffer;

		private int readOffset;

		private int length;

		internal CopyBuffer(int capacity)
		{
			buffer = new byte[capacity];
			Reset();
		}

		internal void Reset()
		{
			readOffset = 0;
			length = 0;
		}

		internal void Append(byte[] source, int offset, int count)
		{
			if (count > FreeSpace())
			{
				throw new ApplicationException("Copy buffer overwrite");
			}
			Buffer.BlockCopy(source, offset, buffer, readOffset + length, count);
			length += count;
		}

		internal byte[] Data()
		{
			return buffer;
		}

		internal int Length()
		{
			return length;
		}

		internal void SetLength(int value)
		{
			length = value;
		}

		internal int ReadOffset()
		{
			return readOffset;
		}

		internal void SetReadOffset(int value)
		{
			readOffset = value;
		}

		internal int FreeSpace()
		{
			// Only the space after the window counts, so bytes before readOffset stay unused until
			// Reset or SetReadOffset moves it.
			return buffer.Length - readOffset - length;
		}
	}
}
