#region Using directives
using EnterpriseDT.Mentalis.Security.Ssl;
#endregion

namespace SslQueuedData
{
	/// <summary>
	/// A simple container class containing the necessary information about
	/// the data that is currently being transmitted by the SSL layer.
	/// </summary>
	internal class QueuedSslData : SslDataQueue.QueuedDataBase
	{
		/// <summary>
		/// Constructs a new QueuedSslData instance.
		/// </summary>
		/// <param name="data">The data buffer.</param>
		/// <param name="start">The starting index of the data to be sent.</param>
		/// <param name="length">The number of bytes to be sent.</param>
		/// <param name="type">The type of the plaintext.</param>
		/// <param name="asyncState">The state object that needs to be returned in the callback.</param>
        public QueuedSslData(byte[] data, int start, int length, DataType type, object asyncState) 
		{
            // The buffer is held, not copied, so the caller must not reuse it until the queued
            // data is sent.
            buffer = data;
			startIndex = start;
			totalLength = length;
			// Starts at zero and the remaining count starts at the full length, so nothing is
			// counted as sent yet.
			bytesSent = 0;
			dataType = type;
			bytesRemaining = length;
			userState = asyncState;
		}
	}
}
