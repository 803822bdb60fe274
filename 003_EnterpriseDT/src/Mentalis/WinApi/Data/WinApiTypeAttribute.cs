/*
 * Records which Windows API type a field holds and turns raw unmanaged memory into a matching
 * managed value. ReadValue picks a 4- or 8-byte read from GetByteSize. It then passes that value
 * to ConvertFromInt or ConvertFromLong, which returns an int, long or IntPtr. Unknown types throw
 * ApplicationException.
 */
using System;
using EnterpriseDT.Mentalis.Security;

namespace Mentalis.WinApi.Data
{
	/// <summary>
	/// Marks a field with the Windows API data type it maps to.
	/// </summary>
	[AttributeUsage (AttributeTargets.Field)]
    class WinApiTypeAttribute : Attribute
	{
        private WinAPIDataType type;

        public WinApiTypeAttribute(WinAPIDataType type)
		{
			this.type = type;
		}

		public WinAPIDataType Type
		{
			get
			{
				return this.type;
			}
		}

		public int GetPlatformSize()
		{
			// A 32-bit process uses the type's own size, while a 64-bit process counts every type
			// as 8 bytes; for example, a DWORD gives 4 on 32-bit and 8 on 64-bit.
			if (IntPtr.Size == 4)
			{
				return GetByteSize();
			}
			else
				return 8;
		}

		public int GetByteSize()
		{
			switch (this.type)
			{
				case WinAPIDataType.DWORD:
					return 4;
				case WinAPIDataType.FILETIME:
					return 8;
				case WinAPIDataType.LPBYTE:
				case WinAPIDataType.LPSTR:
				case WinAPIDataType.LPVOID:
					// Pointer kinds count as 4 bytes whatever the process bitness, so ReadValue
					// reads them as Int32. Within this class, only GetPlatformSize widens them.
					return 4;
				default:
					throw new ApplicationException("Unknown WinAPIDataType: " + this.type);
			}
		}

		public System.Object ConvertFromInt(int val)
		{
			switch (this.type)
			{
				case WinAPIDataType.DWORD:
					return val;
				case WinAPIDataType.FILETIME:
					throw new ApplicationException("Cannot convert an int to a FILETIME");
				case WinAPIDataType.LPBYTE:
				case WinAPIDataType.LPSTR:
				case WinAPIDataType.LPVOID:
					return new IntPtr(val);
				default:
					throw new ApplicationException("Unknown WinAPIDataType: " + this.type);
			}
		}

		public System.Object ConvertFromLong(long val)
		{
			switch (this.type)
			{
				case WinAPIDataType.DWORD:
					// In an unchecked context the cast keeps only the low 32 bits, so a long
					// outside int range wraps.
					return (int)val;
				case WinAPIDataType.FILETIME:
					return val;
				case WinAPIDataType.LPBYTE:
				case WinAPIDataType.LPSTR:
				case WinAPIDataType.LPVOID:
					return new IntPtr((int)val);
				default:
					throw new ApplicationException("Unknown WinAPIDataType: " + this.type);
			}
		}

		public System.Object ReadValue(IntPtr p, int offset)
		{
			switch (this.GetByteSize())
			{
				case 4:
					return this.ConvertFromInt(System.Runtime.InteropServices.Marshal.ReadInt32(p, offset));
				case 8:
					return this.ConvertFromLong(System.Runtime.InteropServices.Marshal.ReadInt64(p, offset));
				default:
					throw new ApplicationException("Unhandled WinAPIDataType size: " + this.GetByteSize());

			}
		}
	}
}
