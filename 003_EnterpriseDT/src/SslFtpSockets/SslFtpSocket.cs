/*
 * Adapts an SslSocket to the BaseSocket interface used by the FTP code, forwarding most calls and
 * wrapping accepted connections in new SslFtpSocket objects. Close drops the inner socket
 * reference, which makes Connected false and lets a later Connect build a fresh SslSocket from the
 * stored address family, socket type, protocol and SSL settings. Timed operations map a timeout of
 * 0 to -1 before waiting. Streams come from SslFtpStream, built with the stored compatibility
 * flags.
 */
using SslSocketLayer;
using EnterpriseDT.Util.Debug;
using ivug1yBVbwZhGvm0fBB;
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace SslFtpSockets
{
	internal class SslFtpSocket : EnterpriseDT.Net.BaseSocket
	{
		public SslFtpSocket(AddressFamily addressFamily, SocketType socketType, ProtocolType protocolType, SslConfiguration.SslSettings sslSettings, EnterpriseDT.Net.Ftp.SecureFTPCompatibilityFlags compatibilityFlags, ILogTag logTag) : base(addressFamily, socketType, protocolType, logTag)
		{
			this.sslSettings = sslSettings;
			this.compatibilityFlags = compatibilityFlags;
			this.innerSocket = new SslSocket(addressFamily, socketType, protocolType, sslSettings, logTag);
		}

		/// <summary>
		/// Used for accepted connections; the SSL settings and compatibility flags are not set
		/// here, so they keep their default values.
		/// </summary>
		protected SslFtpSocket(SslSocket socket)
		{
			this.innerSocket = socket;
		}

		public override EnterpriseDT.Net.BaseSocket Accept(int timeout)
		{
			// Timeout is in milliseconds and Poll takes microseconds, so 5 becomes 5000, while 0
			// becomes -1 and so -1000.
			if (timeout == 0)
			{
				timeout = -1;
			}
			bool readable = this.innerSocket.Poll(timeout * 1000, SelectMode.SelectRead);
			// Checked after the wait, because a Close during the wait leaves the field null.
			if (this.innerSocket == null)
			{
				throw new IOException("Failed to accept connection");
			}
			// A wait that ends with nothing to accept closes the listening socket before throwing.
			if (!readable)
			{
				this.innerSocket.Close();
				throw new IOException("Failed to accept connection within timeout period (" + timeout.ToString() + ")");
			}
			return new SslFtpSocket((SslSocket)this.innerSocket.Accept());
		}

		public override IAsyncResult BeginAccept(AsyncCallback callback, object state)
		{
			return this.innerSocket.BeginAccept(callback, state);
		}

		public override EnterpriseDT.Net.BaseSocket EndAccept(IAsyncResult asyncResult)
		{
			return new SslFtpSocket((SslSocket)this.innerSocket.EndAccept(asyncResult));
		}

		public override void Bind(EndPoint localEP)
		{
			this.innerSocket.Bind(localEP);
		}

		public void Reset()
		{
			this.innerSocket.wXyBFweVPM();
		}

		public override bool Poll(int microSeconds, SelectMode mode)
		{
			// Reports readiness for any wait time and mode without asking the inner socket.
			return true;
		}

		public override int Available
		{
			get
			{
				return this.innerSocket.Available;
			}
		}

		public override void Shutdown(SocketShutdown how)
		{
			this.innerSocket.Shutdown(how);
		}

		public override void Close()
		{
			// Taking a local copy and clearing the field first makes a second Close do nothing and
			// makes Connected report false at once.
			SslSocket socket = this.innerSocket;
			this.innerSocket = null;
			if (socket != null)
			{
				socket.Close();
			}
		}

		public override bool Connected
		{
			get
			{
				return this.innerSocket != null && this.innerSocket.Connected;
			}
		}

		public override void Connect(EndPoint remoteEP)
		{
			SslFtpSocket.Log.Info("Connecting to {0}", new object[]
			{
				remoteEP.ToString()
			});
			// After Close the inner socket is recreated here from the stored settings, so the
			// wrapper can connect again.
			if (this.innerSocket == null)
			{
				this.innerSocket = new SslSocket(this.addressFamily, this.socketType, this.protocolType, this.sslSettings, this.logTag);
			}
			this.innerSocket.Connect(remoteEP);
		}

		public override void Connect(EndPoint remoteEP, int timeout)
		{
			SslFtpSocket.Log.Info("Connecting to {0} with timeout {1} ms", new object[]
			{
				remoteEP.ToString(),
				timeout
			});
			if (this.innerSocket == null)
			{
				this.innerSocket = new SslSocket(this.addressFamily, this.socketType, this.protocolType, this.sslSettings, this.logTag);
			}
			// 0 becomes -1, which WaitHandle.WaitOne treats as an unlimited wait; any other value
			// is the wait in milliseconds.
			if (timeout == 0)
			{
				timeout = -1;
			}
			IAsyncResult asyncResult = this.innerSocket.BeginConnect(remoteEP, null, null);
			bool connected = asyncResult.AsyncWaitHandle.WaitOne(timeout, false);
			// A Close during the wait leaves the field null, and this is reported as a closed
			// socket rather than as a timeout.
			if (this.innerSocket == null)
			{
				string closedError = string.Format("Failed to connect to {0}: socket has been closed", remoteEP.ToString());
				SslFtpSocket.Log.Error(closedError);
				throw new IOException(closedError);
			}
			if (connected)
			{
				this.innerSocket.EndConnect(asyncResult);
				SslFtpSocket.Log.Debug("Successfully connected to {0}", new object[]
				{
					remoteEP.ToString()
				});
				return;
			}
			// On timeout the inner socket is closed, and an IOException names the end point and
			// the wait used.
			this.innerSocket.Close();
			string timeoutError = string.Format("Failed to connect to {0} within timeout {1} ms", remoteEP.ToString(), timeout);
			SslFtpSocket.Log.Error(timeoutError);
			throw new IOException(timeoutError);
		}

		public override void Listen(int backlog)
		{
			this.innerSocket.Listen(backlog);
		}

		public override Stream GetStream()
		{
			// The stream owns the socket by default, as if GetStream(true) were called.
			return new SslFtpStream(this.innerSocket, this.compatibilityFlags, true);
		}

		public override Stream GetStream(bool ownsSocket)
		{
			return new SslFtpStream(this.innerSocket, this.compatibilityFlags, ownsSocket);
		}

		public override int Receive(byte[] buffer)
		{
			return this.innerSocket.Receive(buffer);
		}

		public override IAsyncResult BeginReceive(byte[] buffer, int offset, int size, SocketFlags socketFlags, AsyncCallback callback, object state)
		{
			return this.innerSocket.BeginReceive(buffer, offset, size, socketFlags, callback, state);
		}

		public override int EndReceive(IAsyncResult asyncResult)
		{
			return this.innerSocket.EndReceive(asyncResult);
		}

		public override int Send(byte[] buffer)
		{
			return this.innerSocket.Send(buffer);
		}

		public override int Send(byte[] buffer, int offset, int size, SocketFlags socketFlags)
		{
			return this.innerSocket.Send(buffer, offset, size, socketFlags);
		}

		public override void SetSocketOption(SocketOptionLevel optionLevel, SocketOptionName optionName, int optionValue)
		{
			this.innerSocket.SetSocketOption(optionLevel, optionName, optionValue);
			// Send and receive timeouts are also copied into the single Timeout value, so the last
			// one set wins. For example, SendTimeout 30000 then ReceiveTimeout 10000 leaves
			// Timeout at 10000. Other options only go to the socket option.
			if (optionLevel == SocketOptionLevel.Socket)
			{
				if (optionName == SocketOptionName.SendTimeout || optionName == SocketOptionName.ReceiveTimeout)
				{
					this.innerSocket.Timeout = optionValue;
				}
			}
		}

		public override EndPoint LocalEndPoint
		{
			get
			{
				return this.innerSocket.LocalEndPoint;
			}
		}

		public override EndPoint RemoteEndPoint
		{
			get
			{
				return this.innerSocket.RemoteEndPoint;
			}
		}

		public SslSocket SecureSocket
		{
			get
			{
				return this.innerSocket;
			}
		}

		protected SslSocket innerSocket;

		protected SslConfiguration.SslSettings sslSettings;

		protected EnterpriseDT.Net.Ftp.SecureFTPCompatibilityFlags compatibilityFlags;

		protected static EnterpriseDT.Util.Debug.Logger Log = EnterpriseDT.Util.Debug.Logger.GetLogger("SSLFTPSocket");
	}
}
