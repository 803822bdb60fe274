using w9ERwCVj2Zp2Fq9yYSb;

namespace Native.Interop
{
	/// <summary>
	/// Three pointer and count pairs copied from a NativeRecordSource. The struct uses default
	/// sequential layout, so reordering the fields changes its memory layout.
	/// </summary>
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
			FirstPointer = source.fbIedWfBeQ;
			FirstCount = source.Lsret78bco;
			SecondPointer = source.YJ2eTpklMI;
			SecondCount = source.pMde1qR8AU;
			ThirdPointer = source.tbBeoPmjkH;
			ThirdCount = source.EsIeJMAGsb;
		}
	}
}
