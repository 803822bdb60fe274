using System;
using System.Runtime.InteropServices;
using EnterpriseDT.Mentalis.Security;

namespace WinApi
{
	/// <summary>
	/// Describes the Windows API data type of a structure field and
	/// converts raw values read from unmanaged memory.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field)]
	internal class WinApiFieldAttribute : Attribute
	{
		private WinAPIDataType type;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="type">the Windows API data type of the field</param>
		public WinApiFieldAttribute(WinAPIDataType type)
		{
			this.type = type;
		}

		/// <summary>
		/// The Windows API data type of the field
		/// </summary>
		public WinAPIDataType Type
		{
			get
			{
				return type;
			}
		}

		/// <summary>
		/// Size of the field for the current process architecture
		/// </summary>
		public int PointerSize
		{
			get
			{
				// In a 32-bit process fields use their x86 sizes, while in a 64-bit process every
				// field is taken as 8 bytes, FILETIME included.
				if (IntPtr.Size == 4)
					return GetTypeSize();
				return 8;
			}
		}

		/// <summary>
		/// Size of the field in bytes on the x86 architecture
		/// </summary>
		/// <returns>the size in bytes</returns>
		public int GetTypeSize()
		{
			// Pointer-like types are 4 bytes here, matching the x86 sizes.
			switch (type)
			{
				case WinAPIDataType.DWORD:
					return 4;
				case WinAPIDataType.FILETIME:
					return 8;
				case WinAPIDataType.LPBYTE:
					return 4;
				case WinAPIDataType.LPSTR:
					return 4;
				case WinAPIDataType.LPVOID:
					return 4;
				default:
					throw new ApplicationException("Unknown WinAPIDataType: " + type);
			}
		}

		/// <summary>
		/// Convert a 32 bit value to an object of the field's type
		/// </summary>
		/// <param name="value">the raw value</param>
		/// <returns>the converted value</returns>
		public object ToObjectFromInt(int value)
		{
			switch (type)
			{
				case WinAPIDataType.DWORD:
					return value;
				case WinAPIDataType.FILETIME:
					throw new ApplicationException("Cannot convert an int to a FILETIME");
				case WinAPIDataType.LPBYTE:
					return new IntPtr(value);
				case WinAPIDataType.LPSTR:
					return new IntPtr(value);
				case WinAPIDataType.LPVOID:
					return new IntPtr(value);
				default:
					throw new ApplicationException("Unknown WinAPIDataType: " + type);
			}
		}

		/// <summary>
		/// Convert a 64 bit value to an object of the field's type
		/// </summary>
		/// <param name="value">the raw value</param>
		/// <returns>the converted value</returns>
		public object ToObjectFromLong(long value)
		{
			switch (type)
			{
				case WinAPIDataType.DWORD:
					return (int)value;
				case WinAPIDataType.FILETIME:
					return value;
				case WinAPIDataType.LPBYTE:
					// Pointer values are truncated to 32 bits before becoming an IntPtr.
					return new IntPtr((int)value);
				case WinAPIDataType.LPSTR:
					return new IntPtr((int)value);
				case WinAPIDataType.LPVOID:
					return new IntPtr((int)value);
				default:
					throw new ApplicationException("Unknown WinAPIDataType: " + type);
			}
		}

		/// <summary>
		/// Read the field's value from unmanaged memory
		/// </summary>
		/// <param name="ptr">pointer to the start of the structure</param>
		/// <param name="offset">offset of the field in bytes</param>
		/// <returns>the value of the field</returns>
		public object ReadValue(IntPtr ptr, int offset)
		{
			// Reads use the x86 size from GetTypeSize, not PointerSize, so a FILETIME reads 8
			// bytes and every other type 4.
			switch (GetTypeSize())
			{
				case 4:
					return ToObjectFromInt(Marshal.ReadInt32(ptr, offset));
				case 8:
					return ToObjectFromLong(Marshal.ReadInt64(ptr, offset));
				default:
					throw new ApplicationException("Unhandled WinAPIDataType size: " + GetTypeSize());
			}
		}
	}
}
