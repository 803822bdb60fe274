/*
 * Extends the FTP control socket so its connections use SecureSocket and can be routed through a
 * SOCKS or other proxy. The constructor picks a proxy connector, then passes a new SecureSocket to
 * cI4xaECst. xlgUNGIJRO makes each connection, either directly or through the proxy, and runs the
 * handshake at once for implicit FTPS on the control port. Active and passive data sockets get a
 * cloned options object passed to aaa with SecureProtocol.None. They receive the control
 * connection's protocol only when tlsEngaged is set.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Pro;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Proxy;
using Org.Mentalis.Security.Ssl;
namespace ProFtpControl {
internal class SecureFtpControlSocket : FTPControlSocket {
public  const int DefaultPort = 990;
private EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("ProFTPControlSocket");
/// <summary>
/// Passed unchanged to every data socket this class creates.
/// </summary>
private bool trial = true;
private Proxying.ProxyConnector proxyConnector;
private System.Net.IPEndPoint proxyEndPoint;
/// <summary>
/// Set by PerformHandshake and cleared by ResetTls; callers can also set it through HandshakeDone.
/// </summary>
private bool handshakeDone;
/// <summary>
/// Set here only after an implicit-FTPS handshake; it decides which protocol data sockets are
/// given.
/// </summary>
private bool tlsEngaged;
private bool implicitFtps;
private SslOptions sslOptions;
private EnterpriseDT.Net.Ftp.Pro.ProFTPClient.CompatibilityFlags compatibilityFlags;
internal SecureFtpControlSocket(bool isTrial, bool isImplicitFTPS, EnterpriseDT.Util.Socks.SocksContext socksContext, ProxySettings proxySettings, SslOptions securityOptions, IPAddress remoteHost, int controlPort, int timeout, EnterpriseDT.Net.Ftp.Pro.ProFTPClient.CompatibilityFlags compatFlags, Encoding encoding) {
trial = isTrial;
implicitFtps = isImplicitFTPS;
sslOptions = securityOptions;
compatibilityFlags = compatFlags;
// A SOCKS context takes precedence, so proxySettings is ignored when both are given; with neither,
// proxyConnector stays null and connections go direct.
if (socksContext != null) {
proxyConnector = ProxyFactory.m3ZdQlm4J(socksContext);
proxyEndPoint = new IPEndPoint(socksContext.ProxyAddress, socksContext.ProxyPort);
proxyConnector.qFM5HIJyI(proxyEndPoint);
}
else if (proxySettings != null && proxySettings.ProxyType != ProxyType.NoProxy) {
proxyConnector = ProxyFactory.rlYxcU9X3(proxySettings);
proxyEndPoint = new System.Net.IPEndPoint(HostResolver.rlYxcU9X3(proxySettings.ProxyAddress), proxySettings.ProxyPort);
proxyConnector.qFM5HIJyI(proxyEndPoint);
}
// AddressFamily.InterNetwork limits the control socket to IPv4.
cI4xaECst(new SecureSocket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp, securityOptions), remoteHost, controlPort, timeout, encoding);
// The argument array is built only when debug logging is on.
if (log.DebugEnabled) {
string format = "Created control-socket: ImplicitFTPS={0}, SocksContext={1}, ProxyContext={2}, RemoteHost={3}, controlPort={4}, timeout={5}, CompatibilityFlags={6}";
object[] args = new object[7];
args[0] = isImplicitFTPS;
args[1] = socksContext;
args[2] = proxySettings;
args[3] = remoteHost;
args[4] = controlPort;
args[5] = timeout;
args[6] = compatFlags;
log.Debug(string.Format(format, args));
}
}
internal override void xlgUNGIJRO(EnterpriseDT.Net.BaseSocket socket, System.Net.IPAddress address, int port) {
if (proxyConnector == null) {
if (log.DebugEnabled)
log.Debug("Connecting directly to ftp-server " + address + ":" + port);
socket.Connect(new IPEndPoint(address, port));
}
else {
if (log.DebugEnabled)
log.Debug("Connecting to proxy " + proxyEndPoint.Address + ":" + proxyEndPoint.Port);
// Through a proxy, the TCP connection goes to the proxy endpoint, and proxyConnector.Connect then
// asks the proxy to reach address:port.
socket.Connect(proxyEndPoint);
if (log.DebugEnabled)
log.Debug("Sending proxy connect request " + address + ":" + port);
proxyConnector.Connect(socket, address, port);
}
// Passive data connections normally use other ports, so they skip this handshake.
if (port == controlPort && implicitFtps) {
sslOptions.aaa(Org.Mentalis.Security.Ssl.SecureProtocol.Tls1);
PerformHandshake(socket);
// If PerformHandshake throws, this line is not reached and tlsEngaged stays false.
tlsEngaged = true;
}
}
/// <summary>
/// Runs the handshake on the existing control connection, which is the case for explicit TLS.
/// </summary>
public void StartHandshake() {
PerformHandshake(controlSock);
}
public void PerformHandshake(EnterpriseDT.Net.BaseSocket socket) {
if (log.DebugEnabled)
log.Debug("Beginning " + sslOptions.fvZxFmTIu() + " handshake.");
((SecureSocket)socket).TI6dQBM0M().ahi(this.sslOptions);
if (log.DebugEnabled)
log.Debug("" + sslOptions.fvZxFmTIu() + " handshake complete.");
// Reached only if the handshake call above did not throw.
handshakeDone = true;
}
/// <summary>
/// Clears handshakeDone but leaves tlsEngaged as it was.
/// </summary>
internal void ResetTls() {
((SecureSocket)controlSock).WOgxAig5e();
((SecureSocket)controlSock).TI6dQBM0M().fvZxFmTIu(Org.Mentalis.Security.Ssl.SecureProtocol.None);
handshakeDone = false;
}
internal override FTPDataSocket CreateActiveDataSocket(int port) {
if (log.DebugEnabled)
log.Debug("Creating active data socket on port " + port);
// Uses a clone, so the aaa call below does not act on the shared sslOptions.
SslOptions options = (SslOptions)sslOptions.Clone();
options.aaa(Org.Mentalis.Security.Ssl.SecureProtocol.None);
BaseSocket socket = new SecureSocket(
System.Net.Sockets.AddressFamily.InterNetwork,
System.Net.Sockets.SocketType.Stream,
System.Net.Sockets.ProtocolType.Tcp, options);
try {
if (proxyConnector == null) {
if (log.DebugEnabled)
log.Debug("Binding " + ((System.Net.IPEndPoint)controlSock.LocalEndPoint).Address);
// Listens on the control connection's local address, using the requested port.
socket.Bind(new IPEndPoint(
((System.Net.IPEndPoint)controlSock.LocalEndPoint).Address, port));
socket.Listen(5);
// Reports the endpoint the socket actually bound to.
EogprDP9v((IPEndPoint)socket.LocalEndPoint);
}
else {
// Through a proxy, the proxy listens for remoteHost, and the reported endpoint comes from the
// proxy listener.
this.Ttgw3DlE2(socket, timeout);
log.Debug("Connecting to proxy");
socket.Connect(proxyEndPoint);
if (log.DebugEnabled)
log.Debug("Requesting proxy to listen to connections from " + remoteHost);
proxyConnector.Listen(socket, remoteHost);
EogprDP9v(((IProxyListener)proxyConnector).LpxILF3nW());
}
}
catch (Exception ex) {
log.Error("Failed to create listening socket", ex);
socket.Close();
// The socket is closed before the original exception is rethrown with its stack intact.
throw;
}
// Gets sslOptions.fvZxFmTIu() only if TLS is engaged, otherwise SecureProtocol.None.
return new ActiveDataSocket(trial,
TlsEngaged ? sslOptions.fvZxFmTIu() : Org.Mentalis.Security.Ssl.SecureProtocol.None, proxyConnector, socket, compatibilityFlags);
}
internal override FTPDataSocket CreatePassiveDataSocket(string host, int port) {
SslOptions options = (SslOptions)sslOptions.Clone();
options.aaa(Org.Mentalis.Security.Ssl.SecureProtocol.None);
BaseSocket socket = new SecureSocket(
System.Net.Sockets.AddressFamily.InterNetwork,
System.Net.Sockets.SocketType.Stream,
System.Net.Sockets.ProtocolType.Tcp, options);
try {
this.Ttgw3DlE2(socket, timeout);
// Reuses xlgUNGIJRO so the data connection follows the same direct or proxy route as the control
// connection. IPAddress.Parse needs an IP literal and throws FormatException on a host name.
xlgUNGIJRO(socket, System.Net.IPAddress.Parse(host), port);
}
catch (Exception ex) {
log.Error("Failed to create connecting socket", ex);
socket.Close();
throw;
}
return new PassiveDataSocket(trial,
TlsEngaged ? sslOptions.fvZxFmTIu() : Org.Mentalis.Security.Ssl.SecureProtocol.None, proxyConnector, socket, compatibilityFlags);
}
public bool HandshakeDone {
get { return handshakeDone; }
set { handshakeDone = value; }
}
public bool TlsEngaged {
get { return tlsEngaged; }
set { tlsEngaged = value; }
}
private SecureSocket SecureControlSock {
get { return (SecureSocket)controlSock; }
}
public EnterpriseDT.Net.Ftp.Pro.ProFTPCertificate GetCertificate() {
return new EnterpriseDT.Net.Ftp.Pro.ProFTPCertificate(SecureControlSock.TI6dQBM0M().BqstUYwgc());
}
}
}
