/*
 * Models the SFTP SSH_FXP_SYMLINK request (type 20), which carries a request id, a link path and a
 * target path. The reader constructor and ToBytes both put the link path first and the target path
 * second.
 */
using System;
using System.Text;

using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace SymlinkMessages
{

	internal class SymlinkMessage : SFTPMessage
	{
		private string linkPath;
		private string targetPath;
		private Encoding encoding;

		internal override string Name
		{
			get
			{
				return "SSH_FXP_SYMLINK";
			}
		}

		internal string GetLinkPath()
		{
			return linkPath;
		}

		internal string GetTargetPath()
		{
			return targetPath;
		}

		/// <summary>
		/// This constructor takes the target before the link, the reverse of the wire order, so
		/// callers must not swap the arguments.
		/// </summary>
		public SymlinkMessage(int requestId, string targetPath, string linkPath, Encoding encoding) : base(20)
		{
			SetRequestId(requestId);
			this.linkPath = linkPath;
			this.targetPath = targetPath;
			this.encoding = encoding;
		}

		internal SymlinkMessage(SSHDataReader reader, int length, Encoding encoding) : base(20, length)
		{
			SetRequestId(reader.ReadInt32());
			this.encoding = encoding;
			linkPath = encoding.GetString(reader.ReadString());
			targetPath = encoding.GetString(reader.ReadString());
		}

		internal override byte[] ToBytes()
		{
			KeyBlobBuilders.KeyBlobBuilder buffer;
			buffer = new KeyBlobBuilders.KeyBlobBuilder();
			byte[] linkBytes;
			linkBytes = encoding.GetBytes(linkPath);
			byte[] targetBytes;
			targetBytes = encoding.GetBytes(targetPath);
			// The 9 covers the type byte, the request id and four bytes ahead of the link path,
			// and four more bytes go ahead of the target. Paths of 3 and 5 bytes give a length of
			// 21.
			buffer.WriteInt32(9 + linkBytes.Length + 4 + targetBytes.Length);
			buffer.WriteByte(GetMessageType());
			buffer.WriteInt32(RequestId());
			buffer.lNNXV77Kwi0(linkBytes);
			buffer.lNNXV77Kwi0(targetBytes);
			return buffer.ToByteArray();
		}

		public override string ToString()
		{
			StringBuilder sb;
			sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("linkpath=").Append(linkPath);
			sb.Append(Environment.NewLine).Append("targetpath=").Append(targetPath);
			return sb.ToString();
		}
	}
}
