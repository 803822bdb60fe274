using System;
using System.Text;

using EnterpriseDT.Util;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace App.Ssh.ExtendedMessages
{
	/// <summary>
	/// Extended packet structure - see V3 spec
	///
	///	byte		SSH_FXP_EXTENDED
	///	uint32		request-id
	///	string		extended-request
	///	...			data
	///	
	/// </summary>
	internal class SftpExtendedMessage : SFTPMessage
	{
		/// <summary>
		/// Suffix for vendor extension request names. Being static and not readonly, a change here
		/// affects every instance.
		/// </summary>
		internal static string DefaultDomain = "@enterprisedt.com";

		#region Instance fields

		private string		extendedRequest;

		#endregion

		#region Public Properties

		/// <summary>
		/// Message name
		/// </summary>
		internal override string Name
		{
			get { return "SSH_FXP_EXTENDED"; }
		}

		internal string RequestName
		{
			get { return extendedRequest; }
		}

		#endregion
	
		#region Constructors
	
		/// <summary>
		/// Create outgoing message
		/// </summary>
		public SftpExtendedMessage(int requestID, string extendedRequest) : base(SSH_FXP_EXTENDED) 
		{
			// The request ID lets the reply be matched to this request.
			setRequestID(requestID);
			this.extendedRequest = extendedRequest;
		}

		#endregion 

		#region Object overrides
		
		/// <summary>
		/// Display in human-readable form
		/// </summary>
		public override string ToString()
		{
			StringBuilder buf = new StringBuilder(base.ToString());
			buf.Append(Environment.NewLine).Append("extendedRequest=").Append(extendedRequest);
			return buf.ToString();
		}
		#endregion
	}
}
