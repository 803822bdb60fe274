using System;
using System.Text;

using EnterpriseDT.Util;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using egQflhaGmpjYoOlerlv;

namespace App.Ssh.ExtendedArgs
{
	/// <summary>
	/// Client sends complete extended command
	///
	/// 	string		extended-request
	///		string		app-defined-string
	/// </summary>
	internal class SftpExtendedArgsMessage : App.Ssh.ExtendedMessages.SftpExtendedMessage
	{
		/// <summary>
		/// Static and not readonly, so any code that assigns it changes the value for all
		/// instances.
		/// </summary>
		internal static string DefaultUser = "admin";
		private string arguments;

		#region Properties

		internal string GetArguments()
		{
			// Nothing in this class assigns arguments, so it stays null unless a subclass sets it.
			return arguments;
		}

		#endregion

		#region SFTPMessage implementation
		
		internal override byte[] ToBytes() 
		{
			// build the binary packet
			SshPacketWriter buf = new SshPacketWriter();

			byte[] extReq = System.Text.Encoding.UTF8.GetBytes(RequestName);
			// GetBytes throws on a null string, so arguments must be set before encoding.
			byte[] args   = System.Text.Encoding.UTF8.GetBytes(arguments);

			// 1 (type) + 4 (request-id) + 4 (length ext-request) + 
			//   4 (length args) + length ext-request + length args
			buf.WriteInt32(1 + 4 + 4 + extReq.Length + 4 + args.Length);

			// type
			buf.WriteByte(getMessageType());

			// 32-bit request id
			buf.WriteInt32(getRequestID()); 

			// ext request
			buf.WriteBinaryString(extReq);

			// args
			buf.WriteBinaryString(args);

			// return the data
			return buf.GetBuffer();
		}

		#endregion
	
		#region Object overrides
		
		/// <summary>
		/// Display in human-readable form
		/// </summary>
		public override string ToString()
		{
			StringBuilder buf = new StringBuilder(base.ToString());
			buf.Append(Environment.NewLine).Append("args=").Append(arguments);
			return buf.ToString();
		}
		#endregion
	}
}
