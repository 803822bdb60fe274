using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;

namespace SftpExtendedRequests
{
	/// <summary>
	/// A SFTP extended request
	/// </summary>
	internal class SftpExtendedRequest : SFTPMessage
	{
		internal override string Name
		{
			get { return "SSH_FXP_EXTENDED"; }
		}

		internal static string		DefaultDomain = "@enterprisedt.com";
		private string				extendedRequest;

		/// <summary>
		/// Only the id and request name are kept here. The subclass encodes the name as UTF-8 when
		/// building the payload.
		/// </summary>
		public SftpExtendedRequest(int id, string req) : base(SSH_FXP_EXTENDED) 
		{
			SetRequestId(id);
			extendedRequest = req;
		}

		/// <summary>
		/// Human-readable string
		/// </summary>
		/// <returns></returns>
		public override string ToString() 
		{
			StringBuilder builder = new StringBuilder(base.ToString());
			// Each level of ToString appends its own field on a new line after the base text.
			builder.Append(Environment.NewLine).Append("extendedRequest=").Append(
				extendedRequest);
			return builder.ToString();
		}

		/// <summary>
		/// Returns the name of the extended request
		/// </summary>		
		internal string GetExtendedRequest() {
			return extendedRequest;
		}
	}
}
