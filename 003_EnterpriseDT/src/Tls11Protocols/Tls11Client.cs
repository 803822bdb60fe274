namespace Tls11Protocols
{
	using System.Security;
  using EnterpriseDT.Mentalis.Security.Ssl;
  using ATMAZ1OcpaalqlAkptO;
  using e6FdIYO33erISuSj0yI;
  using LPO8BfDA0OfJrYhEMni;
  using MDAYwVOAaRtKmM4KpKY;
  using TlsProtocolVersions;

  /// <summary>
  /// Secure client that uses the TLS 1.1 protocol.
  /// </summary>
  internal class Tls11Client : SecureClientBase {
    public Tls11Client(ConnectionOptions baseStream, ConnectionState ownStream) : base(baseStream, ownStream) {
		}
		
    public Tls11Client(ConnectionSettings settings) : base(settings) {
		}
		
		/// <summary>
		/// Retrieves the protocol used
		/// </summary>
		/// <returns>The secure protocol enumeration</returns>
		public override SecureProtocol GetProtocol() {
			// Reports the same protocol that GetVersion identifies.
			return SecureProtocol.Tls11;
		}
		
		public override TlsProtocolVersions.ProtocolVersion GetVersion() {
			// TLS continues the SSL 3.x numbering, so TLS 1.1 is version 3.2 on the wire (TLS 1.0
			// is 3.1).
			return new TlsProtocolVersions.ProtocolVersion(3, 2);
		}
	}

}
