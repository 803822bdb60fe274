/*
 * Routes a socket through a SOCKS proxy, either connecting out to a destination or asking the
 * proxy to listen for one inbound connection. A SocksContext chooses SOCKS4, SOCKS4A or SOCKS5 and
 * creates the protocol object once. Each operation sends a request, reads the reply, then copies
 * the proxy-reported bound address and port into this connector. The listen path needs two
 * replies: Listen reads the first, which gives the proxy's listening address, and Accept reads the
 * second, which gives the peer that connected. Endpoints are built lazily from the stored host and
 * port the first time they are asked for.
 */
using System;
using System.Net;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Util.Debug;

namespace Contracts
{
    internal class SocksConnector : Proxies.ProxyConnector
    {
        /// <summary>
        /// Supplies the protocol and holds the shared PublicProxyAddress, which Connect fills in
        /// and ResolveBindAddress reads back.
        /// </summary>
        private SocksContext socksContext;
        /// <summary>
        /// Created on first use by GetProtocol and then reused, so it holds the bound address and
        /// port from the last reply it read.
        /// </summary>
        private SocksCommon.SocksProtocolBase protocol;
        private string bindAddress;
        private IPEndPoint bindEndPoint;
        private IPEndPoint remoteEndPoint;
        /// <summary>
        /// -1 until a reply has supplied a bound port.
        /// </summary>
        private int bindPort = -1;

        private readonly static Logger log = Logger.GetLogger("SocksConnector");

        /// <summary>
        /// Takes a ready-made context; a null context fails here rather than at the first request.
        /// </summary>
        public SocksConnector(SocksContext context)
        {
            if ( context == null )
            {
                throw new SocksException( "SocksContext argument is null." );
            }
            log.Debug("SOCKS context directly supplied");
            socksContext = context;
        }
        /// <summary>
        /// Builds the context from the settings' proxy type; SOCKS4 and SOCKS4A share one context
        /// type and differ only by its final flag. For SOCKS5, auth methods are added in the order
        /// no-auth, then user name and password. If neither is enabled the list stays empty and the
        /// first request fails in Negotiate.
        /// </summary>
        public SocksConnector(ProxySettings ps) : base(ps)
        {
            if (ps.ProxyType == ProxyType.Socks4)
            {
                log.Debug("SOCKS4 context being created from ProxySettings");
                this.socksContext = new Socks4Context(ps.ProxyAddress, ps.ProxyPort, ps.UserName, false);
            }
            else if (ps.ProxyType == ProxyType.Socks4A)
            {
                log.Debug("SOCKS4A context being created from ProxySettings");
                socksContext = new Socks4Context(ps.ProxyAddress, ps.ProxyPort, ps.UserName, true);
            }
            else if (ps.ProxyType == ProxyType.Socks5)
            {
                log.Debug("SOCKS5 context being created from ProxySettings");
                Socks5Context context = new Socks5Context(ps.ProxyAddress, ps.ProxyPort);
                socksContext = context;
                // When this is left unset, the public address is filled in from the first Connect
                // reply instead.
                if ( ps.PublicProxyAddress != null )
                {
                    context.PublicProxyAddress = ps.PublicProxyAddress;
                }										
                if (ps.NullAuthenticationEnabled)
                {
                    context.AuthMethods.Add(new Socks5NoAuthMethod());
                }
                if (ps.PasswordAuthenticationEnabled)
                {
                    context.AuthMethods.Add(new Socks5UserNamePasswordAuthMethod(ps.UserName, ps.Password));
                }
            } 
            else 
            {
                throw new SocksException( "SOCKS protocol expected (" + ps.ProxyType.ToString() + " supplied)");
            }
		}

        /// <summary>
        /// Establish a connection to the specified destination address, using the port provided.
        /// </summary>
        /// <param name="socket">The BaseSocket that will open the connection.</param>
        /// <param name="address">The remote endpoint address.</param>
        /// <param name="port">The remote endpoint port.</param>
        public override void Connect(BaseSocket socket, IPAddress address, int port)
        {		
            // The reply must be read before the bound address and port are queried, because the
            // protocol object updates them only in ReadResponse.
            GetProtocol().SendRequest(SocksCommand.Connect, socket, address, port);
            GetProtocol().ReadResponse(socket);
            this.proxyAddress = address.ToString();
            this.proxyPort = port;
            // The IP is already known, so the remote endpoint is stored now and needs no lookup
            // later.
            this.remoteEndPoint = new IPEndPoint(address, port);
            this.bindAddress  = GetProtocol().GetBoundAddress();
            // The first connect records the proxy's reported bound address as its public address,
            // and Listen falls back to it when a bind reply gives no usable address.
            if ( this.socksContext.PublicProxyAddress == null )
            {
                if ( SocksConnector.log.DebugEnabled )
                {
                    SocksConnector.log.Debug("Setting public proxy address to " + this.GetPublicProxyAddress());
                }
                this.socksContext.PublicProxyAddress = this.GetPublicProxyAddress();
            }
            this.bindPort = GetProtocol().GetBoundPort();
            // Cleared so GetBindEndPoint rebuilds it from the new bind address and port.
            this.bindEndPoint = null;		
        }

        public override void Connect(BaseSocket socket, string address, int port)
        {
            GetProtocol().SendRequest( SocksCommand.Connect, socket, address, port );
            GetProtocol().ReadResponse(socket);
            this.proxyAddress = address;
            this.proxyPort = port;
            // Left null so GetRemoteEndPoint resolves the host name on its first call.
            this.remoteEndPoint = null;
            this.bindAddress  = GetProtocol().GetBoundAddress();
            if ( this.socksContext.PublicProxyAddress == null )
            {
                if ( SocksConnector.log.DebugEnabled )
                {
                    SocksConnector.log.Debug("Setting public proxy address to " + this.GetPublicProxyAddress());
                }
                this.socksContext.PublicProxyAddress = this.GetPublicProxyAddress();
            }
            this.bindPort = GetProtocol().GetBoundPort();
            this.bindEndPoint = null;
        }

        /// <summary>
        /// Tells the proxy server to listen for remote incoming connections on the host
        /// and port provided. You must call Accept on this object to accept the
        /// incoming remote connection.
        /// </summary>
        /// <param name="socket">The BaseSocket that will open the connection.</param>
        /// <param name="address">The remote endpoint address.</param>
        public override void Listen(BaseSocket socket, IPAddress address)
        {
            // Port 0 is sent with the BIND request, and the shared Listen overload then reads the
            // first reply.
            this.GetProtocol().SendRequest( SocksCommand.Bind, socket, address, 0 );
            this.Listen( socket );
        }

        public override void Listen(BaseSocket socket, string address)
        {
            this.GetProtocol().SendRequest( SocksCommand.Bind, socket, address, 0 );				
            this.Listen( socket );
        }

        /// <summary>
        /// Reads the first BIND reply after a request has been sent; the destination fields stay
        /// cleared until Accept records the connecting peer.
        /// </summary>
        public override void Listen(BaseSocket socket)
        {
            SocksConnector.log.Debug("Receiving first bind response.");
            this.GetProtocol().ReadResponse(socket);
            this.bindAddress = ResolveBindAddress(GetProtocol().GetBoundAddress());
            this.bindPort = GetProtocol().GetBoundPort();
            this.bindEndPoint = null;
            this.proxyAddress = null;
            this.proxyPort = -1;
            this.remoteEndPoint = null;		
            SocksConnector.log.Debug("Proxy server is listening on " + this.bindAddress + ":" + this.bindPort.ToString());
        }

        /// <summary>
        /// If the listening proxy passes back the 0.0.0.0 IP address in the second
        /// response to the client, then the IP address should be 
        /// the same as the IP address comprising the PROXY portion of the session.
        /// See: http://www.hummingbird.com/docs/html/de_proxyconfig.html
        /// </summary>
        string ResolveBindAddress(string proxyHost)
        {
            if (null != proxyHost && proxyHost != IPAddress.Any.ToString())
            {
                return proxyHost;
            }
            return this.socksContext.PublicProxyAddress; 
        }

        /// <summary>
        /// Accept a new incoming session. This completes the bind sequence.
        /// </summary>
        /// <param name="socket">The BaseSocket that will open the connection.</param>
        public override void Accept( BaseSocket socket )
        {			
            // Must follow Listen on the same socket, because this second reply names the peer the
            // proxy accepted, and that peer is stored as the destination for GetRemoteEndPoint.
            SocksConnector.log.Debug("Receiving second bind response.");
            GetProtocol().ReadResponse(socket);
            this.proxyAddress = GetProtocol().GetBoundAddress();
            this.proxyPort = GetProtocol().GetBoundPort();
            SocksConnector.log.Debug("Connection accepted.");
        }


        /// <summary>
        /// Creates the protocol from the context on the first call, and every later call returns
        /// the same instance, so reply state carries from Listen to Accept.
        /// </summary>
        private SocksCommon.SocksProtocolBase GetProtocol()
        {
            if (this.protocol == null)
            {
                this.protocol = this.socksContext.CreateProtocol();
            }
            return this.protocol;
        }

        public SocksContext GetSocksContext()
        {
            return this.socksContext;
        }		

        /// <summary>
        /// Returns the bound address from the latest reply, not the context's PublicProxyAddress.
        /// </summary>
        public string GetPublicProxyAddress()
        {
            return this.bindAddress;
        }

        public int GetBindPort()
        {
            return this.bindPort;
        }

        /// <summary>
        /// Dotted IPv4 text is parsed directly; anything else goes through HostResolver, which runs
        /// once per endpoint because callers cache the result.
        /// </summary>
        private IPEndPoint CreateEndPoint(string host, int port)
        {
            IPAddress addr = null;
            if (SocksCommon.SocksProtocolBase.IsIPv4Literal(host))
            {
                addr = IPAddress.Parse(host);
            }
            else
            {
                if (SocksConnector.log.DebugEnabled)
                {
                    SocksConnector.log.Debug("Resolving address " + host + " - " + DateTime.Now.ToString());
                }
                addr = HostResolver.Resolve( host );
            }
            return new IPEndPoint(addr, port);
        }

        /// <summary>
        /// Built on the first call and cached until the next Connect or Listen clears it.
        /// </summary>
        public IPEndPoint GetBindEndPoint()
        {
            if (this.bindEndPoint == null)
            {
                this.bindEndPoint = CreateEndPoint(this.bindAddress, this.bindPort);
            }
            return this.bindEndPoint;
        }

        /// <summary>
        /// Null after a host-name Connect or after Listen, so it is built from proxyAddress and
        /// proxyPort, which after Listen come from Accept.
        /// </summary>
        public IPEndPoint GetRemoteEndPoint()
        {			
            if (this.remoteEndPoint == null)
            {
                this.remoteEndPoint = CreateEndPoint(this.proxyAddress, this.proxyPort);
            }
            return this.remoteEndPoint;
        }

    }
}
