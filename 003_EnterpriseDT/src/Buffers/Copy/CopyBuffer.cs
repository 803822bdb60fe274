using System;
using System.Runtime.CompilerServices;

namespace Buffers.Copy
{
	/// <summary>
	/// Holds valid data in [readOffset, readOffset + length). Appends go after it, and FreeSpace
	/// counts only the tail. With capacity 100, readOffset 30 and length 50, FreeSpace is 20.
	/// </summary>
	internal class CopyBuffer
	{
		private byte[] buffer;

		private int readOffset;

		private int length;

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal CopyBuffer(int capacity)
		{
			buffer = new byte[capacity];
			Reset();
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal void Reset()
		{
			readOffset = 0;
			length = 0;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal void Append(byte[] source, int offset, int count)
		{
			// An oversized append is rejected whole; nothing is partly copied.
			if (count > FreeSpace())
			{
				throw new ApplicationException("Copy buffer overwrite");
			}
			Buffer.BlockCopy(source, offset, buffer, readOffset + length, count);
			length += count;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		[SpecialName]
		internal byte[] Data()
		{
			// Returns the internal array itself, so callers see later appends.
			return buffer;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		[SpecialName]
		internal int Length()
		{
			return length;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		[SpecialName]
		internal void SetLength(int value)
		{
			length = value;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		[SpecialName]
		internal int ReadOffset()
		{
			return readOffset;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		[SpecialName]
		internal void SetReadOffset(int value)
		{
			readOffset = value;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		[SpecialName]
		internal int FreeSpace()
		{
			return buffer.Length - readOffset - length;
		}
	}
}
