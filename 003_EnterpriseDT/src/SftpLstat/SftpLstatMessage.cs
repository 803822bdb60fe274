/*
 * Represents an SFTP lstat request, either built from a request id and path for sending or parsed
 * from a reader, and encoded as length, type, request id and UTF-8 path.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using PacketWriters;
namespace SftpLstat
{
	internal class SftpLstatMessage : SFTPMessage
	{
		private string remotePath;

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_LSTAT");
			}
		}

		internal string Path()
		{
			return (remotePath);
		}

		internal SftpLstatMessage(int requestId, string path)
			: base(7)
		{
			SetRequestId(requestId);
			remotePath = path;
		}

		internal SftpLstatMessage(SSHDataReader reader, int msglen)
			: base(7, msglen)
		{
			SetRequestId(reader.ReadInt32());
			// The path is decoded as UTF-8, matching the encoding Encode uses.
			remotePath = System.Text.Encoding.UTF8.GetString(reader.ReadString());
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			byte[] path = System.Text.Encoding.UTF8.GetBytes(remotePath);
			// 9 counts the type byte, the request id and the path's length prefix, so the 4-byte
			// path "/tmp" gives 13.
			writer.WriteInt32(9 + path.Length);
			writer.WriteByte(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(path);
			return (writer.GetBytes());
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("path=").Append(remotePath);
			return (sb.ToString());
		}
	}
}
