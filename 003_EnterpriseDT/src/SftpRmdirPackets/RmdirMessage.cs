/*
 * Models an SFTP remove-directory request whose path is held as a string and converted with a
 * caller-supplied encoding. Inbound data is decoded after the request id, and outbound data is
 * encoded in Serialize.
 */
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpMessageWriting;
namespace SftpRmdirPackets
{
	internal class RmdirMessage : SFTPMessage
	{

		internal override string Name { get { return "SSH_FXP_RMDIR"; } }

		private string fileName;
		private System.Text.Encoding encoding;

		internal string GetPath()
		{
			return fileName;
		}

		/**
		 * Client-side instantiation method
		 */
		public RmdirMessage(int requestId, string fileName, System.Text.Encoding encoding)
			: base(SSH_FXP_RMDIR)
		{
			RequestId = requestId;
			this.fileName = fileName;
			this.encoding = encoding;
		}

		/**
		 * Server-side instantiation method
		 */
		internal RmdirMessage(SSHDataReader reader, int length, System.Text.Encoding encoding)
			: base(SSH_FXP_RMDIR, length)
		{
			RequestId = reader.ReadInt32();
			// The encoding is stored so that a later Serialize or ToString on this message
			// re-encodes the path the same way it was decoded.
			this.encoding = encoding;

			fileName = encoding.GetString(reader.ReadString());
		}
		internal override byte[] Serialize()
		{
			PacketWriter msg = new PacketWriter();
			// The path is encoded before the length is computed, because the length needs the byte
			// count, not the character count: a 4-character UTF-8 path holding one two-byte
			// character gives 5 bytes and a length of 14.
			byte[] fileNameBuf = encoding.GetBytes(fileName);

			msg.WriteInt32(9 + fileNameBuf.Length); // length = type+int+int+string
			msg.WriteByte(FxpMessageType);
			msg.WriteInt32(RequestId);
			msg.WriteString(fileNameBuf);

			return msg.ToByteArray();
		}
		public override string ToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("path=").Append(fileName);
			return sb.ToString();
		}
	}
}
