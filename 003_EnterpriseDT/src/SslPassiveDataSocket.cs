using System;
using System.Net.Sockets;
using System.IO;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Util.Debug;

/// <summary>
/// Subclass of basic passive socket capable of performing an SSL
/// exchange after opening.  This class is used to implement the SSL
/// handshake and closure exchange needed to securely transfer files
/// over SSL.
/// </summary>
class SslPassiveDataSocket : PassiveDataSocket
{
    private Logger log;
    private SecureProtocol protocol;
    private SecureFTPCompatibilityFlags compatibilityFlags;
    private bool useSSLClosure;
    private bool waitOnClose;
    private bool handshakeDone;

    internal SslPassiveDataSocket(SecureProtocol protocol, ProxyConnector proxyConnector, BaseSocket socket, SecureFTPCompatibilityFlags compatibilityFlags) : base(proxyConnector, socket)
	{
        this.log = Logger.GetLogger("SSLFTPPassiveDataSocket");

		this.protocol = protocol;
		this.compatibilityFlags = compatibilityFlags;
		// Closure exchange is on unless the SSLDisableDataClosure flag is set.
		this.useSSLClosure = (compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableDataClosure) == 0;
		// Waiting for the closure exchange is on unless the SSLDisableDataWaitOnClose flag is set.
		this.waitOnClose =(compatibilityFlags & SecureFTPCompatibilityFlags.SSLDisableDataWaitOnClose) == 0;
		this.handshakeDone = false;

        if (this.log.DebugEnabled) 
            this.log.Debug("Created passive data-socket: Protocol={0}, CompatibilityFlags={1}, UseSSLClosure={2}, WaitOnClose={3}", protocol, compatibilityFlags, this.useSSLClosure, this.waitOnClose);
	}

	private SslSocket SecureSocket 
	{ 
		get 
		{ 
			// Assumes the underlying socket is a SocketAdapter; any other type makes this cast
			// throw.
			return ((SocketAdapter)this.sock).SecureSocket; 
		} 
	}

	/// <summary>
	/// Return the stream attached to the socket.
	/// </summary>
	/// <returns>The socket stream.</returns>
	internal override Stream OpenStream()
	{
        // Do the SSL handshake in the first OpenStream() call
        if (this.protocol != SecureProtocol.None && !this.handshakeDone)
		{
            this.log.Debug("Beginning " + this.protocol + " handshake on passive data-channel");

            // The handshake runs once per socket; handshakeDone stops repeated OpenStream calls
            // from running it again.
            this.SecureSocket.PerformHandshake(this.protocol);

			this.handshakeDone = true;
            this.log.Debug("Handshake complete");
		}

		// With protocol None no handshake runs and the plain stream is returned.
		return this.sock.GetStream();
	}

	/// <summary>
	/// Check status of socket.
	/// </summary>
	/// <param name="timeout">Timeout.</param>
	/// <param name="mode">Polling mode to check.</param>
	/// <returns>True if active.</returns>
	internal override bool Poll(int timeout, SelectMode mode)
	{
        // Workaround inability to tell if secure connection
        // is still active.  This will break if the server disconnects
        // this channel but does not attempt a SSL handshake.
        // It should also work ok over a lengthy download since
        // it is reading on the control channel.
		return true;
	}

	/// <summary>
	/// Anticipates the number of bytes which can be read from the socket. Take
	/// into account that this is a rough estimation. As such, consider this call
	/// something to be carefully used when trying to optimize performance. 
	/// </summary>
	internal override int Available
	{
		// Counts what the secure socket reports rather than the raw socket, so encrypted bytes
		// still in transit are not included.
		get { return this.SecureSocket.Available; }
	}

	/// <summary>
	/// Closes this socket instance, terminating all operations on it. Data might
	/// be lost if the server does not close this socket immediately. Usually the
	/// client does not close this socket.
	/// </summary>
	internal override void Close()
	{
		// Closing an unconnected socket only logs and does nothing else.
		if (this.SecureSocket.Connected)
		{
            this.log.Debug("Closing passive data-channel.");
			/* If SSLDisableDataClosure is true, disable closure exchanges
			 * on data channels. 
			 */

            if (this.useSSLClosure)
			{
                this.log.Debug("Beginning SSL closure exchange on passive data-channel.");
                // The shutdown starts asynchronously; without waitOnClose the close below can run
                // before the exchange finishes.
                IAsyncResult r = this.SecureSocket.BeginShutdown(null, null);
				
				if (this.waitOnClose)
				{
                    // Blocks until the server completes the closure exchange.
                    this.SecureSocket.EndShutdown(r);
                    this.log.Debug("SSL closure exchange");
				}
				else
                    this.log.Debug("Not waiting for completion of SSL closure exchange.");
				
			}

			/*
			 * The above call may disconnect the socket out from under us if not
			 * SSLDisableDataWaitOnClose.
			 */
			if (this.SecureSocket.Connected) 
			{
                this.log.Debug("Closing passive data-channel explicitly");
				this.SecureSocket.Close();
			}

            this.log.Debug("Passive data-channel closed");
		}
		else
            this.log.Debug("Attempt to close unconnected passive data-channel.");
	}
}
