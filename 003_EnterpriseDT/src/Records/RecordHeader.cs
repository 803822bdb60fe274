/*
 * A plain value record holding two version bytes, a 16-bit flags field and a handle.
 */
using System;

namespace Records
{
	internal struct RecordHeader
	{
		public byte MajorVersion;
		public byte MinorVersion;
		public short Flags;
		public IntPtr Handle;
	}
}
