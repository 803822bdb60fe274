using System;
using System.Text;
using SftpPacketBuilding;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;

namespace Ftp.Sftp.Rmdir
{
	/// <summary>
	/// A SFTP RMDIR request
	/// </summary>
	internal class SftpRmdirRequest : SFTPMessage
	{
		internal override string Name
		{
			get { return "SSH_FXP_RMDIR"; }
		}

		// directory path
		string						remotePath;
		Encoding					encoding;

		public SftpRmdirRequest(int id, string path, Encoding encoding) : base(SSH_FXP_RMDIR) 
		{
			// The request id is stored before the path.
			SetRequestId(id);
			remotePath	= path;
			this.encoding = encoding;
		}

		internal SftpRmdirRequest(SSHDataReader reader, int length, Encoding encoding) : base(SSH_FXP_RMDIR, length) 
		{
			// Fields are read in the order GetPayload writes them: id, then path.
			SetRequestId(reader.ReadInt32());
			this.encoding = encoding;
			// Must use the same encoding as the sender, or the path will decode differently.
			remotePath	= encoding.GetString(reader.ReadString());
		}

		/// <summary>
		/// Serialize message into byte array for transmission
		/// </summary>
		/// <returns></returns>
		internal override byte[] GetPayload() 
		{
			SshPacketBuilder aos = new SshPacketBuilder();	// output stream
			// The path is encoded with the encoding given at construction, so its length is a byte
			// count.
			byte[] path				= encoding.GetBytes(remotePath);

			// 9 is 1 type byte, a 4-byte id and a 4-byte string length. For example, a 10-byte
			// path gives 19.
			aos.WriteInt32(9 + path.Length);			// length of integer + msg length
			aos.WriteByte(GetMessageType());// message type
			aos.WriteInt32(GetRequestId());				// request ID
			aos.WriteString(path);	// path

			// return the data
			return aos.ToByteArray();
		}

		/// <summary>
		/// Human-readable string
		/// </summary>
		/// <returns></returns>
		public override string ToString() 
		{
			StringBuilder builder = new StringBuilder(base.ToString());
			builder.Append(Environment.NewLine).Append("path=").Append(remotePath);
			return builder.ToString();
		}

		/// <summary>
		/// Returns path
		/// </summary>
		internal string GetPath() {
			return remotePath;
		}
	}

}
