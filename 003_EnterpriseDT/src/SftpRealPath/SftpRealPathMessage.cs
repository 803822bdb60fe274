/*
 * Represents an SFTP realpath request whose path text is converted with a caller-supplied
 * encoding, both when parsing from a reader and when encoding for sending.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using PacketWriters;
namespace SftpRealPath
{
	internal class SftpRealPathMessage : SFTPMessage
	{
		private string originalPath;

		/// <summary>
		/// Kept so that Encode uses the same encoding that built or parsed the path.
		/// </summary>
		private Encoding pathEncoding;

		public SftpRealPathMessage(int requestId, string path, Encoding encoding)
			: base(16)
		{
			SetRequestId(requestId);
			originalPath = path;
			pathEncoding = encoding;
		}

		internal SftpRealPathMessage(SSHDataReader reader, int msglen, Encoding encoding)
			: base(16, msglen)
		{
			SetRequestId(reader.ReadInt32());
			pathEncoding = encoding;
			originalPath = encoding.GetString(reader.ReadString());
		}

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_REALPATH");
			}
		}

		internal string OriginalPath()
		{
			return (originalPath);
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			byte[] path = pathEncoding.GetBytes(originalPath);
			// The length uses the encoded byte count, not the string length, so the two differ
			// under a multi-byte encoding; 9 adds the type, request id and length prefix.
			writer.WriteInt32(9 + path.Length);
			writer.WriteByte(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(path);
			return (writer.GetBytes());
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("originalPath=").Append(originalPath);
			return (sb.ToString());
		}
	}
}
