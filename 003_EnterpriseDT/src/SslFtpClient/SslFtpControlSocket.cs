/*
 * Runs the FTP control connection over an SSL-capable socket that starts without encryption. The
 * handshake happens at connect time for implicit SSL, or on request through PerformHandshake or
 * Renegotiate. A failed handshake is turned into an SSLFTPException carrying the server's
 * certificate chain. Data sockets, active or passive, are created plain and are handed the control
 * settings' protocol only when SecureDataChannel is set, so the data wrapper decides when to
 * handshake. ShutdownSsl and SetWaitOnShutdown act on the same control socket, and ShutdownSsl
 * clears the handshake flag.
 */
namespace SslFtpClient
{
	using System.IO;
	using System.Net.Sockets;
	using System.Text;

	using SslFtpSockets;
	using EnterpriseDT.Net;
	using EnterpriseDT.Net.Ftp;
	using EnterpriseDT.Net.Proxy;
	using EnterpriseDT.Util.Debug;
	using EnterpriseDT.Net.Ftp.Ssl;
	using EnterpriseDT.Util.Socks;
	using EnterpriseDT.Mentalis.Security.Ssl;
	using EnterpriseDT.Mentalis.Security.Ssl.Shared;
	using SslConfiguration;
	using wNTB7JX6cjBTyrvVIafk;
	using ivug1yBVbwZhGvm0fBB;
	using SslFtpPassive;

	internal class SslFtpControlSocket : ProxiedFtp.ProxyControlSocket
	{
		private bool handshakeComplete = false;

		private bool secureDataChannel = false;

		private bool implicitSsl = false;

		private SslSettings sslSettings = null;

		private SecureFTPCompatibilityFlags compatibilityFlags;

		private Logger log = Logger.GetLogger("SSLFTPControlSocket");

		private bool waitOnShutdownSsl = true;

		internal SslFtpControlSocket(bool implicitSsl, SocksContext socksContext, ProxySettings proxySettings, SslSettings sslSettings, string remoteHost, int remotePort, int timeout, SecureFTPCompatibilityFlags compatibilityFlags, Encoding encoding, ILogTag logTag)
			: base(logTag)
		{
			this.implicitSsl = implicitSsl;
			this.sslSettings = sslSettings;
			this.compatibilityFlags = compatibilityFlags;
			// The wait is on unless the compatibility flags include
			// SSLDisableControlWaitOnShutdownSSL; with that flag set this becomes false.
			waitOnShutdownSsl = ((compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableControlWaitOnShutdownSSL) == 0);
			log.Debug("waitOnShutdownSSL=" + waitOnShutdownSsl.ToString());
			// The control socket gets settings with SecureProtocol.None, so it connects in plain
			// text whatever protocol sslSettings names.
			ConfigureSocket(new SslFtpSocket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp, new SslSettings(SecureProtocol.None), compatibilityFlags, logTag), socksContext, proxySettings, remoteHost, remotePort, timeout, encoding);
		}

		internal override void ConnectSocket(BaseSocket socket, string host, int port)
		{
			base.ConnectSocket(socket, host, port);
			// Only a connection to controlPort with implicit SSL is secured at once, and doing so
			// also marks the data channel as secure.
			if (port == controlPort && implicitSsl)
			{
				PerformHandshake(socket);
				secureDataChannel = true;
			}
		}

		public void Renegotiate()
		{
			PerformHandshake(controlSock);
		}

		public void PerformHandshake(BaseSocket socket)
		{
			try
			{
				if (log.DebugEnabled)
				{
					log.Debug("Beginning " + sslSettings.Protocol.ToString() + " handshake.");
				}
				((SslFtpSocket)socket).SecureSocket.KsdB1P2tNK(sslSettings);
				if (log.DebugEnabled)
				{
					log.Debug(sslSettings.Protocol.ToString() + " handshake complete.");
				}
				// Set only after the handshake call returns without throwing.
				handshakeComplete = true;
			}
			catch (SslHandshakeException ex)
			{
				CertificateModel.CertificateChainElement[] chain = ex.CertificateChain.BSLA72eA4L();
				// Each chain element becomes one SSLFTPCertificate in the same order, and the
				// original exception is kept as the inner exception.
				SSLFTPCertificate[] certificates = new SSLFTPCertificate[chain.Length];
				for (int i = 0; i < certificates.Length; i++)
				{
					certificates[i] = new SSLFTPCertificate(chain[i]);
				}
				throw new SSLFTPException(ex.Message, certificates, ex);
			}
		}

		internal void SetWaitOnShutdown(bool wait)
		{
			((SslFtpSocket)controlSock).SecureSocket.u3bBpIUMVZ(wait);
		}

		internal void ShutdownSsl()
		{
			((SslFtpSocket)controlSock).SecureSocket.BXVB7nvroF(SecureProtocol.None);
			handshakeComplete = false;
		}

		internal override FTPDataSocket gIabilyE0J2(int port)
		{
			if (log.DebugEnabled)
			{
				log.Debug("Creating active data socket on port " + port.ToString());
			}
			// Cloning keeps the control socket's own settings intact while the copy's protocol is
			// forced to None. The data socket therefore opens unencrypted, and the data wrapper
			// receives the real protocol separately.
			SslSettings dataSSLProtocol = (SslSettings)(this.sslSettings.Clone());
			dataSSLProtocol.Protocol = SecureProtocol.None;
			BaseSocket socket = new SslFtpSocket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp, dataSSLProtocol, this.compatibilityFlags, this.logTag);
			BindActiveListener(port, socket);
			return new SslFtpActiveDataSocket((this.SecureDataChannel() ? this.sslSettings.Protocol : SecureProtocol.None), this.Connector, socket, this.compatibilityFlags);
		}

		internal override FTPDataSocket CreatePassiveDataSocket(string host, int port)
		{
			SslSettings dataSSLProtocol = (SslSettings)(this.sslSettings.Clone());
			dataSSLProtocol.Protocol = SecureProtocol.None;
			BaseSocket socket = new SslFtpSocket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp, dataSSLProtocol, this.compatibilityFlags, this.logTag);
			ConnectPassiveSocket(host, port, socket);
			// When the data channel is not marked secure, the wrapper gets SecureProtocol.None,
			// which makes its DataStream skip the handshake.
			return new SslFtpPassiveDataSocket((this.SecureDataChannel() ? this.sslSettings.Protocol : SecureProtocol.None), this.Connector, socket, this.compatibilityFlags);
		}

		public bool HandshakeComplete()
		{
			return handshakeComplete;
		}

		public void HandshakeComplete(bool value)
		{
			handshakeComplete = value;
		}

		public bool SecureDataChannel()
		{
			return secureDataChannel;
		}

		public void SecureDataChannel(bool value)
		{
			secureDataChannel = value;
		}

		private SslFtpSocket ControlSslSocket()
		{
			return (SslFtpSocket)controlSock;
		}

		public SSLFTPCertificate LocalCertificate()
		{
			return new SSLFTPCertificate(ControlSslSocket().SecureSocket.BWmBeSirvv());
		}
	}
}
