/*
 * Holds a type byte, a flags byte, a 16-bit length and a pointer-sized offset.
 */
using System;
namespace InteropLayout
{
	internal struct NativeHeader
	{
		public byte Type;
		public byte Flags;
		public short Length;
		public IntPtr Offset;

		static NativeHeader()
		{
		}
	}
}
