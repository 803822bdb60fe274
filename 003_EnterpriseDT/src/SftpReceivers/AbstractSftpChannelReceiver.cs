/*
 * Reassembles length-prefixed messages from data arriving in pieces: OnData queues each piece,
 * reads a 4-byte big-endian length, and once the whole body is queued passes it to ParseMessage
 * and the result to ProcessMessage, repeating while complete messages remain.
 */
using System.Net.Sockets;

namespace SftpReceivers
{
	/// <summary>
	/// Base class for receivers. All the methods in this class are invoked in the 
	/// data-receiving thread
	/// </summary>
	internal abstract class AbstractSftpChannelReceiver
	{
		private static EnterpriseDT.Util.Debug.Logger	log;
		
		private  g.ByteQueue buffer;
		/// <summary>
		/// -1 means the next message's length has not been read yet.
		/// </summary>
		private  int nextMessageLength;

		internal abstract SftpMessageBase.ce ParseMessage(byte[] data);

		internal abstract void ProcessMessage(SftpMessageBase.ce message);

		public			void OnData(byte[] data, int offset, int length)
		{
			buffer.eZUtiMlrnnX( data, offset, length );
			byte[] lengthBytes = new byte[4];
			while ( buffer.QWotiUZ06RQ() > 4 )
			{
				if ( nextMessageLength == -1 )
				{
					buffer.GmhtihHJrg4( lengthBytes );
					nextMessageLength = new EnterpriseDT.Net.Ssh.Tallelio.SSHCV2.SSH2DataReader( lengthBytes ).ReadInt32();
					log.Log( EnterpriseDT.Util.Debug.Level.ALL, "NextMessageLength=" + nextMessageLength );
					// Reset before throwing so a later call reads a fresh length.
					if ( nextMessageLength < 0 )
					{
						int invalidLength = nextMessageLength;
						nextMessageLength = -1;
						throw new System.IO.InvalidDataException( "Invalid message length: " + invalidLength );
					}
				}
				if ( buffer.QWotiUZ06RQ() < (long)nextMessageLength )
				{
					// The stored length survives to the next OnData call, which skips re-reading
					// it and waits for the rest of the body.
					break;
				}
				byte[] messageBytes = new byte[nextMessageLength];
				buffer.GmhtihHJrg4( messageBytes );
				SftpMessageBase.ce message = ParseMessage( messageBytes );
				ProcessMessage( message );
				// Cleared so the next pass reads a new length prefix.
				nextMessageLength = -1;
			}
		}
		protected			AbstractSftpChannelReceiver()
		{
			this.buffer = new g.ByteQueue();
			this.nextMessageLength = -1;
		}

		static		AbstractSftpChannelReceiver()
		{
			log = EnterpriseDT.Util.Debug.Logger.GetLogger( "AbstractSFTPChannelReceiver" );
		}
	}
}
