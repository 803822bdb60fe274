/*
 * Accepts the data connection of an active-mode FTP transfer, either directly on the listening
 * socket or through a proxy connector when one was supplied at construction. AcceptConnection is
 * the single entry point; it fills the inherited acceptedSocket once and leaves it in place on
 * later calls.
 */
namespace App.Ftp.ActiveChannel {
    using System.IO;
    using EnterpriseDT.Net;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Util.Debug;
    using Proxying;

    /// <summary>
    /// An extended version of the standard FTPActiveDataSocket that can
    /// accept the data connection via a proxy.
    /// </summary>
    class ActiveDataChannel : FTPActiveDataSocket {
        /// <summary>
        /// When null, connections are accepted directly on the listening socket; otherwise the
        /// connector performs the accept.
        /// </summary>
        private ProxyConnector connector;

        bool trialMode = true;
        Logger log = Logger.GetLogger("ExFTPActiveDataSocket");

        internal ActiveDataChannel(bool isTrial, ProxyConnector proxyConnector, BaseSocket sock) : 
                base(sock) {

            trialMode = isTrial;
            connector = proxyConnector;

            if (log.DebugEnabled) {
                log.Debug(string.Format(
                    "Created active data-socket: ProxyConnector={0}", proxyConnector));
            }
        }

        internal override void AcceptConnection() {
            if ( acceptedSocket == null ) {
                // allow accepting connections via supplied proxy
                if (connector == null) {
                    log.Debug("Awaiting a direct connection on active data-channel.");

                    // Accept waits at most the inherited timeout; a null result is turned into an
                    // IOException below.
                    acceptedSocket = listenSocket.Accept(timeout);
                    
                    if (acceptedSocket == null) {
                        throw new IOException(
                            "Failed to accept a connection on active data-channel");
                    }
                    else {
                        log.Debug("Direct connection on active data-channel established.");

                        ConfigureDataSocket(acceptedSocket, timeout);
                    }
                }
                else {
                    log.Debug("Awaiting a connection via SOCKS server on active data-channel.");
                    connector.Accept(listenSocket);
                    log.Debug("Connection via SOCKS server on active data-channel established.");

                    // On the proxy path the listening socket itself serves as the data socket, and
                    // ConfigureDataSocket is not called for it.
                    acceptedSocket = listenSocket;
                }
            }
        }
    }
}
