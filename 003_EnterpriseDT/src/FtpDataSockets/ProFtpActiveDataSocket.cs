#pragma warning disable 1591
using System;
using System.Net.Sockets;

using EnterpriseDT.Util.Debug;

using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;


namespace FtpDataSockets
{
	/// <summary>
	/// Active-mode data socket supporting secured data channels and
	/// connections via a SOCKS proxy.
	/// </summary>
	internal class ProFtpActiveDataSocket : FTPActiveDataSocket
	{
		Logger log = Logger.GetLogger("ProFTPActiveDataSocket");

		m.SecureProtocol dataProtocol;
		EnterpriseDT.Net.Ftp.Pro.ProFTPClient.CompatibilityFlags compatibilityFlags;

		bool trialMode = true;
		bool closeSsl, waitForSslClosure;

		/// <summary>
		/// SOCKS proxy connector
		/// </summary>
		ao.ProxyConnector socksConnector;
		bool handshakeDone;


		internal ProFtpActiveDataSocket(bool isTrial, m.SecureProtocol secureProtocol, 
			ao.ProxyConnector proxyConnector, BaseSocket sock, 
			EnterpriseDT.Net.Ftp.Pro.ProFTPClient.CompatibilityFlags compatFlags) : base(sock)
		{
			trialMode = isTrial;
			dataProtocol = secureProtocol;
			socksConnector = proxyConnector;
			compatibilityFlags = compatFlags;

			// Flags to set SSL-related behavior
			closeSsl = (compatFlags &
				EnterpriseDT.Net.Ftp.Pro.ProFTPClient.CompatibilityFlags.DisableDataSSLClosure)
				== 0;
			waitForSslClosure = (compatFlags &
				EnterpriseDT.Net.Ftp.Pro.ProFTPClient.CompatibilityFlags.DisableDataWaitOnClose)
				== 0;

			handshakeDone = false;

			if (log.DebugEnabled)
			{
				log.Debug(string.Format(
					"Created active data-socket: Protocol={0}, ProxyConnector={1}, " +
					"CompatibilityFlags={2}",
					secureProtocol, proxyConnector, compatFlags));
			}
		}

		/// <summary>
		/// Gets the raw socket underlying the listening socket.
		/// </summary>
		private RawSockets.RawSocket ListenerRawSocket
		{
			get
			{
				return ((SecureSocketWrappers.SecureBaseSocket) (object) this.vc).adg();
			}
		}

		/// <summary>
		/// Gets the raw socket underlying the data socket.
		/// </summary>
		private RawSockets.RawSocket DataRawSocket
		{
			get
			{
				return ((SecureSocketWrappers.SecureBaseSocket) (object) this.ts).adg();
			}
		}

		/// <summary>
		/// Waits for the server to connect to the data channel, either
		/// directly or via the SOCKS server.
		/// </summary>
		internal override void AwaitConnection()
		{
			// The connection is accepted only once. Later calls reuse ts.
			if (ts == null)
			{
				if (socksConnector == null)
				{
					log.Debug("Awaiting a direct connection on active data-channel (" +
						"timeout=" + base.txlS0Gsjg + "ms)");
					ts = vc.Accept(base.txlS0Gsjg);
					log.Debug("Accepted connection on active data-channel established.");
					Rdgbp5uL7(ts, base.txlS0Gsjg);
				}
				else
				{
					log.Debug("Awaiting a connection via SOCKS server on active" +
						" data-channel.");
					// Through SOCKS, the listening socket itself carries the data, so ts and vc
					// end up as the same object.
					socksConnector.Accept(vc);
					log.Debug("Accepted connection via SOCKS server on active data-" +
						"channel established.");

					ts = vc;
				}
			}
		}

		internal override System.IO.Stream DataStream
		{
			get
			{
				// The connection must exist before the handshake can run on it.
				AwaitConnection();
				// The handshake runs at most once, on the first access to DataStream, and is
				// skipped for uPybh9P7L.
				if (dataProtocol != m.SecureProtocol.uPybh9P7L && !handshakeDone)
				{
					log.Debug("Beginning " + dataProtocol + " handshake on active " +
						"data-channel");
					DataRawSocket.uPybh9P7L(dataProtocol);
					handshakeDone = true;
					log.Debug("Handshake complete");
				}

				return ts.GetStream();
			}
		}

		internal override void Close()
		{
			// Closing an unconnected data socket is only logged, and nothing is shut down.
			if (ts != null && DataRawSocket.Connected)
			{
				log.Debug("Closing active data-channel.");

				// The SSL closure exchange starts before the socket shutdown. Without the wait,
				// the socket is shut down and closed while that exchange may still be pending.
				if (closeSsl)
				{
					log.Debug("Beginning SSL closure exchange on active " +
						"data-channel.");
					System.IAsyncResult asyncResult =
						DataRawSocket.Gyy3ENFgm(null, null);
					if (waitForSslClosure)
					{
						DataRawSocket.alm(asyncResult);
						log.Debug("SSL closure exchange");
					}
					else
					{
						log.Debug("Not waiting for completion of SSL closure exchange.");
					}
				}
				DataRawSocket.mu(SocketShutdown.Both);
				DataRawSocket.Close();

				log.Debug("Active data-channel closed");
			}
			else
			{
				log.Debug("Attempt to close unconnected active data-channel.");
			}

			// In direct mode the listening socket is separate from the data socket.
			if (vc != ts)
			{
				vc.Close();
			}
		}
	}
}
