/*
 * Sequential ANSI-layout struct of two ints and a pointer-sized handle, for native interop.
 */
using System; 
using System.Runtime.InteropServices;
namespace Layouts {
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	internal struct VersionInfo {
		public int Major;
		public int Minor;
		public IntPtr Handle;
	}
}
