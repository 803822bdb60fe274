/*
 * Sequential, ANSI-marshalled struct of seven ints and two fixed inline strings.
 */
using System;

using System.Runtime.InteropServices;

namespace NativeFileInfo
{
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	internal struct NativeFindInfo 
	{
		public int Flags;
		public int Mode;
		public int Width;
		public int Height;
		public int Depth;
		public int Stride;
		/// <summary>
		/// ByValTStr SizeConst counts the terminating null, so at most 19 characters fit.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=20)]
		public string ShortName;
		public int Reserved;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=40)]
		public string LongName;
	}	
}
