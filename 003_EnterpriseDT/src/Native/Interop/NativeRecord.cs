/*
 * Value type holding three pointer-and-count pairs; the constructor copies all six fields
 * unchanged from a NativeRecordSource.
 */
using NativeRecordSources;

namespace Native.Interop
{
	internal struct NativeRecord
	{
		public nint FirstPointer;

		public int FirstCount;

		public nint SecondPointer;

		public int SecondCount;

		public nint ThirdPointer;

		public int ThirdCount;

		public NativeRecord(NativeRecordSource source)
		{
			FirstPointer = source.FirstPointer;
			FirstCount = source.FirstCount;
			SecondPointer = source.SecondPointer;
			SecondCount = source.SecondCount;
			ThirdPointer = source.ThirdPointer;
			ThirdCount = source.ThirdCount;
		}
	}
}
