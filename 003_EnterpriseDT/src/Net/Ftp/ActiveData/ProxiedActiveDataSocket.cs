using System.Net.Sockets;
using System.IO;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace Net.Ftp.ActiveData
{
	/// <summary>
	/// Class for making active (ordinary) data connections look like passive ones.
	/// It waits on and accepts the incoming connection, either directly or via a
	/// SOCKS server, when the socket is used to transfer data.
	/// </summary>
	internal class ProxiedActiveDataSocket : FTPActiveDataSocket
	{
        private Logger log;
		private ProxyConnector proxyConnector;

		/// <summary>
		/// Initializes a new instance of the ProxiedActiveDataSocket class.
		/// </summary>
		/// <param name="proxyConnector">ProxyConnector object used to implement proxy connections, or null.</param>
		/// <param name="socket">BaseSocket object to base this class on.</param>
		internal ProxiedActiveDataSocket(ProxyConnector proxyConnector, BaseSocket socket) : base (socket)
		{
            this.log = Logger.GetLogger("ExFTPActiveDataSocket");
			this.proxyConnector = proxyConnector;
			if (this.log.DebugEnabled) 
				log.Debug(string.Format("Created active data-socket: ProxyConnector={0}", proxyConnector));
		}
		
		/// <summary>
		/// Waits for and accepts the incoming data connection, directly or via the proxy.
		/// </summary>
		internal override void WaitForConnection()
		{
			// Accepting happens only once; later calls reuse the socket already accepted.
			if (this.acceptedSocket == null) 
			{
				if (this.proxyConnector == null)
				{
                    this.log.Debug("Awaiting a direct connection on active data-channel.");
                    // Blocks until the server connects or the timeout elapses.
                    this.acceptedSocket = this.sock.Accept(this.timeout);

                    // A null result from Accept means no connection arrived in time.
                    if (this.acceptedSocket == null)
                        throw new IOException("Failed to accept a connection on active data-channel");

                    this.log.Debug("Direct connection on active data-channel established.");
                    // The accepted socket gets the same timeout as the listening socket.
                    this.SetSocketTimeout(this.acceptedSocket, this.timeout);
				}
				else
				{
                    this.log.Debug("Awaiting a connection via SOCKS server on active data-channel.");
                    // Through SOCKS the proxy relays the server's connection over the existing
                    // socket, so no new socket is created.
                    proxyConnector.Accept(this.sock);
                    this.log.Debug("Connection via SOCKS server on active data-channel established.");
                    // The same socket now carries the data, so it doubles as the accepted socket.
                    this.acceptedSocket = this.sock;
				}	
			}
		}
	}
}
