using System;

namespace FtpActiveDataChannels
{
	using EnterpriseDT.Mentalis.Security.Ssl;
	using EnterpriseDT.Net;
	using EnterpriseDT.Net.Ftp;
	using EnterpriseDT.Net.Ftp.Pro;
	using EnterpriseDT.Util.Debug;

    using FtpProxyControl;

	/// <summary> 
	/// Provides active-socket data channel connection &amp; management capability.
	/// This class can either make a direct socket-based connection
	/// to the data-channel, or via a socks server, according to configuration.
	/// It also includes a mechanism to work around FTPS clients that
	/// erroneously wait too long on SSL shutdown.
	/// </summary>
	internal class SslActiveDataSocket : FTPActiveDataSocket
	{
		/// <summary> Debug logger</summary>
		private Logger log = Logger.GetLogger("ProFTPActiveDataSocket");

		/// <summary> SSL/TLS protocol of data channel, SecureProtocol.None when channel is unencrypted</summary>
		private SecureProtocol protocol;
		
		/// <summary> SOCKS5 ProxyConnector, null when Active-PORT mode not using SOCKS5.</summary>
		private ProxyConnector proxyConnector;
		
		/// <summary> Flags storing the compatibility options specified by the user -- for debugging at least</summary>
		private ProFTPClient.CompatibilityFlags compatibilityFlags;
		
		/// <summary> Perform orderly close of SSL connection when true</summary>
		private bool closeSsl;
		
		/// <summary> Performing pending waiting on SSL close for data connection when true</summary>
		private bool waitOnClose;
		
		/// <summary> Whether handshaking has successfully completed.</summary>
		private bool handshakeComplete;
		
		/// <summary> Constructs new instance.</summary>
		/// <param name="sp">The SSL/TLS protocol of the data channel.</param>
		/// <param name="pc">The proxy connector for network connection, or null when connection occurs without proxying.</param>
		/// <param name="ds">The network socket to the remote host. This may optionally already be connected.</param>
		/// <param name="ft">Controls behaviour in relation to data channel SSL.</param>
        internal SslActiveDataSocket(SecureProtocol sp, ProxyConnector pc, EnterpriseDT.Net.BaseSocket ds, ProFTPClient.CompatibilityFlags ft)
            : base(ds)
		{
			protocol = sp;
			proxyConnector = pc;
			compatibilityFlags = ft;
			
			// Both behaviours are on by default and each is turned off by its compatibility flag.
			closeSsl = (ft & ProFTPClient.CompatibilityFlags.DisableDataSSLClosure) == 0;
			waitOnClose = (ft & ProFTPClient.CompatibilityFlags.DisableDataWaitOnClose) == 0;
			handshakeComplete = false;
			
			if (log.DebugEnabled)
			{
				log.Debug("Created active data-socket: " + "Protocol=" + sp + ", ProxyConnector=" + pc + ", CompatibilityFlags=" + ft);
			}
		}

        /// <summary> Obtains the client connection</summary>
        private SslSocket GetClientSecureSocket()
        {
            // The accepted socket must implement ISecureSocketHolder, or this cast throws.
            return ((ISecureSocketHolder)acceptedSock).SecureSocket;
        }
		
		/// <summary> Invoked process of awaiting client connection</summary>
        internal override void AwaitConnection()
		{	
			// Already connected from previous call.
			if (acceptedSock == null)
			{	// If no proxy connector, establish client connection.
				if (proxyConnector == null)
				{	
					log.Debug("Awaiting a direct connection on active data-channel (timeout=" + timeout + "ms)");
					
					acceptedSock = sock.Accept(timeout);
					
					log.Debug("Accepted connection on active data-channel established.");

                    ConfigureAcceptedSocket(acceptedSock, timeout);
				}
				else
				{	// connection occurs via SOCKS5 proxy
					log.Debug("Awaiting a connection via SOCKS server on active data-channel.");
					
					// Through a proxy, the connected socket itself becomes the data connection
					// once the proxy reports an incoming peer.
					proxyConnector.Accept(sock);
					
					log.Debug("Accepted connection via SOCKS server on active data-channel established.");
					
					acceptedSock = sock;
				}
			}
		}
		/// <summary> Obtains the input-stream of the channel.</summary>
        internal override System.IO.Stream GetDataStream()
		{	
			AwaitConnection();
			
			// Client connection requires SSL handshake
			if (protocol != SecureProtocol.None && !handshakeComplete)
			{	
				// Exchange SSL/TLS handshake on the connection
				log.Debug("Beginning " + protocol + " handshake on active data-channel");
				
				// The secure socket is obtained from the accepted connection, so AwaitConnection
				// has to run first.
				GetClientSecureSocket().StartHandshake(protocol);
				
				handshakeComplete = true;
				
				log.Debug("Handshake complete");
			}
			
			return acceptedSock.GetStream();
		}
		/// <summary> Closes the channel.</summary>
        internal override void Close()
		{
			// Close reads the accepted socket, which stays null until a connection was accepted,
			// so that case is treated as an unconnected channel.
			if (acceptedSock != null && GetClientSecureSocket().Connected)
			{	
				log.Debug("Closing active data-channel.");
				
				if (closeSsl)
				{	
					log.Debug("Beginning SSL closure exchange on active data-channel.");
					
					// The close notification is always started when SSL closure is on; waiting for
					// the peer's reply can be skipped for peers that stall during shutdown.
					System.IAsyncResult result = GetClientSecureSocket().BeginShutdown(null, null);
					
					if (waitOnClose)
					{	
						// Wait while peer completes orderly shutdown.
						GetClientSecureSocket().EndShutdown(result);
						
						log.Debug("SSL closure exchange");
					}
					else
					{	
						// Do not wait for completion of SSL shutdown.
						log.Debug("Not waiting for completion of SSL closure exchange.");
					}
				}
				
				// Proceed with closing the socket.
				GetClientSecureSocket().Close();
				
				log.Debug("Active data-channel closed");
			}
			else
			{	
				log.Debug("Attempt to close unconnected active data-channel.");
			}
			
			// In direct mode the listening socket is separate from the accepted one.
			if (sock != acceptedSock)
			{
				sock.Close();
			}
		}
	}
}
