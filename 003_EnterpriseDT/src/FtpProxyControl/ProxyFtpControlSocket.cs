namespace FtpProxyControl
{
	using System;
	using System.Net;
	using System.Net.Sockets;
	using System.Text;
	
	using EnterpriseDT.Net;
	using EnterpriseDT.Net.Ftp;
	using EnterpriseDT.Net.Proxy;
	using EnterpriseDT.Util.Debug;
	using EnterpriseDT.Util.Socks;
	
	using ProxyTunnels;
	
	/// <summary> 
	/// This class extends the base FTPControlSocket to add support for IPv6 and
	/// socks.
	/// 
	/// <p>It overrides the various methods to cope with different socket protocol
	/// structures.</p>
	/// </summary>
	internal class ProxyFtpControlSocket : EnterpriseDT.Net.Ftp.FTPControlSocket
	{
		
		/// <summary> Marks the start of the port in an EPSV reply</summary>
		private const string EpsvPortStart = "(|||";
		
		/// <summary> Marks the end of the port in an EPSV reply</summary>
		private const string EpsvPortEnd = "|)";
		
		/// <summary> Debug logger</summary>
		private static EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("ExFTPControlSocket");
		
		/// <summary> Used to initiate the control connection if using a proxy.</summary>
		protected ProxyConnector proxyConnector;
		
		/// <summary> The address of the proxy</summary>
		protected System.Net.IPEndPoint proxyEndPoint;
		
		/// <summary> Should EPRT and EPSV be forced when using IPv4 connections</summary>
		private bool forceConnectModeExtensions;
		
		/// <summary> Construct the new control-channel.</summary>
		/// <param name="socksContext">
		/// null if not using SOCKS.
		/// 
		/// </param>
		/// <param name="proxySettings">
		/// The proxy settings to use.
		/// 
		/// </param>
		/// <param name="host">
		/// The remote address of the server.
		/// 
		/// </param>
		/// <param name="controlPort">
		/// The listening-control port of the remote host.
		/// 
		/// </param>
		/// <param name="connectTimeout">
		/// The connection timeout for the ftp-socket.
		/// 
		/// </param>
		/// <param name="encoding">
		/// the encoding of the server.
		/// 
		/// </param>
        /// <param name="tag">
        /// logtag for logging purposes
        /// </param>
		internal ProxyFtpControlSocket(EnterpriseDT.Util.Socks.SocksContext socksContext, EnterpriseDT.Net.Proxy.ProxySettings proxySettings, System.String host, int controlPort, int connectTimeout, System.Text.Encoding encoding, EnterpriseDT.Util.Debug.ILogTag tag)
			: base(tag)
		{
			// The control socket is TCP; on a direct connection it takes the address family of
			// the server, otherwise it is IPv4.
			AddressFamily family = (socksContext == null && (proxySettings == null || proxySettings.ProxyType == ProxyType.NoProxy)) ? AddressUtilities.Resolve(host).AddressFamily : AddressFamily.InterNetwork;
			BaseSocket socket = new StandardSocket(family, SocketType.Stream, ProtocolType.Tcp, tag);

            this.InitializeProxy(socket, socksContext, proxySettings, host, controlPort, connectTimeout, encoding);
		}

		/// <summary>
		/// Whether EPRT and EPSV are used for IPv4 connections too.
		/// </summary>
		internal bool ForceConnectModeExtensions
		{
            get { return forceConnectModeExtensions; }
            set { forceConnectModeExtensions = value; }
		}

	    /// <summary> Creates the control-channel.</summary>
	    /// <param name="socket">the already constructed base-socket
	    /// </param>
	    /// <param name="socksContext">
	    /// null if not using SOCKS.
	    /// 
	    /// </param>
	    /// <param name="proxySettings">
	    /// The proxy settings to use.
	    /// 
	    /// </param>
	    /// <param name="host">
	    /// The remote address of the server.
	    /// 
	    /// </param>
	    /// <param name="controlPort">
	    /// The listening-control port of the remote host.
	    /// 
	    /// </param>
	    /// <param name="connectTimeout">
	    /// The connection timeout for the ftp-socket.
	    /// 
	    /// </param>
	    /// <param name="encoding">
	    /// the encoding of the server.
	    /// </param>
        protected void InitializeProxy(EnterpriseDT.Net.BaseSocket socket, EnterpriseDT.Util.Socks.SocksContext socksContext, EnterpriseDT.Net.Proxy.ProxySettings proxySettings, System.String host, int controlPort, int connectTimeout, System.Text.Encoding encoding)
        {
            // A SOCKS context takes precedence over the proxy settings; with neither,
            // proxyConnector stays null and connections go direct.
            if (socksContext != null)
            {
                proxyConnector = ProxyConnectorFactory.CreateSocksConnector(socksContext);
                proxyEndPoint = new System.Net.IPEndPoint(socksContext.ProxyAddress, socksContext.ProxyPort);
                proxyConnector.SetProxyEndPoint(proxyEndPoint);
            }
            else if (proxySettings != null && proxySettings.ProxyType != ProxyType.NoProxy)
            {
                proxyConnector = ProxyConnectorFactory.CreateProxyConnector(proxySettings);
				// The proxy host name is resolved once here, so a later address change of the
				// proxy is not seen.
				proxyEndPoint = new System.Net.IPEndPoint(AddressUtilities.Resolve(proxySettings.ProxyAddress), proxySettings.ProxyPort);
				
				proxyConnector.SetProxyEndPoint(proxyEndPoint);
			}
			
			// The proxy has to be set up before the socket is initialised, because the connect
			// step reads proxyConnector and proxyEndPoint.
			this.InitializeSocket(socket, host, controlPort, connectTimeout, encoding);

            if (log.DebugEnabled)
            {
                log.Debug("Created control-socket: " +
                    "SocksContext=" + socksContext + ", ProxySettings=" + proxySettings +
                    ", RemoteHost=" + host + ", controlPort=" + controlPort + ", timeout=" + connectTimeout);
            }
		}

		/// <summary> Constructor for subclasses.
		/// </summary>
        /// <param name="tag">
        /// logtag for logging purposes
        /// </param>
        protected ProxyFtpControlSocket(EnterpriseDT.Util.Debug.ILogTag tag) : base(tag)
		{
		}
		
		/// <summary> Connect to the server.</summary>
		/// <param name="socket">socket to connect
		/// </param>
		/// <param name="host">remote host address
		/// </param>
		/// <param name="port">destination port
		/// 
		/// </param>
		/// <throws>  UnknownHostException if could not resolve. </throws>
		/// <throws>  IOException if could not connect or proxy error. </throws>
        internal override void ConnectToServer(EnterpriseDT.Net.BaseSocket socket, System.String host, int port)
		{
			
			if (proxyConnector == null)
			{
				// remoteAddr is set only on a direct connection, and the EPSV handling later
				// connects to this address.
				remoteAddr = AddressUtilities.Resolve(host);
				
				if (log.DebugEnabled)
				{
					log.Debug("Connecting directly to ftp-server " + host + ":" + port);
				}
                socket.Connect(new System.Net.IPEndPoint(remoteAddr, port), timeout);
                return;
			}
			
			if (log.DebugEnabled)
			{
				log.Debug("Connecting to proxy " + proxyEndPoint.Address + ":" + proxyEndPoint.Port);
			}
			
			// When proxied, TCP goes to the proxy first and the connector then asks it to reach
			// host:port.
			socket.Connect(proxyEndPoint, timeout);
			
			if (log.DebugEnabled)
			{
				log.Debug("Sending proxy connect request " + host + ":" + port);
			}

            proxyConnector.Connect(socket, host, port);

		}
		
		/// <summary> 
		/// Creates a new ExFTPDataSocket in active mode.
		/// </summary>
		/// <returns> A new data socket.
		/// 
		/// </returns>
		/// <throws>  IOException if could not create </throws>
        internal override EnterpriseDT.Net.Ftp.FTPDataSocket CreateActiveDataSocket(int port)
		{
            log.Debug("NewActiveDataSocket(" + port + ")");
            
            BaseSocket dataSock = new StandardSocket(controlSock.AddressFamily, SocketType.Stream, ProtocolType.Tcp, logTag);
            
			this.BindActiveListener(port, dataSock);
			
			return new ProxiedActiveDataSocket(proxyConnector, dataSock);
		}
		
		/// <summary> Sets the platform dependent PORT or EPRT.</summary>
		/// <throws>  IOException if a communication problem occurs </throws>
        internal override void SendPortCommand(System.Net.IPEndPoint endPoint)
        {
            string newPort;
            
            // Plain PORT is used unless the control connection is IPv6 or the extensions are
            // forced.
            if (this.controlSock.AddressFamily != AddressFamily.InterNetworkV6 && this.ForceConnectModeExtensions == false)
            {
                base.SendPortCommand(endPoint);
            }
            else
            {
                StringBuilder eprtBuffer = new StringBuilder("EPRT |");
                if (this.controlSock.AddressFamily == AddressFamily.InterNetworkV6)
                {
                    eprtBuffer.Append("2");
                } else {
                    eprtBuffer.Append("1");                
                }
                eprtBuffer.Append("|");
                string ip = endPoint.Address.ToString();
                // A configured active IP replaces the endpoint address, which matters when the
                // local address is not reachable from the server.
                if (activeIPAddress != null)
                {
                    log.Info("Forcing use of fixed IP for EPRT command");
                    ip = activeIPAddress.ToString();
                }
                eprtBuffer.Append(ip);
                eprtBuffer.Append("|");
                eprtBuffer.Append(endPoint.Port);
                eprtBuffer.Append("|");
				
                newPort = eprtBuffer.ToString();
			    FTPReply reply = SendCommand(newPort);
			    ValidateReply(reply, new string[]{"200"});
			}
		}

		/// <summary> Platform dependent PASV or EPSV mode creation.</summary>
		/// <returns> Created data-socket.
		/// 
		/// </returns>
		/// <throws>  IOException if a communication problem occurs while sending the PASV or EPSV command. </throws>
        protected override EnterpriseDT.Net.Ftp.FTPDataSocket CreateDataSocketPASVInternal()
		{
            // The same rule as for EPRT: EPSV is used only for IPv6 or when forced.
            if (this.controlSock.AddressFamily != AddressFamily.InterNetworkV6 && this.ForceConnectModeExtensions == false)
            {
                return base.CreateDataSocketPASVInternal();
            }
            FTPReply reply = SendCommand("EPSV");
            ValidateReply(reply, new string[]{"229"});
            
            // Format of reply should be:
            // 229 Entering Extended Passive Mode (|||port|)
            string replyText = reply.ReplyText;
            // The port is the text between "(|||" and "|)", so "229 Entering Extended Passive Mode
            // (|||6446|)" gives 6446; a reply without these markers makes Substring or Parse
            // throw.
            int start = replyText.IndexOf(EpsvPortStart);
            start += EpsvPortStart.Length;
            int end = replyText.IndexOf(EpsvPortEnd);
            string portStr = replyText.Substring(start, end - start).Trim();
            int port = Int32.Parse(portStr);
            // EPSV gives only a port, so the data connection goes to the address the control
            // connection was made to (the remote host name when going through a proxy).
            string ip = proxyConnector == null ? remoteAddr.ToString() : remoteHost;
            return CreatePassiveDataSocket(ip, port);
		}		
		
		
		/// <summary> Establishes a connection-listening thread for the data.
		/// socket
		/// </summary>
		/// <throws>  IOException if a communication problem occurs while creating the lister. </throws>
        protected void BindActiveListener(int port, EnterpriseDT.Net.BaseSocket socket)
		{
            try
            {
                if (this.proxyConnector == null)
                {
                    // Bind
                    if (log.DebugEnabled)
                    {
                        log.Debug("Binding " + ((System.Net.IPEndPoint)controlSock.LocalEndPoint).Address);
                    }
                    // Binding to any local address; the address advertised in PORT is the control
                    // connection's local address, paired with the port the listener actually got.
                    System.Net.IPEndPoint tmpBindAddr = new System.Net.IPEndPoint(controlSock.AddressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, port);
                    log.Debug("NewActiveDataSocket(" + tmpBindAddr + ")");
                    socket.Bind(tmpBindAddr);
                    // The backlog is 5.
                    socket.Listen(5);
                    // Send PORT command
                    tmpBindAddr = new System.Net.IPEndPoint(((System.Net.IPEndPoint)controlSock.LocalEndPoint).Address, ((System.Net.IPEndPoint)socket.LocalEndPoint).Port);
                    SendPortCommand(tmpBindAddr);
                }
                else
                {
                    // HTTP proxy can't do active mode
                    if (this.proxyConnector.ProxySettings.ProxyType == ProxyType.Http)
                    {
                        // An HTTP proxy cannot accept incoming connections, so active mode is
                        // refused outright.
                        throw new FTPException("HTTP proxy will not work for active (PORT) mode. Switch to passive (PASV) mode");
                    }
                    // The order is to connect first before giving the address to proxy
                    SetSocketOptions(socket, timeout);
                    
					// Connect to the proxy
					log.Debug("Connecting to proxy");
					// The proxy has to be connected before Listen, because the listen request
					// travels over this socket.
					socket.Connect(proxyEndPoint);
					
					if (log.DebugEnabled)
					{
						log.Debug("Requesting proxy to listen to connections from " + remoteHost);
					}
					
					// Tell the proxy what to listen for
					proxyConnector.Listen(socket, remoteHost);
					
					// Send PORT command with proxy address
					SendPortCommand(((ProxyEndpointProvider) proxyConnector).GetListenEndPoint());
				}
			}
			catch (System.Exception e)
			{
				// The socket is closed on any failure so it does not leak, and the exception is
				// rethrown unchanged.
				log.Error("Failed to create listening socket", e);
				socket.Close();
				throw;
			}
		}
		
		/// <summary> Platform dependent factory for creating a passive data socket.</summary>
        internal override EnterpriseDT.Net.Ftp.FTPDataSocket CreatePassiveDataSocket(System.String address, int port)
		{
			
            log.Debug("NewPassiveDataSocket(" + address + "," + port + ")");

            BaseSocket dataSock = new StandardSocket(controlSock.AddressFamily, SocketType.Stream, ProtocolType.Tcp, logTag);

			this.ConnectDataSocket(address, port, dataSock);
			
			return new ProxiedPassiveDataSocket(proxyConnector, dataSock);
		}
		
		/// <summary> Establishes a data connection.</summary>
        protected void ConnectDataSocket(string address, int port, EnterpriseDT.Net.BaseSocket socket)
		{
			// Through a proxy, a PASV address may be internal to the server's network, so when
			// substitution is on the host used for the control connection is connected instead.
			if (this.proxyConnector != null && AutoPassiveIPSubstitution)
			{
				if (log.IsEnabledFor(Level.DEBUG))
				{
					log.Debug(String.Format("Substituting server supplied IP ({0}) with remote host ({1})", address, remoteHost));
				}
				// If we are using a proxy some servers will send an internal address
				// resulting in connecting issues in the data session. We
				// substitute the internal address with the remote host
				// address we used for creating the original socket, which
				// should be where the PASV request was sent to and thus
				// our data connection should come from =)
				address = remoteHost;
			}

            try
            {
                SetSocketOptions(socket, timeout);
                // ConnectToServer sends the data connection through the same proxy as the control
                // connection.
                this.ConnectToServer(socket, address, port);
            }
            catch (System.Exception e)
            {
                log.Error("Failed to create connecting socket", e);
                socket.Close();
                throw;
            }
		}
	}
}
