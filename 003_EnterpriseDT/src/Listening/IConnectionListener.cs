/*
 * Callbacks through which a connection passes received bytes and packet headers to a listener and
 * reports start, flush, error and close events.
 */
using System;
using tCdtXY0v53goUVoeWPY;
namespace Listening {
	/// <summary>
	/// Receives events and data from a connection.
	/// </summary>
	internal interface IConnectionListener {
		string     GetServerVersion();
		void           ReceiveData(byte[] data, int offset, int length);
		void  OnPacketHeader(int p, byte[] y);
		void             OnStarted();
		void            OnFlushed();
		void OnError(Exception e, string s);
		void   OnClosed();
		void ProcessByte(byte data, byte[] buf, int p, int i);
	}
}
