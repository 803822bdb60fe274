/*
 * Passive-mode FTP data socket that also keeps the proxy connector it was created with, and logs
 * that connector at debug level on construction.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;
using System.Net.Sockets;

namespace FtpPassiveSocket
{
    class LoggingPassiveDataSocket : FTPPassiveDataSocket
    {
        internal LoggingPassiveDataSocket(ProxyNetwork.ProxyConnector connector, EnterpriseDT.Net.BaseSocket socket) : base(socket)
        {
            log = Logger.GetLogger("ExFTPPassiveDataSocket");
            Connector = connector;
            // Guarded so the argument array is only built when debug output is on.
            if (log.DebugEnabled)
            {
                log.Debug("Created passive data-socket: ProxyConnector={0}", new object[] { connector });
            }
        }
        private Logger log;
        protected ProxyNetwork.ProxyConnector Connector;
    }
}
