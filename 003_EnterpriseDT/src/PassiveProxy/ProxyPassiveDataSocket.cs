using System;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace PassiveProxy
{
	/// <summary>
	/// A passive data socket which uses a proxy connector to make the connection attempt.
	/// </summary>
	internal class ProxyPassiveDataSocket : FTPPassiveDataSocket
	{
        private Logger log;     

		/// <summary>
		/// Held so later data connections can be opened through the proxy rather than directly; the
		/// base class only receives the socket.
		/// </summary>
		protected ProxyConnector proxyConnector;

		internal ProxyPassiveDataSocket (ProxyConnector proxyConnector, BaseSocket socket)
			: base(socket)
		{
            log = Logger.GetLogger("ExFTPPassiveDataSocket");

			this.proxyConnector = proxyConnector;
			
			if (log.DebugEnabled)
			{
				log.Debug("Created passive data-socket: ProxyConnector={0}", new Object[]{proxyConnector});
			}
		}
	}
}
