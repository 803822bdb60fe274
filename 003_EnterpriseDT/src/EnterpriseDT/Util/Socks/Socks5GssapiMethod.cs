using EnterpriseDT.Net;

namespace EnterpriseDT.Util.Socks
{
	/// <summary>Implementation of SOCKS5 GSSAPI authentication method.
	/// 
	/// </summary>
	public class Socks5GssapiMethod : Socks5AuthMethod
	{
		/// <summary>
		/// The constructor always throws, so no instance of this method can be created.
		/// </summary>
		public Socks5GssapiMethod()
		{
			throw new SocksException("GSSAPI authentication not yet supported.");
		}
		/// <summary>The SOCKS5 code for GSSAPI authentication</summary>
		public const byte CODE = (byte) (0x01);
		/// <summary>Returns the SOCKS5 code for GSSAPI authentication</summary>
		internal override byte Code
		{
			get
			{
				return CODE;
			}
			
		}
        internal override void Authenticate(BaseSocket socket)
		{
			// The socket is closed before throwing so the connection is not left open when this
			// method is selected.
			socket.Close();
			throw new SocksException("GSSAPI authentication not yet supported.");
		}
	}
}
