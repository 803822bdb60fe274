/*
 * Wraps an existing socket as a passive FTP data socket that also carries a proxy connector and a
 * trial flag. The constructor passes the socket to the base class, then stores both extra values.
 * When debug logging is enabled, it also logs the connector.
 */
using EnterpriseDT.Cryptography;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using Resolvers;
using Callbacks;

namespace FtpPassiveSockets
{
    internal class ProxiedPassiveDataSocket : EnterpriseDT.Net.Ftp.FTPPassiveDataSocket
    {
        protected Proxying.ProxyConnector ProxyConnector;
        private Logger log = Logger.GetLogger("ExFTPPassiveDataSocket");
        /// <summary>
        /// Starts as true until the constructor overwrites it with isTrial.
        /// </summary>
        private bool trial = true;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="isTrial">the trial flag.</param>
        /// <param name="sock">the socket to encapsulate.</param>
        /// <param name="proxyConnector">the proxy connector.</param>
        internal ProxiedPassiveDataSocket(bool isTrial, Proxying.ProxyConnector proxyConnector, EnterpriseDT.Net.BaseSocket sock) : base(sock)
        {
            trial = isTrial;
            ProxyConnector = proxyConnector;
            if (log.DebugEnabled) log.Debug("Created passive data-socket: ProxyConnector={0}", proxyConnector);
        }
    }
}
