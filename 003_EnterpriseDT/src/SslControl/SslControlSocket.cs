using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace SslControl
{
	/// <summary>
	/// FTPS control connection for SSL
	/// </summary>
	class SslControlSocket:FtpControlSockets.FtpControlSocket
	{
        /// <summary>
        /// FTPS implicit port
        /// </summary>
        public const int ImplicitFtpsPort = 990; 

		private EnterpriseDT.Util.Debug.Logger log;
	
		/// <summary>
		/// True if the secure socket subsystem has been initialised
		/// </summary>
		private bool secure;

		/// <summary>
		/// True if the socket has already been upgraded to SSL.
		/// </summary>
		private bool upgraded;

		/// <summary>
		/// True if shutting down SSL on the control connection should wait
		/// </summary>
		private bool waitOnShutdownSSL;

		/// <summary>
		/// Implicit mode: the control connection is secured as soon as it is connected
		/// </summary>
        private bool implicitMode;

        private SecureSocketOptions.SecureSocketSettings clientContext;

		/// <summary>
		/// Compatibility flags governing non-standard behaviour.
		/// </summary>
        private EnterpriseDT.Net.Ftp.SecureFTPCompatibilityFlags compatibilityFlags;

        internal SslControlSocket(
            bool implicitMode,
            EnterpriseDT.Util.Socks.SocksContext connContext,
			EnterpriseDT.Net.Proxy.ProxySettings proxySettings,
            SecureSocketOptions.SecureSocketSettings 
                clientContext,
			System.String host, int port, int localPort, 
            EnterpriseDT.Net.Ftp.SecureFTPCompatibilityFlags compatibilityFlags, 
            System.Text.Encoding charset,
            EnterpriseDT.Util.Debug.ILogTag tag) : 
            base(tag) 
		{
            log = EnterpriseDT.Util.Debug.Logger.GetLogger("SSLFTPControlSocket");
            this.implicitMode = implicitMode;
            this.clientContext = clientContext;
            this.compatibilityFlags = compatibilityFlags;

			// disable the waiting to close control connection if specified
			waitOnShutdownSSL =  
				((compatibilityFlags & EnterpriseDT.Net.Ftp.SecureFTPCompatibilityFlags.SSLDisableControlWaitOnShutdownSSL) == 0);

			log.Debug("waitOnShutdownSSL=" + waitOnShutdownSSL);
		
			// The control socket starts with no secure protocol; in implicit mode it is upgraded
			// in OnControlConnected, otherwise only once a handshake is started.
			establishConnection(
                new SslSockets.SecureBaseSocket(
                    System.Net.Sockets.AddressFamily.InterNetwork,
                    System.Net.Sockets.SocketType.Stream,
                    System.Net.Sockets.ProtocolType.Tcp,
                    new SecureSocketOptions.SecureSocketSettings(
                        EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol.None),
                    tag),
                connContext, proxySettings, host, port, localPort, 
                charset);
		}

		/// <summary>
		/// Called after the network level connect. If implicit security
		/// mode is used on the control port, then switch to secure 
		/// communications immediately. Otherwise we wait until user
		/// issues encryption request.
		/// </summary>
		/// <param name="socket">the current socket</param> 
		/// <param name="host">remote host</param> 
        /// <param name="port">remote port</param> 
		/// <exception cref="FTPException"/>
		internal override void  OnControlConnected(
			EnterpriseDT.Net.BaseSocket socket, System.String host, int port)
		{
			base.OnControlConnected(socket, host, port);
			
			// The implicit handshake happens only for connections to the control port, and it must
			// come after the base connect has run.
			if (port == controlPort && implicitMode)
			{
				PerformHandshake(socket);
				// In implicit mode the upgraded flag is what DataProtected reports, so data
				// sockets created afterwards use the secure protocol.
				upgraded = true;
			}
		}

        /// <summary>
        /// Start up secure session with server
        /// </summary>
        public void StartHandshake()
        {
            // The explicit handshake runs on the existing control socket and leaves the upgraded
            // flag, and so DataProtected, unchanged.
            PerformHandshake(controlSock);
        }

		/// <summary>
		/// Handshake with the secure server, upgrading the supplied
		/// socket to secure communications.
		/// </summary>
        /// <param name="socket">the socket to upgrade</param>
        public void PerformHandshake(EnterpriseDT.Net.BaseSocket socket)
		{
			try
			{
                if (log.DebugEnabled)
                    log.Debug("Beginning "
                        + clientContext.Protocol + " handshake.");
                ((SslSockets.SecureBaseSocket)socket).SecureSocket.zjuAQELOSxb(
                    clientContext);
				if (log.DebugEnabled)
                    log.Debug(clientContext.Protocol + " handshake complete.");

				secure = true;
            }
            catch (EnterpriseDT.Mentalis.Security.Ssl.Shared.SslHandshakeException e)
            {
                // On handshake failure the server's certificate chain is wrapped in the exception
                // so callers can inspect the certificates.
                var rawCerts = e.CertificateChain.KC3cGBnGT3c();
                var certs = 
                    new EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate[rawCerts.Length];
                for (int i = 0; i < certs.Length; i++)
                {
                    certs[i] = 
                        new EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate(rawCerts[i]);                
                }
                throw new EnterpriseDT.Net.Ftp.Ssl.SSLFTPException(e.Message, certs, e);        
            }
		}
		
		/// <summary>
		/// Shuts down SSL on the control socket, waiting for the server
		/// only if that has not been disabled by the compatibility flags.
		/// </summary>
		internal void ApplyShutdownWait()
		{
			((SslSockets.SecureBaseSocket)controlSock).SecureSocket.hAZAQWNWW7i(
				waitOnShutdownSSL);
		}

		/// <summary>
		/// Downgrades the connection to an ordinary socket connection. 
		/// </summary>
		internal void ClearSecurity()
		{
			//
			// reset the protocol
			//
			((SslSockets.SecureBaseSocket)controlSock).SecureSocket.vZUAQmTESiu(
                EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol.None);
			// Only the handshake flag is cleared; DataProtected keeps its value.
			secure = false;
		}
	
		/// <summary>
		/// Create an FTPS implementation for the ActiveDataSocket
		/// </summary>
		/// <param name="port">the open port</param> 
		/// <returns>an FTPS ActiveDataSocket</returns> 
		internal override FTPDataSocket CreateActiveDataSocket(int port)
		{
			if (log.DebugEnabled)
				log.Debug("Creating active data socket on port " + port);
			
			// data socket needs to have seperate 
			// client context (technically not necessary 
            // for active mode) but we do it here for consistency 
            // with passive mode
			var context = 
                (SecureSocketOptions.SecureSocketSettings)clientContext.Clone();
			context.Protocol = EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol.None;
			EnterpriseDT.Net.BaseSocket socket = new SslSockets.SecureBaseSocket(
                System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream,
				System.Net.Sockets.ProtocolType.Tcp, context, logTag);
			listenOnActiveDataPort(port, socket);		
			return new ADmSleNGLNDqwvtKmwJ.SecureActiveDataSocket(DataProtected 
                ? clientContext.Protocol : EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol.None, 
                remoteHost, socket, compatibilityFlags);			
		}
		
		/// <summary>
		/// Create an FTPS version of the PassiveDataSocket
		/// </summary>
		/// <param name="host">IP address of connecting entity</param> 
		/// <param name="port">port the entity is listening on</param> 
		/// <returns>an FTPS PassiveDataSocket</returns> 
		internal override FTPDataSocket CreatePassiveDataSocket(
			string host, int port)
		{	
			// data socket needs to have seperate 
			// client context
			var context = 
                (SecureSocketOptions.SecureSocketSettings)clientContext.Clone();
			context.Protocol = EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol.None;
			EnterpriseDT.Net.BaseSocket socket = new SslSockets.SecureBaseSocket(
                    System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, 
					System.Net.Sockets.ProtocolType.Tcp, context, logTag);
			connectToPassiveDataPort(host, port, socket);		
			return new SecurePassiveSockets.SecurePassiveDataSocket(DataProtected 
                ? clientContext.Protocol : EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol.None, 
                remoteHost, socket, compatibilityFlags);
		}

        /// <summary>
        /// The value of the flag indicating whether the
        /// SSL handshake has completed.
        /// </summary>
		public bool HandshakeComplete
		{
			get
			{
				return secure;
			}
			set
			{
				secure = value;
			}
		}

		/// <summary>
		/// The value of the flag indicating whether the
		/// transport has been upgraded to SSL.
		/// </summary>
		public bool DataProtected
		{
			get
			{
				return upgraded;
			}
			set
			{
				upgraded = value;
			}
		}

        /// <summary>
        /// Get the underlying socket casted to the 
        /// expected secure socket type
        /// </summary>
        private SslSockets.SecureBaseSocket SecureControlSocket
        {
            get
            {
                return (SslSockets.SecureBaseSocket)controlSock;
            }
        }

        /// <summary>
        /// The certificate returned by the server after secure connection is
        /// established.
        /// </summary>
        public EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate ServerCertificate
        {
            get
            {
                // A new certificate wrapper is created on every read.
                return new EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate(
                        SecureControlSocket.SecureSocket.sgEAQPVKtC1());
            }
        }
	}
}
