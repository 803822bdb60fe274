/*
 * Sequential Unicode interop struct; Label and Caption marshal as pointers to null-terminated
 * UTF-16 strings.
 */
using System;

using System.Runtime.InteropServices;

namespace NativeInterop
{
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Unicode)]
	internal struct NativeWindowInfo
	{
		[MarshalAs(UnmanagedType.LPWStr)]
		public string Label;
		[MarshalAs(UnmanagedType.LPWStr)]
		public string Caption;
		public int Code;
		public int Flags;
		public int Extra;
		public IntPtr Handle;
		public int Count;
	}	
}
