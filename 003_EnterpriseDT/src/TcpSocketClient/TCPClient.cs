using System;
using System.Net;
using System.Net.Sockets;
using jXA8jty9VjDKSu8N5M7;
using glnTRmyfY3767wqEjTH;
using DmohEvsJk3D0AWXJVXG;

namespace TcpSocketClient{
    class TCPClient{
        private   ClientSocket socket = null;
		private   SocketStream stream = null;
		private bool isConnected;
		private bool isDisposed = false;

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public TCPClient(ProxySettings proxySettings)
		{
            socket = new ClientSocket(AddressFamily.InterNetwork,
				SocketType.Stream, ProtocolType.Tcp,proxySettings);
		}

	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public TCPClient(IPEndPoint localEndPoint, ProxySettings proxySettings) : this(proxySettings)
		{
			socket.Bind(localEndPoint);
		}

		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public TCPClient(string hostname, int  port, ProxySettings proxySettings) : this(proxySettings)
		{
			if (hostname==null){
				throw new ArgumentNullException();
			}
			Connect(hostname,port);
		}


      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
internal TCPClient(ClientSocket acceptedSocket)
		{
			socket = acceptedSocket;
			this.isConnected = true;
		}
						
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public virtual void Connect(IPEndPoint remoteEndPoint)
		{
			GetSocket().Connect(remoteEndPoint);
			this.IsConnected = true;	
		}
			
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public virtual void Connect(IPAddress address, int  port)
		{
			if (address==null){
				throw new ArgumentNullException();
			}
			Connect(new IPEndPoint(address,port));
		}
			
			
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public virtual void Connect(string hostname, int  port)
		{
			if (hostname == null)
			{
				throw new ArgumentNullException();
			}
            IPHostEntry hostEntry = Dns.GetHostEntry(hostname);
            IPAddress address=hostEntry.AddressList[0];
			Connect(address,port);
		}
			
			
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public virtual SocketStream GetStream()
		{
			if (this.IsDisposed)
			{
				throw new System.ObjectDisposedException(this.GetType().FullName);
			}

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
		
		
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public void Close2()
		{
			Dispose();
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
protected virtual void Dispose()
		{
			if (!IsDisposed)
			{
				this.IsDisposed = true;
				this.IsConnected = false;
                
				if (NetworkStream != null)
				{
					NetworkStream.Close();
					NetworkStream = null;
				}

                if (this.socket.Connected)
				{
					try{this.socket.Shutdown(SocketShutdown.Both);}catch{}
				}

                this.socket.Close();
			}
		}


public System.Net.Sockets.LingerOption LingerState
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return (System.Net.Sockets.LingerOption) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.Linger); }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.Linger, (object)value); }
		}

public bool DebugEnabled
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Tcp, System.Net.Sockets.SocketOptionName.Debug) != 0; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Tcp, System.Net.Sockets.SocketOptionName.Debug, (value ? 1 : 0)); }
		}

public int ReceiveBufferSize
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveBuffer); }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveBuffer, value); }
		}

public int ReceiveTimeout
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout); }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, value); }
		}

public int SendBufferSize
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendBuffer); }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendBuffer, value); }
		}

public int SendTimeout
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return (int) GetSocket().mh2gRFge113(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout); }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { GetSocket().SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, value); }
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
protected ClientSocket GetSocket(){
		    return  socket;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
protected void SetSocket(ClientSocket value){
		    socket = value;
		}


protected bool IsConnected
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return isConnected; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { isConnected = value; }
		}


protected bool IsDisposed
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return this.isDisposed; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { this.isDisposed = value; }
		}


protected SocketStream NetworkStream
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return this.stream; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set { this.stream = value; }
		}
    }
}
