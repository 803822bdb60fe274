/*
 * Waits for the inbound connection on an active-mode FTP data channel. It either accepts directly
 * on the listening socket or hands that socket to a proxy connector. AwaitConnection does its work
 * once; after acceptedSocket is set, later calls return without accepting again.
 */
namespace ActiveDataChannel
{
    using EnterpriseDT.Net;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Util.Debug;
    using ProxyConnectorModel;
    using System.IO;
    using System.Net.Sockets;

    internal class ActiveDataChannelSocket : FTPActiveDataSocket
    {
        private Logger log;
        /// <summary>
        /// When null, connections are accepted directly; otherwise this connector performs the
        /// accept.
        /// </summary>
        private ProxyConnectorBase proxyConnector;

        internal ActiveDataChannelSocket(ProxyConnectorBase proxyConnector, BaseSocket socket) : base(socket)
        {
            this.log = Logger.GetLogger("ExFTPActiveDataSocket");
            this.proxyConnector = proxyConnector;
            if (this.log.DebugEnabled)
            {
                this.log.Debug(string.Format("Created active data-socket: ProxyConnector={0}", proxyConnector));
            }
        }

        internal override void AwaitConnection()
        {
            // acceptedSocket also serves as the done flag, so this check keeps a second call from
            // blocking on a second accept.
            if (base.acceptedSocket == null)
            {
                if (this.proxyConnector == null)
                {
                    this.log.Debug("Awaiting a direct connection on active data-channel.");
                    base.acceptedSocket = base.serverSocket.Accept(base.readTimeout);
                    if (base.acceptedSocket == null)
                    {
                        // A null result from Accept within readTimeout is reported as an
                        // IOException instead of leaving the channel unconnected.
                        throw new IOException("Failed to accept a connection on active data-channel");
                    }
                    this.log.Debug("Direct connection on active data-channel established.");
                    base.setupSocket(base.acceptedSocket, base.readTimeout);
                }
                else
                {
                    this.log.Debug("Awaiting a connection via SOCKS server on active data-channel.");
                    this.proxyConnector.Accept(base.serverSocket);
                    this.log.Debug("Connection via SOCKS server on active data-channel established.");
                    // On the proxy path the listening socket itself carries the data after the
                    // connector's Accept, so it is stored as the accepted socket and setupSocket
                    // is not applied.
                    base.acceptedSocket = base.serverSocket;
                }
            }
        }
    }
}
