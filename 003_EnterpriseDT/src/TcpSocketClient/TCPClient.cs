/*
 * Wraps a ClientSocket, created for IPv4 TCP with the given proxy settings, as a
 * connect-and-stream client. Constructors may bind a local endpoint or connect at once, and every
 * Connect overload ends in the IPEndPoint one, which records the connected state. GetStream makes
 * one SocketStream on first use and returns that same instance later, and Dispose closes it before
 * shutting down and closing the socket. The option properties write through SetSocketOption; their
 * getters pass the same level and name to mh2gRFge113 and cast its result.
 */
using System;
using System.Net;
using System.Net.Sockets;
using jXA8jty9VjDKSu8N5M7;
using glnTRmyfY3767wqEjTH;
using DmohEvsJk3D0AWXJVXG;

namespace TcpSocketClient{
    class TCPClient{
        /// <summary>
        /// Owned by this client and closed in Dispose; SetSocket can replace it.
        /// </summary>
        private   ClientSocket socket = null;
		/// <summary>
		/// Made lazily by GetStream and cleared by Dispose.
		/// </summary>
		private   SocketStream stream = null;
		private bool isConnected;
		private bool isDisposed = false;

public TCPClient(ProxySettings proxySettings)
		{
            socket = new ClientSocket(AddressFamily.InterNetwork,
				SocketType.Stream, ProtocolType.Tcp,proxySettings);
		}

public TCPClient(IPEndPoint localEndPoint, ProxySettings proxySettings) : this(proxySettings)
		{
			// Binding comes before any Connect call, so it fixes the local endpoint the later
			// connection uses.
			socket.Bind(localEndPoint);
		}

		
public TCPClient(string hostname, int  port, ProxySettings proxySettings) : this(proxySettings)
		{
			// The chained constructor has already made the socket by the time this check throws.
			if (hostname==null){
				throw new ArgumentNullException();
			}
			Connect(hostname,port);
		}


/// <summary>
/// Wraps a socket that is already connected, so it is marked connected without calling Connect and
/// without proxy settings.
/// </summary>
internal TCPClient(ClientSocket acceptedSocket)
		{
			socket = acceptedSocket;
			this.isConnected = true;
		}
						
public virtual void Connect(IPEndPoint remoteEndPoint)
		{
			GetSocket().Connect(remoteEndPoint);
			// Set only after Connect returns; if it throws, the flag keeps its old value.
			this.IsConnected = true;	
		}
			
		
public virtual void Connect(IPAddress address, int  port)
		{
			if (address==null){
				throw new ArgumentNullException();
			}
			Connect(new IPEndPoint(address,port));
		}
			
			
public virtual void Connect(string hostname, int  port)
		{
			if (hostname == null)
			{
				throw new ArgumentNullException();
			}
            IPHostEntry hostEntry = Dns.GetHostEntry(hostname);
            // Prefers the first IPv4 address, matching the InterNetwork socket: with an IPv6 and
            // an IPv4 address listed, the IPv4 one is used; with no IPv4 address, the first entry
            // is tried.
            IPAddress address=Array.Find(hostEntry.AddressList, a => a.AddressFamily == AddressFamily.InterNetwork) ?? hostEntry.AddressList[0];
			Connect(address,port);
		}
			
			
public virtual SocketStream GetStream()
		{
			if (this.IsDisposed)
			{
				throw new System.ObjectDisposedException(this.GetType().FullName);
			}

            // Checked on each call, so the cached stream is not handed out once the socket reports
            // it is not connected.
            if (!this.GetSocket().Connected)
			{
                throw new System.InvalidOperationException();
			}

			if (NetworkStream == null)
			{
                NetworkStream = new SocketStream(this.GetSocket(), false);
			}

			return this.NetworkStream;
		}
		
		
/// <summary>
/// Public route to Dispose, which is protected.
/// </summary>
public void Close2()
		{
			Dispose();
		}

protected virtual void Dispose()
		{
			if (!IsDisposed)
			{
				// Flags are set first, so a second call does nothing.
				this.IsDisposed = true;
				this.IsConnected = false;
                
				if (NetworkStream != null)
				{
					NetworkStream.Close();
					NetworkStream = null;
				}

                if (this.socket.Connected)
				{
					// Shutdown errors are swallowed so that Close below still runs.
					try{this.socket.Shutdown(SocketShutdown.Both);}catch{}
				}

                this.socket.Close();
			}
		}


public System.Net.Sockets.LingerOption LingerState
		{
			get { return (System.Net.Sockets.LingerOption) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.Linger); }
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.Linger, (object)value); }
		}

public bool DebugEnabled
		{
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.Debug) != 0; }
			// Writes 1 for true and 0 for false; the getter treats any nonzero value as true.
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.Debug, (value ? 1 : 0)); }
		}

public int ReceiveBufferSize
		{
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveBuffer); }
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveBuffer, value); }
		}

public int ReceiveTimeout
		{
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout); }
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, value); }
		}

public int SendBufferSize
		{
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendBuffer); }
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendBuffer, value); }
		}

public int SendTimeout
		{
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout); }
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, value); }
		}

protected ClientSocket GetSocket(){
		    return  socket;
		}

protected void SetSocket(ClientSocket value){
		    socket = value;
		}


protected bool IsConnected
		{
			get { return isConnected; }
			set { isConnected = value; }
		}


protected bool IsDisposed
		{
			get { return this.isDisposed; }
			set { this.isDisposed = value; }
		}


protected SocketStream NetworkStream
		{
			get { return this.stream; }
			set { this.stream = value; }
		}
    }
}
