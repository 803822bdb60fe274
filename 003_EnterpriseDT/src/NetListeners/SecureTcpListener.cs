using System;
using System.Net;
using System.Net.Sockets;

namespace NetListeners
{

	/// <summary>
	/// The listening socket is created and bound only in Start. Until then, GetLocalEndPoint
	/// reports the end point given to the constructor, and afterwards it reports the socket's
	/// actual one, so port 0 shows the assigned port.
	/// </summary>
	internal class SecureTcpListener
	{
		EndPoint localEndPoint;
		RawSockets.RawSocket listenerSocket;
		SocketSecurity.SecurityOptions options;

		/// <summary>
		/// Binds to all IPv4 interfaces on the given port.
		/// </summary>
		public SecureTcpListener(int port):this(IPAddress.Any, port)
		{
		}

		public SecureTcpListener(int port, SocketSecurity.SecurityOptions options):this(IPAddress.Any, port, options)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SecureTcpListener"/> class with the specified
		/// local address and port to bind the socket to.
		/// </summary> 
		/// <param name="localaddr">local <see cref="IPAddress"/> to bind to</param>
		/// <param name="port">local port to bind to</param>
		public SecureTcpListener(IPAddress localaddr, int port):this(new IPEndPoint(localaddr, port))
		{
		}

		public SecureTcpListener(IPAddress localaddr, int port, SocketSecurity.SecurityOptions options):this(new IPEndPoint(localaddr, port), options)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SecureTcpListener"/> class with the specified local
		/// end point.
		/// </summary>
		/// <param name="localEP">the <see cref="EndPoint"/> to bind the socket to</param>
		public SecureTcpListener(IPEndPoint localEP):this(localEP, new SocketSecurity.SecurityOptions(m.SecureProtocol.uPybh9P7L, (bv.nOftwJHSrkZ6RtVyxx4)null, IZwSojYl0klfckZkIEj.rO6tPFYyFhNnT0vR6Bt.uPybh9P7L))
		{
		}

		/// <summary>
		/// A null localEP throws at once. Options are not checked here and are handed to the socket
		/// in Start.
		/// </summary>
		public SecureTcpListener(IPEndPoint localEP, SocketSecurity.SecurityOptions options)
		{
			if (localEP == null)
				throw new ArgumentNullException();

			localEndPoint = localEP;
			this.options = options;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SecureTcpListener"/> class with an already existing
		/// listening socket.
		/// </summary>
		/// <param name="listener">the listening socket</param>
		protected SecureTcpListener(RawSockets.RawSocket listener, SocketSecurity.SecurityOptions options)
		{
			if (listener == null)
				throw new ArgumentNullException();

			listenerSocket = listener;
			localEndPoint = listener.LocalEndPoint;
			this.options = options;
		}


		/// <summary>
		/// True if listener is set
		/// </summary>
		protected bool IsSocketCreated()
		{
			return listenerSocket != null;
		}

		/// <summary>
		/// Actual binding endpoint of listener socket
		/// </summary>
		public EndPoint GetLocalEndPoint()
		{
			if (GetSocket() == null)
			{
				return localEndPoint;
			}
			else
			{
				return GetSocket().LocalEndPoint;
			}
		}

		/// <summary>
		/// Gets the socket which is used to listen (may be null).
		/// </summary>
		protected RawSockets.RawSocket GetSocket()
		{
			return listenerSocket;
		}

		protected SocketSecurity.SecurityOptions GetOptions()
		{
			return options;
		}
		
		/// <summary>
		/// Synchronously accepts an incoming connection.
		/// Throws an <see cref="InvalidOperationException"/> if the listener has not been started.
		/// </summary>
		public virtual RawSockets.RawSocket AcceptSocket()
		{
			// Blocks until a connection arrives and throws if Start has not run or Stop has been
			// called.
			if (GetSocket() == null)
				throw new System.InvalidOperationException();
		
			return (RawSockets.RawSocket)GetSocket().Accept();
		}

		/// <summary>
		/// Synchronously accepts an incoming connection and wraps it as a client.
		/// Throws an <see cref="InvalidOperationException"/> if the listener has not been started.
		/// </summary>
		public virtual SecureTcpClients.SecureTcpClient AcceptClient()
		{
			// This check comes before the wrapper is constructed, so no client object is built for
			// a stopped listener.
			if (GetSocket() == null)
				throw new System.InvalidOperationException();

			return new SecureTcpClients.SecureTcpClient(AcceptSocket());
		}

		/// <summary>
		/// Determines if there is a pending connection request
		/// </summary>
		/// <exception cref="InvalidOperationException">If the listener socket has not been created</exception>
		public virtual bool HasPendingRequest()
		{
			if (GetSocket() == null)
				throw new System.InvalidOperationException();

			return GetSocket().sFdSF8o18e(0, SelectMode.SelectRead);
		}

		/// <summary>
		/// Creates the listening socket, binds it to the local end point and
		/// starts listening. Does nothing if the socket already exists.
		/// </summary>
		public virtual void Start()
		{
			if (GetSocket() != null )
				return ;

			EndPoint localPt = GetLocalEndPoint();

			// The socket is always IPv4 TCP, so the end point must be an IPv4 address.
			listenerSocket = new RawSockets.RawSocket(AddressFamily.InterNetwork, SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp
				, GetOptions());

			try
			{
				GetSocket().Bind(localPt);

				// Set the backlog to MaxConnections 
				GetSocket().Listen(0x7fffffff);
			}
			catch
			{
				GetSocket().Close();
				listenerSocket = null;
				throw;
			}
		}


		/// <summary>
		/// Stops listening and releases the listening socket.
		/// </summary>
		/// <remarks>
		/// To start listening for new connections, <see cref="Start()"/> should be called again.
		/// </remarks>
		public virtual void Stop()
		{
			if (GetSocket() == null)
				return;
			
			GetSocket().Close();
			// Clearing the field lets a later Start create and bind a fresh socket, and makes the
			// accept methods throw until then.
			listenerSocket = null;
		}
	}
}
