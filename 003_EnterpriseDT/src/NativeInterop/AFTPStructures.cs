/*
 * Declares plain value structs whose field order and marshalling attributes fix how strings and
 * pointers are laid out when the records are marshalled.
 */
using System;
using System.Runtime.InteropServices;

namespace NativeInterop
{
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
	internal struct NativeStringRecord
	{
		/// <summary>
		/// Marshalled as a pointer to a separate null-terminated UTF-16 string, not copied inline
		/// into the record.
		/// </summary>
		[MarshalAs(UnmanagedType.LPWStr)]
		public string FirstText;

		[MarshalAs(UnmanagedType.LPWStr)]
		public string SecondText;

		public int FirstCount;

		public int SecondCount;

		public int ThirdCount;

		public IntPtr Handle;

		public int Flags;
	}
}

namespace FixedStringRecords
{
	internal struct FixedStringRecord
	{
		public int FirstValue;

		public int SecondValue;

		public int ThirdValue;

		public int FourthValue;

		public int FifthValue;

		public int SixthValue;

		/// <summary>
		/// With no CharSet given, this struct marshals as ANSI, so this field is an inline 20-byte
		/// buffer that includes the terminating null.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 20)]
		public string ShortLabel;

		public int Reserved;

		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 40)]
		public string LongLabel;
	}
}

namespace StatusRecords
{
	internal struct StatusRecord
	{
		public bool IsEnabled;

		public StatusModes.StatusMode Mode;

		public int Priority;

		public string Description;
	}
}

namespace PackedHeaders
{
	internal struct PackedHeader
	{
		public byte MajorVersion;

		public byte MinorVersion;

		/// <summary>
		/// The two version bytes and Revision fill bytes 0 to 3, and DataPointer follows at the
		/// platform's pointer alignment.
		/// </summary>
		public short Revision;

		public IntPtr DataPointer;
	}
}

namespace HandleRecords
{
	internal struct HandleEntry
	{
		public int ProcessId;

		public int ThreadId;

		public IntPtr WindowHandle;
	}
}
