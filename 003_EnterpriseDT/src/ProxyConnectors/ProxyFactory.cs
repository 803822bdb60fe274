namespace ProxyConnectors {
    using EnterpriseDT.Net.Proxy;
    using EnterpriseDT.Util.Socks;
    using EnterpriseDT.Net.Ftp;

    /// <summary>
    /// Creates proxy handlers from proxy settings
    /// </summary>
    internal class ProxyFactory {

        /// <summary>
        /// Returns a proxy handler for the given settings
        /// </summary>
        /// <param name="settings">FTP proxy settings</param>
        /// <returns>Proxy object</returns>
        internal static ProxyHandlers.ProxyHandler CreateProxy
            (ProxySettings settings) {

            // sanity checks
            if (settings.ProxyAddress == null) {
                throw new FTPException("Proxy address not set.");
            }

            // A negative port counts as unset; zero passes this check.
            if (settings.ProxyPort < 0) {
                throw new FTPException("Proxy port-number not set.");
            }

            // Http gets the HTTP handler and NoProxy is an error. Every other proxy type,
            // including any added later, gets a SOCKS handler.
            if (settings.ProxyType == ProxyType.Http) {
                return new HttpProxies.HttpProxyConnection(settings);
            }
            else if (settings.ProxyType == ProxyType.NoProxy) {
                throw new FTPException("No proxy requested.");
            }
            else { // assume socks
                return new SocksProxies.SocksProxyConnection(settings);
            }
        }

        /// <summary>
        /// Returns a SOCKS proxy handler for the given context
        /// </summary>
        /// <param name="cxt">SOCKS settings</param>
        /// <returns>Proxy object</returns>
        internal static ProxyHandlers.ProxyHandler CreateSocksProxy
            (SocksContext cxt) {

            // sanity checks
            if (cxt.ProxyAddress == null) {
                throw new FTPException("SOCKS proxy address not set.");
            }

            if (cxt.ProxyPort < 0) {
                throw new FTPException("SOCKS proxy port-number not set.");
            }

            // No proxy type is consulted here; the result is always a SOCKS handler.
            return new SocksProxies.SocksProxyConnection(cxt);
        }
    }
}
