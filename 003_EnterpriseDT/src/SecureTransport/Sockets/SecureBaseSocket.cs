using System;
using System.IO;
using System.Net;
using EnterpriseDT.Net;
using System.Net.Sockets;

namespace SecureTransport.Sockets
{
	// a socket wrapper for a TlsSocket
	internal class SecureBaseSocket : BaseSocket
	{
		// our implementation
		protected TlsSocket innerSocket;

		//
		// Constructor.
		//
		public SecureBaseSocket(
			AddressFamily af, 
			SocketType tp, 
			ProtocolType pt, 
			SocketSettings sso
			) : base()
		{
			// logTag comes from the base class, so the inner socket logs under this wrapper's tag.
			innerSocket = new TlsSocket(af, tp, pt, sso, logTag);
		}

		//
		// Helper Constructor.
		//
		protected SecureBaseSocket(
			TlsSocket ss
			) : base()
		{
			// The wrapper takes on a socket that is already connected, such as one returned by
			// Accept.
			innerSocket = ss;
		}


		/// <summary>
		/// Sends the specified byte array to the remote host this socket is 
		/// connected to. 
		/// </summary>
		/// <param name="buf">the array of bytes to be sent</param>
		/// <param name="off">the array offset from which to start sending</param>
		/// <param name="len">the number of bytes to be sent in sequence</param> 
		/// <param name="flags">a combination of SocketFlags values</param>
		public override int Send(byte[] buf, int off, int len, 
			SocketFlags flags) 
		{
			return innerSocket.Send(buf, off, len, flags);
		}


		/// <summary>
		/// Blocks for up to a specified number of microseconds, waiting
		/// for the status of the underlying socket connection to this
		/// socket to be in the given mode. 
		/// </summary>
		/// <param name="microSeconds">
		/// The time to wait in microseconds for the status to change.
		/// </param>
		/// <param name="mode">the mode to wait for</param>
		public override bool Poll(int microSeconds, SelectMode mode) 
		{
			// You can never do a blocking select on a secure socket because
			// the negotiation cannot progress beyond the first send/write 
			// pair.
			return true;
		}


		/// <summary>
		/// Returns the number of bytes in the remote socket's input buffer.
		/// </summary>
		public override int Available
		{
			get
			{
				// The count comes straight from the inner secure socket.
				return innerSocket.Available;
			}
		}
		
		/// <summary>
		/// Accepts an waiting connection from the remote end of the socket,
		/// blocking until one is available, or an exception is thrown.
		/// </summary>
		public override BaseSocket Accept(int timeoutSeconds) 
		{
			// handle infinity
			if (timeoutSeconds == 0) {
				// Zero means no limit, so it becomes -1 before being turned into the poll wait.
				timeoutSeconds = -1;
			}

			// wait for incoming connection
			bool rv = innerSocket.Poll(timeoutSeconds*1000, 
				SelectMode.SelectRead);
			// Poll returning false means nothing arrived in the wait period, not that the
			// connection failed.
			if (rv == false) {
				// hit timeout
				innerSocket.Close();
				// The message shows the adjusted value, so it reads -1 if zero was passed in.
				throw new IOException("Failed to accept connection within " + 
					"timeout period (" + timeoutSeconds + ")");
			} else {
				// Each accepted connection gets its own wrapper through the protected constructor.
				// The cast needs the inner Accept to return a TlsSocket.
				return new SecureBaseSocket(
					(TlsSocket)
					innerSocket.Accept());
			}
		}


		/// <summary>
		/// Asynchronously accepts an incoming connection attempt and creates 
		/// a new socket object to handle remote host 
		/// communication.
		/// </summary>
		/// <param name="asyncCallback"></param>
		/// <param name="state"></param>
		public override IAsyncResult BeginAccept(
			AsyncCallback asyncCallback, object state) 
		{
			return innerSocket.BeginAccept(asyncCallback, state);
		}


		/// <summary>
		/// Asynchronously accepts an incoming connection attempt and creates 
		/// a new socket object to handle remote host 
		/// communication.
		/// </summary>
		/// <param name="asyncResult">An IAsyncResult object 
		/// returned by a call to the BeginAccept method.</param>
		public override BaseSocket EndAccept(IAsyncResult asyncResult) 
		{
			// This is wrapped the same way as the blocking Accept, so both paths return a
			// SecureBaseSocket.
			return new SecureBaseSocket(
				(TlsSocket)
				innerSocket.EndAccept(asyncResult));
		}


		/// <summary>
		/// Associates a socket with a local endpoint.
		/// </summary>
		/// <param name="localEP"></param>
		public override void Bind(EndPoint localEP) 
		{
			innerSocket.Bind(localEP);
		}


		/// <summary>
		/// Disables sends and receives on this socket.
		/// </summary>
		public override void Shutdown(SocketShutdown how) 
		{
			innerSocket.Shutdown(how);
		}

		/// <summary>
		/// This ends only the secure session, through ShutdownSecure. The connection stays open and
		/// the object stays usable, unlike Close.
		/// </summary>
		public void ResetSession() 
		{
			// The plain Shutdown above stops sends and receives on the connection, while this call
			// leaves the connection alone.
			innerSocket.ShutdownSecure();
		}


		/// <summary>
		/// Closes the socket connection and releases all associated 
		/// resources.
		/// </summary>
		public override void Close() 
		{
			innerSocket.Close();
			// Clearing the field lets Connected report false after Close. Every other member calls
			// through this field and needs it set.
			innerSocket = null;
		}


		/// <summary>
		/// Gets a Boolean value that indicates whether the
		/// socket is connected to a remote host. 
		/// </summary>
		public override bool Connected
		{
			get
			{
				// The field is null only after Close.
				if (innerSocket != null) {
					return innerSocket.Connected;
				} else {
					return false;
				}
			}
		}


		/// <summary>
		/// Connects to the remote endpoint.
		/// </summary>
		/// <param name="remoteEP">
		/// An EndPoint that represents the remote device. 
		/// </param>
		public override void Connect(EndPoint remoteEP) 
		{
			log.Info("Connecting to {0}", remoteEP.ToString());
			// This only opens the connection, and no handshake is done here. The caller starts it
			// through SecureSocket and then reads.
			innerSocket.Connect(remoteEP);
			
			// NOTE: don't perform authentication for now. App should call
			// AuthenticateAsClient and Read NOW.
		}


		/// <summary>
		/// Connects to the remote endpoint within the given timeout.
		/// </summary>
		/// <param name="remoteEP"></param>
		/// <param name="timeoutMs"></param>
		public override void Connect(EndPoint remoteEP, int timeoutMs) 
		{
			log.Info("Connecting to {0} with timeout {1} ms", 
				remoteEP.ToString(), timeoutMs);
			
			// handle infinity
			if (timeoutMs == 0) {
				// Zero means no limit here, and -1 is the value the wait handle treats as
				// infinite.
				timeoutMs = -1;
			}

			// get the IAsyncResult for this connect request
			IAsyncResult iar = innerSocket.BeginConnect(remoteEP, null, null);
			// A value of 0 was turned into -1 above, so WaitOne blocks until the connect finishes;
			// any positive value is a limit in milliseconds.
			bool success = iar.AsyncWaitHandle.WaitOne(timeoutMs, true);
			if (!success) {
				// The connect may still be pending when this is thrown; the caller gets an
				// IOException rather than a half-open socket.
				string msg = string.Format(
					"Failed to connect to {0} within timeout {1} ms",
					remoteEP.ToString(), timeoutMs);
				log.Error(msg);	
				throw new IOException(msg);
			}

			// do not call EndConnect here as client app requires ReceiveBuffer()
			// which is the same as Read(). However, BeginRead cannot be called
			// until the EndConnect method is called.

			// NOTE: don't perform authentication for now. App should call
			// AuthenticateAsClient and Read NOW.
		}


		/// <summary>
		/// Places the socket in a listening state.
		/// </summary>
		/// <param name="backLog"></param>
		public override void Listen(int backLog) 
		{
			innerSocket.Listen(backLog);
		}


		/// <summary>
		/// Returns the stream used to read and write data to the remote host.
		/// </summary>
		public override Stream GetStream()
		{
			// Passing true makes this the reading stream; use the overload taking a bool to get a
			// writing stream.
			return new SocketStream(innerSocket, 
				true);
		}


		/// <summary>
		/// Returns the stream used to read or write data to the remote host.
		/// </summary>
		/// <param name="receive">
		/// True to specify the stream use is for reading, otherwise false 
		/// for writing.
		/// </param>
		public override Stream GetStream(bool receive)
		{
			// receive is passed through unchanged: true gives a reading stream and false a writing
			// one.
			return new SocketStream(innerSocket, 
				receive);
		}


		/// <summary>
		/// Receives data from a bound socket into up a given array of bytes.
		/// </summary>
		/// <param name="buf"></param>
		public override int Receive(byte[] buf) 
		{
			return innerSocket.Receive(buf);
		}


		/// <summary>
		/// Begins to asynchronously receive data.
		/// </summary>
		/// <param name="buffer"></param>
		/// <param name="offset"></param>
		/// <param name="size"></param>
		/// <param name="socketFlags"></param>
		/// <param name="callback"></param>
		/// <param name="state"></param>
		public override IAsyncResult BeginReceive(byte[] buffer, 
			int offset, int size, SocketFlags socketFlags, 
			AsyncCallback callback, object state)
		{
			return innerSocket.BeginReceive(buffer, offset, size, 
				socketFlags, callback, state);
		}


		/// <summary>
		/// Ends a pending asynchronous read.
		/// </summary>
		/// <param name="asyncResult"></param>
		public override int EndReceive(IAsyncResult asyncResult)
		{
			return innerSocket.EndReceive(asyncResult);
		}


		/// <summary>
		/// Sends data to the socket.
		/// </summary>
		/// <param name="messageData"></param>
		public override int Send(byte[] messageData)
		{
			return innerSocket.Send(messageData);
		}


		/// <summary>
		/// Sets the specified option to the specified integer value.
		/// </summary>
		/// <param name="level"></param>
		/// <param name="name"></param>
		/// <param name="value"></param>
		public override void SetSocketOption(
			SocketOptionLevel level, SocketOptionName name, int value)
		{
			innerSocket.SetSocketOption(level, name, value);
		}


		/// <summary>
		/// Gets the local endpoint
		/// </summary>
		public override EndPoint LocalEndPoint
		{
			get
			{
				return innerSocket.LocalEndPoint;
			}
		}
		

		/// <summary>
		/// Gets the remote endpoint
		/// </summary>
		public override EndPoint RemoteEndPoint {
			get
			{
				return innerSocket.RemoteEndPoint;
			}
		}


		/// <summary>
		/// Gets the secure socket object which underpins this socket.
		/// </summary>
		public TlsSocket SecureSocket 
		{
			get
			{
				// This exposes the inner socket so callers can run the handshake and other
				// secure-only calls that this wrapper does not forward.
				return innerSocket;
			}
		}
	}
}
