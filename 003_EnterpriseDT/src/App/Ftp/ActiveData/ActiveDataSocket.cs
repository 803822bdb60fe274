using System;
using System.IO;
using System.Net.Sockets;

using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Mentalis.Security.Ssl;

using BTcRX1J2D3v3fj0nlSx;
using Rj3IPh8UkObd1d0vEI6;

namespace App.Ftp.ActiveData
{
	/// <summary>
	/// Secured data socket for active mode transfers.
	/// </summary>
	internal class ActiveDataSocket : DataSocketModel.DataSocketBase
	{

		/// <summary>
		/// Log stream
		/// </summary>
		private Logger log = Logger.GetLogger("SSLFTPActiveDataSocket");

		/// <summary>
		/// SSL protocol to be used
		/// </summary>
		private SecureProtocol protocol;

		/// <summary>
		/// Extra compatibility flags
		/// </summary>
		private SecureFTPCompatibilityFlags compatibilityFlags;

		/// <summary>
		/// Use SSL closure exchange before closing connection?
		/// </summary>
		private bool			closureExchange;

		/// <summary>
		/// Wait for completion of closure exchange before closing the connection?
		/// </summary>
		private bool			waitOnClosureExchange;

		/// <summary>
		/// Flag indicating whether or not the active channel has been negotiated.
		/// </summary>
		private bool			negotiatedOnce;

		/// <summary>
		/// Create new active connection
		/// </summary>
		/// <param name="listener">reference to listener</param>
		internal ActiveDataSocket(SecureProtocol protocol, 
			ChannelInfo listener,
			EnterpriseDT.Net.BaseSocket callback, 
			SecureFTPCompatibilityFlags compatibilityFlags) : base(listener, callback)
		{
			this.protocol = protocol;
			this.compatibilityFlags = compatibilityFlags;
			// Both closure options are on unless the matching compatibility flag clears them.
			this.closureExchange = 
				(compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableDataClosure) == 0;
			this.waitOnClosureExchange = 
				(compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableDataWaitOnClose) == 0;
			this.negotiatedOnce = false;

			if(this.log.DebugEnabled) 
			{
				log.Debug("Created active data-socket: Protocol="
					+ protocol + ", CompatibilityFlags=" 
					+ compatibilityFlags);
			}
		}

		/// <summary>
		/// Convenience property for secure socket
		/// </summary>
		private SslSockets.SecureSocket Socket
		{
			get
			{
				// The listening socket that callback wraps.
				return ((SecureDataSocket)callback).SecureSocket;
			}
		}

		/// <summary>
		/// Convenience property for access to SecureSocket
		/// </summary>
		private SslSockets.SecureSocket ActiveSocket
		{
			get
			{
				// Null until a peer connection has been accepted.
				if(socket == null)
				{
					return null;
				}
				return ((SecureDataSocket)socket).SecureSocket;
			}
		}

		/// <summary>
		/// Get the stream associated with this socket
		/// </summary>
		/// <returns></returns>
		internal override Stream GetStream()
		{
			// Blocks until the server connects, so ActiveSocket is not null below.
			WaitForConnect();

			// Added to handle servers which only perform the handshake on the
			// socket after sending the 150 response code. Otherwise, it is
			// sufficient to negotiate the secure channel immediately after the second
			// socket is accepted.
			if ((protocol != SecureProtocol.None) && !negotiatedOnce)
			{
				log.Debug("Beginning " + protocol + " handshake on active data-channel");
				ActiveSocket.Negotiate(protocol);
				// Set only after Negotiate returns; if the handshake throws, the next GetStream
				// will try it again.
				negotiatedOnce = true;
				log.Debug("Handshake complete");
			}

			return socket.GetStream();
		}

		/// <summary>
		/// Poll for data
		/// </summary>
		/// <returns></returns>
		internal override bool Poll(int timeout, SelectMode mode)
		{
			//until the connection starts up the socket is not available
			//consider it to be alive
			return true;
		}

		/// <summary>
		/// Get the number of bytes available for reading
		/// </summary>
		/// <returns></returns>
		internal override int Available
		{
			get
			{
				if(ActiveSocket != null)
				{
					return ActiveSocket.Available;
				}

				// Reading this before a connection is accepted throws instead of returning zero.
				throw new IOException("Not accepted yet");
			}
		}

		/// <summary>
		/// Close and cleanup
		/// </summary>
		internal override void Close()
		{
			if (ActiveSocket != null && ActiveSocket.Connected)
			{
				log.Debug("Closing active data-channel.");

				// Try ssl shutdown
				if(closureExchange)
				{
					log.Debug("Beginning SSL closure exchange on active data-channel.");
					// With waiting turned off the shutdown result is never collected and the
					// socket may be closed while the exchange is still under way.
					IAsyncResult res = ActiveSocket.BeginDoShutdown(null, null);

					if(waitOnClosureExchange)
					{
						ActiveSocket.EndDoShutdown(res);
						log.Debug("SSL closure exchange");
					}
					else
					{
						 log.Debug("Not waiting for completion of SSL closure exchange.");
					}
				}

				// Close the socket if it's still open - the SSL shutdown notification is 
				// one-way and doesn't tell us whther or not the client/server received the
				// shutdown signal. If we know the socket is open (and it probably is) close it
				// explicitly to force send of a FIN/ACK.
				if(ActiveSocket.Connected)
				{
					log.Debug("Closing active data-channel explicitly");
					ActiveSocket.Close();
				}

				log.Debug("Active data-channel closed");
			}
			else
			{
				log.Debug("Attempt to close unconnected active data-channel.");
			}

			// closed secured sockets cannot be reused even if Close is called
			callback.Close();
		}
	}
}
