/*
 * Sequential ANSI-layout struct of three ints and a pointer-sized handle, for native interop.
 */
using System; 
using System.Runtime.InteropServices;
namespace Records {
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
	internal struct BufferInfo {
		public int Left;
		public int Top;
		public int Right;
		public IntPtr Handle;
	}
}
