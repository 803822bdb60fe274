/*
 * Wraps a passive FTP data connection whose SSL handshake is put off until the first request for
 * its data stream. Closing it can send an SSL shutdown before the socket is closed. Two
 * compatibility flags turn off the shutdown exchange and the wait for it to finish.
 */
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Util.Debug;
using SslSocketLayer;
using SslFtpSockets;
using System;
using System.IO;
using System.Net.Sockets;
using Proxies;

namespace SslFtpPassive
{
	internal class SslFtpPassiveDataSocket : ProxyPassiveSockets.PassiveDataSocket
	{
		internal SslFtpPassiveDataSocket(SecureProtocol protocol, ProxyConnector connector, EnterpriseDT.Net.BaseSocket socket, SecureFTPCompatibilityFlags compatibilityFlags) : base(connector, socket)
		{
			this.protocol = protocol;
			this.compatibilityFlags = compatibilityFlags;
			// Both behaviours default to on; setting SSLDisableDataClosure or
			// SSLDisableDataWaitOnClose turns the matching one off.
			this.useSslClosure = ((compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableDataClosure) == 0);
			this.waitOnClose = ((compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableDataWaitOnClose) == 0);
			this.handshakeDone = false;
			if (this.log.DebugEnabled)
			{
				this.log.Debug("Created passive data-socket: Protocol={0}, CompatibilityFlags={1}, UseSSLClosure={2}, WaitOnClose={3}", new object[]
				{
					protocol,
					compatibilityFlags,
					this.useSslClosure,
					this.waitOnClose
				});
			}
		}

		private SslSocket SecureSocket()
		{
			return ((SslFtpSocket)this.ftODLqyiIN).SecureSocket;
		}

		internal override Stream DataStream()
		{
			// The handshake runs at most once, on the first call, and only when a protocol other
			// than None was given; later calls only fetch the stream.
			if (this.protocol != SecureProtocol.None && !this.handshakeDone)
			{
				this.log.Debug("Beginning " + this.protocol.ToString() + " handshake on passive data-channel");
				this.SecureSocket().BXVB7nvroF(this.protocol);
				this.handshakeDone = true;
				this.log.Debug("Handshake complete");
			}
			return this.ftODLqyiIN.GetStream();
		}

		internal override bool Poll(int microSeconds, SelectMode mode)
		{
			// Reports readiness whatever the wait time or mode.
			return true;
		}

		internal override int Available
		{
			get
			{
				return this.SecureSocket().Available;
			}
		}

		internal override void Close()
		{
			if (this.SecureSocket().Connected)
			{
				this.log.Debug("Closing passive data-channel.");
				// The shutdown exchange is started only when closure is enabled and D26BnHSYq7
				// returns non-zero. Without waitOnClose the asynchronous shutdown is left running
				// while the socket is closed below.
				if (this.useSslClosure && this.SecureSocket().D26BnHSYq7() != 0)
				{
					this.log.Debug("Starting BeginShutdownSSL on passive data socket");
					IAsyncResult asyncResult = this.SecureSocket().BeginShutdownSSL(null, null);
					if (this.waitOnClose)
					{
						this.SecureSocket().EndShutdownSSL(asyncResult);
						this.log.Debug("Completed EndShutdownSSL on passive data socket complete");
					}
					else
					{
						this.log.Debug("Not waiting for EndShutdownSSL");
					}
				}
				this.log.Debug("Closing passive data-channel explicitly");
				this.SecureSocket().Close();
				this.log.Debug("Passive data-channel closed");
				return;
			}
			// An unconnected socket is left as it is; the call only logs.
			this.log.Debug("Attempt to close unconnected passive data-channel.");
		}

		private SecureProtocol protocol;

		private SecureFTPCompatibilityFlags compatibilityFlags;

		private bool useSslClosure = false;

		private bool waitOnClose = false;

		private bool handshakeDone = false;

		private Logger log = Logger.GetLogger("SSLFTPPassiveDataSocket");
	}
}
