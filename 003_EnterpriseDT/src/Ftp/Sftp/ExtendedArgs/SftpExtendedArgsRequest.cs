using System;
using System.Text;
using SftpPacketBuilding;

namespace Ftp.Sftp.ExtendedArgs
{
	/// <summary>
	/// A SFTP extended request with arguments
	/// </summary>
	internal class SftpExtendedArgsRequest : SftpExtendedRequests.SftpExtendedRequest
	{
		private string				arguments;
		internal static string		DefaultUserName = "admin";

		/// <summary>
		/// Human-readable string
		/// </summary>
		/// <returns></returns>
		public override string ToString() 
		{
			StringBuilder builder = new StringBuilder(base.ToString());
			builder.Append(Environment.NewLine).Append("args=").Append(arguments);
			return builder.ToString();
		}

		/// <summary>
		/// Return the arguments
		/// </summary>
		/// <returns></returns>
		internal string GetArguments() {
			return arguments;
		}

		internal override byte[] GetPayload() 
		{
			SshPacketBuilder aos = new SshPacketBuilder();	// output stream
			// Both strings are always UTF-8, whatever encoding the connection uses elsewhere.
			byte[] name				= Encoding.UTF8.GetBytes(GetExtendedRequest());
			byte[] args				= Encoding.UTF8.GetBytes(arguments);

			// Each string adds a 4-byte length prefix. For example, a 10-byte name and 3-byte args
			// give 9 + 10 + 4 + 3 = 26.
			aos.WriteInt32(9 + name.Length + 4 + args.Length);	// length of integer + type + id + string lengths
			aos.WriteByte(GetMessageType());// message type
			aos.WriteInt32(GetRequestId());				// request ID
			// The name goes before the arguments, matching the order of the length sum.
			aos.WriteString(name);	// extended message
			aos.WriteString(args);	// arguments

			// return the data
			return aos.ToByteArray();
		}
	}
}
