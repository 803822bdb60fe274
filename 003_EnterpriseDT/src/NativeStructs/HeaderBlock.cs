/*
 * Plain struct of two bytes, a short and a handle.
 */
using System;

namespace NativeStructs
{
	internal struct HeaderBlock
	{
		public byte Kind;
		public byte Flags;
		public short Offset;
		public IntPtr Handle;
	}
}
