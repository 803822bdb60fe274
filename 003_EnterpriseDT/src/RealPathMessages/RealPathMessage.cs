/*
 * Models the SFTP SSH_FXP_REALPATH request (type 16), which carries a request id and one path. It
 * is built either from caller values or by reading the id and then the path from an SSHDataReader.
 * ToBytes writes them back in that same order after a length field and the type byte.
 */
using System;
using System.Text;

using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace RealPathMessages
{

	internal class RealPathMessage : SFTPMessage
	{
		private string originalPath;
		private Encoding encoding;

		public RealPathMessage(int requestId, string path, Encoding encoding) : base(16)
		{
			SetRequestId(requestId);
			originalPath = path;
			this.encoding = encoding;
		}

		internal RealPathMessage(SSHDataReader reader, int length, Encoding encoding) : base(16, length)
		{
			SetRequestId(reader.ReadInt32());
			this.encoding = encoding;
			originalPath = encoding.GetString(reader.ReadString());
		}

		internal override string Name
		{
			get
			{
				return "SSH_FXP_REALPATH";
			}
		}

		internal string GetOriginalPath()
		{
			return originalPath;
		}

		internal override byte[] ToBytes()
		{
			KeyBlobBuilders.KeyBlobBuilder buffer;
			buffer = new KeyBlobBuilders.KeyBlobBuilder();
			byte[] pathBytes;
			pathBytes = encoding.GetBytes(originalPath);
			// The 9 counts the type byte, the four-byte request id and four bytes ahead of the
			// path, so a two-byte path gives a length of 11.
			buffer.WriteInt32(9 + pathBytes.Length);
			buffer.WriteByte(GetMessageType());
			buffer.WriteInt32(RequestId());
			buffer.lNNXV77Kwi0(pathBytes);
			return buffer.ToByteArray();
		}

		public override string ToString()
		{
			StringBuilder sb;
			sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("originalPath=").Append(originalPath);
			return sb.ToString();
		}
	}
}
