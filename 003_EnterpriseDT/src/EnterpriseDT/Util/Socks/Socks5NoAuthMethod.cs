using EnterpriseDT.Net;

namespace EnterpriseDT.Util.Socks
{
	/// <summary>Implementation of SOCKS5 no authentication method.
	/// 
	/// </summary>
	public class Socks5NoAuthMethod : Socks5AuthMethod
	{
		/// <summary>The SOCKS5 code for no authentication method</summary>
		public const byte CODE = (byte) (0x00);
		/// <summary>Returns the SOCKS5 code for no authentication method</summary>
		internal override byte Code
		{
			get
			{
				return CODE;
			}
			
		}
        /// <summary>
        /// Method 0x00 has no sub-negotiation, so nothing is sent or read after selection.
        /// </summary>
        internal override void Authenticate(BaseSocket socket)
		{
		}
	}
}
