using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Pro;
using SecuritySettings;
using SocksClients;
using SocksFactories;
using SocksBinding;
using HostResolution;
using SecureSockets;
using ListenDataSockets;
using ConnectDataSockets;
using Ssl = EnterpriseDT.Mentalis.Security.Ssl;

namespace   ProFtpControlSockets
{

  /// <summary>
	/// Handle a socket for sending commands, and receive responses from the server.
	/// </summary>
	internal class ProFTPControlSocket : FTPControlSocket
	{
    public const int ImplicitFtpsPort = 990;

    private SocksClient m_socks;
    private IPEndPoint m_proxyIPEndPoint;
    private bool m_handshakeComplete;
    private bool m_sslEstablished;
    private bool m_isImplicitFTPS;
    private FTPSecurityOptions m_securityOptions;
    private ProFTPClient.CompatibilityFlags m_compatFlags;
    private Logger log = Logger.GetLogger("ProFTPControlSocket");

    internal ProFTPControlSocket(bool isImplicitFTPS, SocksContext socksContext, ProxySettings proxySettings, FTPSecurityOptions securityOptions, string remoteHost,
      int controlPort, int timeout, ProFTPClient.CompatibilityFlags compatFlags, Encoding encoding) 
    {
      m_isImplicitFTPS = isImplicitFTPS;
      m_securityOptions = securityOptions;
      m_compatFlags = compatFlags;
      
      if (socksContext != null) 
      {
        m_socks = ClientSocksFactory.Create(socksContext);
        m_proxyIPEndPoint = new IPEndPoint(socksContext.ProxyAddress, socksContext.ProxyPort);
        m_socks.SetProxyAddress(m_proxyIPEndPoint); 
      } 
      else if (proxySettings != null && proxySettings.ProxyType != ProxyType.NoProxy) 
      {
        m_socks = ClientSocksFactory.Create(proxySettings);
        m_proxyIPEndPoint = new IPEndPoint(HostResolver.Resolve(proxySettings.ProxyAddress), proxySettings.ProxyPort); 
        m_socks.SetProxyAddress(m_proxyIPEndPoint);
      }

      // create a clean control channel
      Create(new SecureSocket(
        AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp, securityOptions),
        remoteHost, controlPort, timeout, encoding);

			if (log.DebugEnabled)
			{
        log.Debug(String.Format("Created control-socket: ImplicitFTPS={0}, SocksContext={1}, ProxyContext={2}, RemoteHost={3}, controlPort={4}, " +
          "timeout={5}, CompatibilityFlags={6}", isImplicitFTPS, socksContext, proxySettings, remoteHost, controlPort, timeout, compatFlags));
			}
		}

    /// <summary>
    /// Connect directly to the server, or to a socks host to enable firewall operations
    /// </summary>
    internal override void ConnectToServer(BaseSocket s, string host, int port)
    {		
      if (m_socks == null) 
      {
        remoteAddr = HostResolver.Resolve(host);
        
        if (log.DebugEnabled)
        {
          log.Debug("Connecting directly to ftp-server " + host + ":" + port);
        }

        s.Connect(new IPEndPoint(remoteAddr, port)); 
      } 
      else 
      {                
        if (log.DebugEnabled)
        {
          log.Debug("Connecting to proxy " + m_proxyIPEndPoint.Address + ":" + m_proxyIPEndPoint.Port);
        }
        
        s.Connect(m_proxyIPEndPoint);

        if (log.DebugEnabled)
        {
          log.Debug("Sending proxy connect request " + host + ":" + port);
        }
        m_socks.Connect(s,host,port); 
      }

      // do SSL handshake if implicit connect on control channel
      if (port == controlPort && m_isImplicitFTPS)
      {
        m_securityOptions.SecureProtocol = Ssl.SecureProtocol.Tls1;
        PerformHandshake(s);
        m_sslEstablished = true;
		  }
    }    

    public void BeginControlHandshake()
    {
      PerformHandshake(controlSock);
    }

    public void PerformHandshake(BaseSocket s)
    {              

      // now negotiate for a secure connection
      if (log.DebugEnabled)
      {
        log.Debug("Beginning " + m_securityOptions.SecureProtocol + " handshake.");
      }    

			SecureSocket norremexSocket = (SecureSocket)s;
      norremexSocket.GetSecureSocket().Secure(m_securityOptions);
			
			if (log.DebugEnabled)
			{
        log.Debug(m_securityOptions.SecureProtocol + " handshake complete.");
			}	 

		  m_handshakeComplete = true;
    }	
	    
    /// <summary>
		/// Clear a secured control channel
		/// </summary>
		internal void ClearControlChannel()
		{
			((SecureSocket)controlSock).Shutdown();
			((SecureSocket)controlSock).GetSecureSocket().SecureProtocol = Ssl.SecureProtocol.None;
			m_handshakeComplete = false;
		}


    /// <summary>
    /// Create an active listening data socket.
    /// </summary>
    /// <param name="port">Local port, optionally 0</param>
    /// <returns>data socket</returns>
    internal override FTPDataSocket CreateActiveDataSocket(int port)
    {               
      if (log.DebugEnabled)
      {
        log.Debug("Creating active data socket on port " + port);
      }

      // clone the security options, and set it to clear in case we've got SSL enabled on the 
      // control connection
      FTPSecurityOptions clearSecurityOptions = (FTPSecurityOptions)m_securityOptions.Clone();
      clearSecurityOptions.SecureProtocol = Ssl.SecureProtocol.None;
      BaseSocket s = new SecureSocket(AddressFamily.InterNetwork, 
        SocketType.Stream, ProtocolType.Tcp, clearSecurityOptions);
      try 
      {              
        if (m_socks == null) 
        { 
          if (log.DebugEnabled)
          {
            log.Debug("Binding " + ((IPEndPoint)controlSock.LocalEndPoint).Address);
          }

          // listen on local address for connections from the server 
          IPEndPoint localEP = new IPEndPoint(((IPEndPoint)controlSock.LocalEndPoint).Address, port);
          s.Bind(localEP);
          s.Listen(5);

          // make sure we return object with correct address
          SetListenEndPoint((IPEndPoint)s.LocalEndPoint); 
        } 
        else 
        {
          // in socks mode: do connect for active FTP before talking to the socks server
          InitSocket(s, timeout); // need to close if exception on connect
          // Use the 'CONNECT + BIND' socks command to request socks server create a 
          // listening socket at port. The socks server will send us the address and port
          // so that the server can connect to us (according to the socks protocol)
          log.Debug("Connecting to proxy");
          s.Connect(m_proxyIPEndPoint);


          if (log.DebugEnabled)
          {
            log.Debug("Requesting proxy to listen to connections from " + remoteHost);
          }

          m_socks.Listen(s, remoteHost); 
            
          // return the actual address and port opened for listening by the socks server
          SetListenEndPoint(((BindSocksClient)m_socks).GetProxyServerEndPoint());
        }
      }
      catch (Exception e) 
      {          
        log.Error("Failed to create listening socket", e);
        s.Close();
        throw;
      }

      // return our version of the ftp data socket
      return new SecureListenDataSocket(IsSslEstablished() ? m_securityOptions.SecureProtocol : Ssl.SecureProtocol.None, m_socks, s, m_compatFlags);
    }


    /// <summary>
    /// Create an active connecting data socket
    /// </summary>
    internal override FTPDataSocket CreateConnectingDataSocket(string addr, int port)
    {               
      FTPSecurityOptions clearSecurityOptions = (FTPSecurityOptions)m_securityOptions.Clone();
      clearSecurityOptions.SecureProtocol = Ssl.SecureProtocol.None;
      BaseSocket s = new SecureSocket(AddressFamily.InterNetwork, 
        SocketType.Stream, ProtocolType.Tcp, clearSecurityOptions);
      try 
      {   
        // socket close if exception
        InitSocket(s, timeout);

        // connect to the data port at the specified address
        ConnectToServer(s, addr, port);
      }
      catch (Exception e) 
      {
        log.Error("Failed to create connecting socket", e);
        s.Close();
        throw;
      }
      return new SecureConnectDataSocket(IsSslEstablished() ? m_securityOptions.SecureProtocol : Ssl.SecureProtocol.None, m_socks, s, m_compatFlags);
    }

    public bool GetHandshakeComplete()
    {
      return m_handshakeComplete;
    }

    public void SetHandshakeComplete(bool aValue)
    {
      m_handshakeComplete = aValue;
    }
    
    public bool IsSslEstablished()
    {
      return m_sslEstablished;
    }
    
    public void SetSslEstablished(bool aValue)
    {
      m_sslEstablished = aValue;
    }
        
    private SecureSocket GetSecureControlSocket()
    {
      return (SecureSocket)controlSock;
    }

    public ProFTPCertificate GetCertificate()
    {
      return new ProFTPCertificate(GetSecureControlSocket().GetSecureSocket().Certificate);
    }
}
}
