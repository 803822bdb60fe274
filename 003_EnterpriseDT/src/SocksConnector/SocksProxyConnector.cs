/*
 * Opens proxied connections through a SOCKS 4, 4A or 5 server for the ProxyConnectorBase model. A
 * constructor builds or receives the SocksContext, and the matching protocol helper is fetched
 * from it lazily on first use. Connect does a forward connection in one request and reply. Listen
 * sends a BIND and reads the first reply, then Accept reads the second reply once a peer connects.
 * After each step the bind address and port are copied from the helper, and endpoints are resolved
 * only when asked for.
 */
using System;

using System.Net;

using EnterpriseDT.Net;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Util.Debug;
using ProxyConnectorModel;
using SocksProtocols;
using DnsResolvers;


namespace SocksConnector
{
    /// <summary>
    /// Tracks the proxy's reported bind address and port and the remote peer, resolving either into
    /// an IPEndPoint on demand.
    /// </summary>
    class SocksProxyConnector : ProxyConnectorBase
    {
        private static readonly Logger LOG = Logger.GetLogger("SocksConnector");

        private SocksContext context;

        private SocksProtocol socksHelper;

        private string bindAddress;
        /// <summary>
        /// -1 until a reply has been read.
        /// </summary>
        private int bindPort;

        /// <summary>
        /// Both endpoints are caches: null means they are rebuilt from the matching host and port
        /// when next requested.
        /// </summary>
        private IPEndPoint bindEndpoint;
        private IPEndPoint connEndpoint;

        public SocksProxyConnector(SocksContext context)
                                : base()
        {
            this.bindPort = -1;
            if (context == null)
            {
                throw new SocksException("SocksContext argument is null.");
            }

            LOG.Debug("SOCKS context directly supplied");
            this.context = context;
        }

        public SocksProxyConnector(ProxySettings settings)
                                : base(settings)
        {

            this.bindPort = -1;
            // SOCKS4 and SOCKS4A differ only in the last constructor argument, the flag that
            // separates the two variants.
            if (settings.ProxyType == ProxyType.Socks4)
            {

                LOG.Debug("SOCKS4 context being created from ProxySettings");
                context = new Socks4Context(settings.ProxyAddress,
                                            settings.ProxyPort,
                                            settings.UserName,
                                            false);

            }
            else if (settings.ProxyType == ProxyType.Socks4A)
            {

                LOG.Debug("SOCKS4A context being created from ProxySettings");
                context = new Socks4Context(settings.ProxyAddress,
                                            settings.ProxyPort,
                                            settings.UserName,
                                            true);

            }
            else if (settings.ProxyType == ProxyType.Socks5)
            {

                LOG.Debug("SOCKS5 context being created from ProxySettings");
                Socks5Context socks5Context = new Socks5Context(
                                                        settings.ProxyAddress,
                                                        settings.ProxyPort);
                this.context = socks5Context;

                if (settings.PublicProxyAddress != null)
                {
                    // A configured public address is kept; otherwise Connect later fills it from
                    // the proxy's reply.
                    socks5Context.PublicProxyAddress =
                                                settings.PublicProxyAddress;
                }

                // Methods are added in this order, so no-authentication is offered before username
                // and password; with neither enabled the list stays empty and the SOCKS5 handshake
                // fails at connect time.
                if (settings.NullAuthenticationEnabled)
                {
                    socks5Context.AuthMethods.Add(
                                            new Socks5NoAuthMethod());
                }

                if (settings.PasswordAuthenticationEnabled)
                {
                    socks5Context.AuthMethods.Add(
                            new Socks5UserNamePasswordAuthMethod(
                                                    settings.UserName,
                                                    settings.Password));
                }

            }
            else
            {
                throw new SocksException("SOCKS protocol expected (" +
                    settings.ProxyType + " supplied)");
            }
        } // constructor

        // connect forward
        public override void Connect(BaseSocket socket,
                                            IPAddress address,
                                            int port)
        {
            // Request and reply use the same socket in strict order: the reply must be read before
            // the bind values are valid.
            HelperRef.
                SendConnectRequest(SocksCommand.CONNECT, socket, address, port);

            HelperRef.ReadConnectResponse(socket);

            RemoteHost = address.ToString();
            RemotePort = port;
            // The address is already known here, so the remote endpoint is stored at once instead
            // of being resolved later.
            connEndpoint = new IPEndPoint(address, port);

            // Set before the check below, because GetPublicAddress returns this field.
            this.bindAddress = HelperRef.GetBindAddress();
            if (context.PublicProxyAddress == null)
            {
                if (LOG.DebugEnabled)
                {
                    LOG.Debug("Setting public proxy address to " +
                                                    GetPublicAddress());
                }
                // Only the first connection that finds no public address sets it, and later binds
                // can use it in place of a null reply address.
                context.PublicProxyAddress = GetPublicAddress();
            }

            this.bindPort = HelperRef.GetBindPort();

            // Clears any endpoint cached from an earlier exchange so GetBoundEndPoint uses the new
            // values.
            this.bindEndpoint = null;

        } // Connect (forward)

        // connect forward by host using SOCKS4A or SOCKS5
        public override void Connect(BaseSocket socket,
                                        string host,
                                        int port)
        {
            HelperRef.
                SendConnectRequest(SocksCommand.CONNECT, socket, host, port);

            HelperRef.ReadConnectResponse(socket);

            RemoteHost = host;
            RemotePort = port;
            // Left null so GetRemoteEndPoint resolves the host name only if someone asks.
            connEndpoint = null;

            this.bindAddress = HelperRef.GetBindAddress();
            if (context.PublicProxyAddress == null)
            {
                if (LOG.DebugEnabled)
                {
                    LOG.Debug("Setting public proxy address to " +
                                                    GetPublicAddress());
                }
                context.PublicProxyAddress = GetPublicAddress();
            }

            this.bindPort = HelperRef.GetBindPort();

            this.bindEndpoint = null;

        } // Connect (forward by host)

        // connect reverse (one step)
        public override void Listen(BaseSocket socket, IPAddress address)
        {
            // Port 0 is sent with a BIND; the proxy reports the port it actually listens on in its
            // reply.
            HelperRef.
                SendConnectRequest(SocksCommand.BIND, socket, address, 0);
            Listen(socket); // second response
        } // Listen (reverse)

        // connect reverse by host using SOCKS4A or SOCKS5 (one step)
        public override void Listen(BaseSocket socket, string host)
        {

            HelperRef.
                SendConnectRequest(SocksCommand.BIND, socket, host, 0);
            Listen(socket); // second response

        } // Listen (reverse by host)

        // connect reverse (second step)
        public override void Listen(BaseSocket socket)
        {

            LOG.Debug("Receiving first bind response.");

            // The first BIND reply gives where the proxy listens for the incoming peer.
            HelperRef.ReadConnectResponse(socket);

            // A null reply address falls back to the context's public proxy address, which a prior
            // Connect may have recorded.
            bindAddress = ProxyOrPublicHost(HelperRef.GetBindAddress());
            bindPort = HelperRef.GetBindPort();
            bindEndpoint = null;

            // No peer exists yet, so remote details are reset until Accept reads them.
            RemoteHost = null;
            RemotePort = -1;
            connEndpoint = null;

            LOG.Debug("Proxy server is listening on " +
                                        bindAddress + ":" + bindPort);

        } // Listen (reverse)

        private string ProxyOrPublicHost(string hostOrNull)
        {
            if (hostOrNull != null)
            {
                return hostOrNull;
            }

            return context.PublicProxyAddress;
        }


        // reverse connect
        public override void Accept(BaseSocket socket)
        {

            LOG.Debug("Receiving second bind response.");

            // The second BIND reply arrives once a peer has connected to the proxy, and its
            // address fields describe that peer.
            HelperRef.ReadConnectResponse(socket);

            RemoteHost = HelperRef.GetBindAddress();
            RemotePort = HelperRef.GetBindPort();

            LOG.Debug("Connection accepted.");

        } // Accept (reverse)

        /// <summary>
        /// Created on first use and reused afterwards, so every step of a BIND talks through the
        /// same helper instance.
        /// </summary>
        private SocksProtocol HelperRef
        {
            get
            {
                if (socksHelper == null) {
                    socksHelper = context.GetSocksHelper();
                }
                return this.socksHelper;
            }
        }

        public SocksContext GetContext()
        {
            return context;
        }

        public string GetPublicAddress()
        {
            return bindAddress;
        }

        public int GetBoundPort()
        {
            return bindPort;
        }

        /// <summary>
        /// A literal IP is parsed directly; any other string goes through DNS resolution.
        /// </summary>
        private IPEndPoint getIPEndpoint(string host, int port)
        {

            IPAddress addr = null;

            if (SocksProtocol.IsIPAddress(host))
            {
                addr = IPAddress.Parse(host);
            }
            else
            {

                if (LOG.DebugEnabled)
                {
                    LOG.Debug("Resolving address " + host + " - " +
                                                        DateTime.Now);
                }

                addr = DnsResolver.Resolve(host);
            }

            IPEndPoint endpoint = new IPEndPoint(addr, port);

            return endpoint;
        }

        public IPEndPoint GetBoundEndPoint()
        {
            // Resolved at most once per Connect or Listen, since those reset the cache.
            if (bindEndpoint == null)
            {
                bindEndpoint = getIPEndpoint(bindAddress, bindPort);
            }
            return bindEndpoint;
        }

        public IPEndPoint GetRemoteEndPoint()
        {
            // Filled directly by Connect with an address, otherwise resolved here from RemoteHost
            // and RemotePort on first request.
            if (connEndpoint == null)
            {
                connEndpoint = getIPEndpoint(RemoteHost, RemotePort);
            }
            return connEndpoint;
        }
    }
}
