using System;
using System.IO;

namespace Buffering
{
	/// <summary>
	/// Thread-safe byte buffer: bytes are written at the end and read from the front.
	/// </summary>
	internal class PipeBuffer
	{
		private MemoryStream swap;
		private MemoryStream current = new MemoryStream();
		private MemoryStream spare = new MemoryStream();


		public PipeBuffer()
		{
		}
		public void Write(byte[] data){
			WriteRange (data, 0, data.Length);
		}
		public int Read(byte[] data){
			return ReadRange (data, 0, data.Length);
		}
		public void WriteRange(byte[] data, int offset, int count) {
			if( count > 0 )
				lock( this ) {
					current.Write(data, offset, count); // New bytes are put at the end of the buffer
				}
		}
		/// <summary>
		/// Removes up to count bytes from the front and returns how many were copied, which is 0
		/// when the buffer is empty. The unread tail moves into the spare stream, which then
		/// becomes current, so unread data always starts at index 0.
		/// </summary>
		public int ReadRange(byte[] data, int offset, int count) {
			lock( this ) {
				byte[] buffer = current.GetBuffer();
				int length = (int)(current.Length);
				count = Math.Min(count, length);
				Array.Copy(buffer, 0, data, offset, count) ;
				spare.SetLength(0);
				if( length - count > 0 )
					spare.Write(buffer, count, (length - count));
				swap = current ;
				current = spare ; // Old buffer becomes the spare
				spare = swap ;
			}
			return count;
		}
		public long GetLength(){
			lock( this ) {
				return current.Length;
			}
		}
	}
}
