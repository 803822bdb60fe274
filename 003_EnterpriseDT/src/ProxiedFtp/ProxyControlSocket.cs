namespace ProxiedFtp;


/// <summary>
/// Control socket that routes the FTP control and data connections through a SOCKS or non-HTTP
/// proxy when one is configured, and connects directly otherwise.
/// </summary>
internal class ProxyControlSocket : EnterpriseDT.Net.Ftp.FTPControlSocket
{
    /// <summary>
    /// Proxy-handling connector for the control-socket
    /// </summary>
    protected Proxies.ProxyConnector Connector = null;


    private static EnterpriseDT.Util.Debug.Logger logDebug = EnterpriseDT.Util.Debug.Logger.GetLogger(
        "ExFTPControlSocket");

    /// <summary>
    /// Proxy's EndPoint
    /// </summary>
    protected System.Net.IPEndPoint ProxyEndPoint = null;


    private bool forceConnectModeExtensions = false;


    internal ProxyControlSocket(
        EnterpriseDT.Util.Socks.SocksContext socksContext,
        EnterpriseDT.Net.Proxy.ProxySettings proxy,
        string remoteHost, int controlPort, int timeout,
        System.Text.Encoding encoding,
        EnterpriseDT.Util.Debug.ILogTag logTag) : base(logTag)
    {
        // Control, active and passive sockets are always created as IPv4 TCP sockets here.
        this.ConfigureSocket(
            new EnterpriseDT.Net.StandardSocket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp, logTag),
            socksContext, proxy, remoteHost, controlPort, timeout, encoding);
    }


    /// <summary>
    /// Sets up the ProxySettings and calls Initialize(...)
    /// </summary>
    /// <param name="socket">The control socket</param>
    /// <param name="socksContext">The SOCKS context. May be null</param>
    /// <param name="proxy">The proxy setting. May be null</param>
    /// <param name="remoteHost">The remote host</param>
    /// <param name="controlPort">Control port on remote host</param>
    /// <param name="timeout">Socket timeout (millisecs)</param>
    /// <param name="encoding">Character encoding</param>
    protected void ConfigureSocket(
        EnterpriseDT.Net.BaseSocket socket,
        EnterpriseDT.Util.Socks.SocksContext socksContext,
        EnterpriseDT.Net.Proxy.ProxySettings proxy,
        string remoteHost, int controlPort, int timeout,
        System.Text.Encoding encoding
        )
    {
        // A SOCKS context takes precedence over the proxy settings; when both are null, or the
        // proxy type is NoProxy, Connector stays null and every connection is made directly.
        if (socksContext != null)
        {
            this.Connector = ProxyFactories.ProxyConnectorFactory.CreateSocksConnector(socksContext);

            this.ProxyEndPoint = new System.Net.IPEndPoint(socksContext.ProxyAddress, socksContext.ProxyPort);

            this.Connector.ProxyEndPoint(this.ProxyEndPoint);
        }
        else if (proxy != null)
        {
            if (proxy.ProxyType != EnterpriseDT.Net.Proxy.ProxyType.NoProxy)
            {
                this.Connector = ProxyFactories.ProxyConnectorFactory.CreateProxyConnector(proxy);

                // The proxy host is resolved once here, so later connections reuse this address
                // even if the name starts resolving elsewhere.
                this.ProxyEndPoint = new System.Net.IPEndPoint(HostResolution.HostResolver.ResolveHost(proxy.ProxyAddress), proxy.ProxyPort);

                this.Connector.ProxyEndPoint(this.ProxyEndPoint);
            }
        }

        // Initialize runs after Connector and ProxyEndPoint are set, because connecting the
        // control socket reads them through ConnectSocket.
        this.Initialize(socket, remoteHost, controlPort, timeout, encoding);


        if (logDebug.DebugEnabled)
            logDebug.Debug($"Created control-socket: SocksContext={socksContext}, ProxySettings={proxy}, RemoteHost={remoteHost}, controlPort={controlPort}, timeout={timeout}");
    }


    protected ProxyControlSocket(EnterpriseDT.Util.Debug.ILogTag logTag) : base(logTag)
    {
    }


    internal override void ConnectSocket(EnterpriseDT.Net.BaseSocket socket, string host, int port)
    {
        if (this.Connector is null)
        {
            // remoteAddr is only set on direct connections, and the EPSV path later builds the
            // data host from it.
            this.remoteAddr = HostResolution.HostResolver.ResolveHost(host);
            if (logDebug.DebugEnabled)
                logDebug.Debug("Connecting directly to ftp-server " + host + ":" + port);
            socket.Connect(new System.Net.IPEndPoint(this.remoteAddr, port), this.timeout);
        }
        else
        {
            if (logDebug.DebugEnabled)
                logDebug.Debug("Connecting to proxy " + this.ProxyEndPoint.Address + ":" + this.ProxyEndPoint.Port);
            // Through a proxy, the TCP connection goes to the proxy and the connector then asks it
            // to reach host:port, so the FTP server's address is never resolved locally.
            socket.Connect(this.ProxyEndPoint, this.timeout);

            if (logDebug.DebugEnabled)
                logDebug.Debug("Sending proxy connect request " + host + ":" + port);
            this.Connector.Connect(socket, host, port);
        }
    }


    /// <summary>
    /// Create active data socket, via proxy if one is set.
    /// </summary>
    /// <param name="port">Data port on local host</param>
    /// <returns>New active data-socket</returns>
    internal override EnterpriseDT.Net.Ftp.FTPDataSocket CreateActiveDataSocket(int port)
    {
        logDebug.Debug("NewActiveDataSocket(" + port + ")");
        EnterpriseDT.Net.BaseSocket dataSocket = new EnterpriseDT.Net.StandardSocket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp, this.logTag);
        this.BindActiveListener(port, dataSocket);
        return new ProxyActiveSockets.ActiveDataSocket(this.Connector, dataSocket);
    }


    internal override void SendPortCommand(System.Net.IPEndPoint endPoint)
    {
        // The extended command is used on an IPv6 control connection, or on IPv4 when forced; the
        // protocol field is 2 for IPv6 and 1 for IPv4.
        if (this.controlSock.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6 || forceConnectModeExtensions == true)
        {
            string ipAddress = endPoint.Address.ToString();
            // A configured active IP replaces the listener address, for example when the local
            // address is not reachable from the server.
            if (this.activeIPAddress != null)
            {
                logDebug.Info("Forcing use of fixed IP for EPRT command");
                ipAddress = this.activeIPAddress.ToString();
            }


            string protocol = this.controlSock.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6 ? "2" : "1";
            var portCommand = new System.Text.StringBuilder("EPRT |").Append(protocol).Append("|").Append(ipAddress).Append("|").Append(endPoint.Port).Append("|").ToString();
            var reply = this.SendCommand(portCommand);
            this.ValidateReply(reply, ["200"]);
        }
        else
        {
            base.SendPortCommand(endPoint);
        }
    }

    protected override EnterpriseDT.Net.Ftp.FTPDataSocket CreateDataSocketPASVInternal()
    {

        if (this.controlSock.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6 || forceConnectModeExtensions == true)
        {
            var reply = this.SendCommand("EPSV");
            this.ValidateReply(reply, ["229"]);
            string replyText = reply.ReplyText;
            // A 229 reply carries only the port, such as "Entering Extended Passive Mode
            // (|||50021|)", which parses to 50021; the data host is the control connection's
            // address.
            int length = replyText.IndexOf("(|||");
            length += "(|||".Length;
            int endIndex = replyText.IndexOf("|)");
            // A reply without both delimiters makes the indices invalid, and Substring or
            // int.Parse throws.
            int port = int.Parse(replyText.Substring(length, endIndex - length).Trim());
            string host = this.remoteAddr?.ToString() ?? this.remoteHost;
            return this.CreatePassiveDataSocket(host, port);
        }
        else
        {
            return base.CreateDataSocketPASVInternal();
        }

    }


    /// <summary>
    /// Bind the active data socket, or instruct the proxy to listen for it.
    /// </summary>
    /// <param name="port">Port that data socket will be bound to.</param>
    /// <param name="socket">The data socket.</param>
    protected void BindActiveListener(int port, EnterpriseDT.Net.BaseSocket socket)
    {
        try
        {
            // if we are not using a proxy, just send the PORT command
            if (this.Connector is null)
            {
                if (logDebug.DebugEnabled)
                    logDebug.Debug("Binding " + ((System.Net.IPEndPoint)this.controlSock.LocalEndPoint).Address);

                // Binding to any local address; port 0 lets the system choose, and the chosen port
                // is read back from the socket afterwards.
                var ep = new System.Net.IPEndPoint(System.Net.IPAddress.Any, port);

                logDebug.Debug(("NewActiveDataSocket(" + ep + ")"));
                socket.Bind(ep);
                socket.Listen(5);

                // The address advertised to the server is that of the control connection's local
                // end, so the server reaches the same interface.
                ep = new System.Net.IPEndPoint(((System.Net.IPEndPoint)(this.controlSock.LocalEndPoint)).Address, ((System.Net.IPEndPoint)socket.LocalEndPoint).Port);
                this.SendPortCommand(ep);
            }
            else
            {
                // HTTP does not do reverse connects from server to client, so we can't use this proxy
                if (this.Connector.ProxySettings.ProxyType == EnterpriseDT.Net.Proxy.ProxyType.Http)
                {
                    throw new EnterpriseDT.Net.Ftp.FTPException("HTTP proxy will not work for active (PORT) mode. Switch to passive (PASV) mode");
                }

                this.SetSocketTimeout(socket, this.timeout);

                // Connect to the proxy so we can tell it to listen (proxy will listen at this time)
                logDebug.Debug("Connecting to proxy");
                // Through a proxy the data socket connects out to the proxy, which then listens on
                // the client's behalf.
                socket.Connect(this.ProxyEndPoint);

                // Tell the proxy to listen (as it is doing the data connect, it must listen from the server's ip address)
                if (logDebug.DebugEnabled)
                    logDebug.Debug("Requesting proxy to listen to connections from " + this.remoteHost);

                this.Connector.Listen(socket, this.remoteHost);

                // Send PORT command to server (with proxy's ip address and obtained port)
                this.SendPortCommand(((Contracts.SocksConnector)this.Connector).GetBindEndPoint());
            }
        }
        catch (System.Exception ex)
        {
            logDebug.Error("Failed to create listening socket", ex);
            // On any failure the data socket is closed before rethrowing, so a half-set-up
            // listener is not leaked.
            socket.Close();
            throw;
        }
    }


    internal override EnterpriseDT.Net.Ftp.FTPDataSocket CreatePassiveDataSocket(string host, int port)
    {
        logDebug.Debug($"NewPassiveDataSocket({host},{port})");
        EnterpriseDT.Net.BaseSocket dataSocket = new EnterpriseDT.Net.StandardSocket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp, this.logTag);
        this.ConnectPassiveSocket(host, port, dataSocket);
        return new ProxyPassiveSockets.PassiveDataSocket(this.Connector, dataSocket);
    }


    /// <summary>
    /// Connect the passive data socket, via the proxy if one is set.
    /// </summary>
    protected void ConnectPassiveSocket(string host, int port, EnterpriseDT.Net.BaseSocket socket)
    {
        // We are using a proxy
        if (this.Connector != null)
        {
            // If required, we substitute the IP address supplied by the server with the remote
            // host. This is to stop a potential hacking situtation.
            if (this.AutoPassiveIPSubstitution)
            {
                if (logDebug.IsEnabledFor(EnterpriseDT.Util.Debug.Level.DEBUG))
                    logDebug.Debug($"Substituting server supplied IP ({host}) with remote host ({this.remoteHost})");

                host = this.remoteHost;
            }
        }

        try
        {
            this.SetSocketTimeout(socket, this.timeout);
            // ConnectSocket goes through the proxy when one is set, so the substituted host is
            // resolved by the proxy.
            this.ConnectSocket(socket, host, port);
        }
        catch (System.Exception ex)
        {
            logDebug.Error("Failed to create connecting socket", ex);
            socket.Close();
            throw;
        }
    }

    internal bool ForceConnectModeExtensions
    {
        get
        {
            return forceConnectModeExtensions;
        }
        set
        {
            forceConnectModeExtensions = value;
        }
    }


}
