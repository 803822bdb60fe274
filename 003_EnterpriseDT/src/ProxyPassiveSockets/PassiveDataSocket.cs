namespace ProxyPassiveSockets;


/// <summary>
/// Passive data socket that keeps the proxy connector used to open its connection.
/// </summary>
internal class PassiveDataSocket : EnterpriseDT.Net.Ftp.FTPPassiveDataSocket
{
    private EnterpriseDT.Util.Debug.Logger LogDebug = EnterpriseDT.Util.Debug.Logger.GetLogger(
        "ExFTPPassiveDataSocket");

    /// <summary>
    /// Proxy connector to use when creating the socket
    /// </summary>
    protected Proxies.ProxyConnector Connector = null;


    /// <summary>
    /// Create a passive data socket using a proxy connector
    /// </summary>
    internal PassiveDataSocket(
        Proxies.ProxyConnector connector,
        EnterpriseDT.Net.BaseSocket socket) : base(socket)
    {
        // Connector is null when the control socket connects directly.
        this.Connector = connector;

        if (this.LogDebug.DebugEnabled)
            this.LogDebug.Debug($"Created passive data-socket: ProxyConnector={connector}");
    }
}
