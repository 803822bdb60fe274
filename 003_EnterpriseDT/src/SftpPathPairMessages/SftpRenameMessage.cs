/*
 * Models an SFTP rename request that holds an old and a new path, built either from values for
 * sending or by reading fields from an SSHDataReader. Both paths share one Encoding, which decodes
 * them on read and encodes them in Encode. ToString adds both paths to the base text.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using PacketWriters;
namespace SftpPathPairMessages
{
	internal class SftpRenameMessage : SFTPMessage
	{
		private string oldPath;

		private string newPath;

		private Encoding pathEncoding;

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_RENAME");
			}
		}

		internal string OldPath()
		{
			return (oldPath);
		}

		internal string NewPath()
		{
			return (newPath);
		}

		/// <summary>
		/// Both paths use one encoding; the old path is always written before the new one.
		/// </summary>
		public SftpRenameMessage(int requestId, string fromPath, string toPath, Encoding encoding)
			: base(18)
		{
			SetRequestId(requestId);
			oldPath = fromPath;
			newPath = toPath;
			pathEncoding = encoding;
		}

		/// <summary>
		/// Fields are read in wire order: request id, old path, then new path; msglen goes to the
		/// base class.
		/// </summary>
		internal SftpRenameMessage(SSHDataReader reader, int msglen, Encoding encoding)
			: base(18, msglen)
		{
			SetRequestId(reader.ReadInt32());
			pathEncoding = encoding;
			oldPath = encoding.GetString(reader.ReadString());
			newPath = encoding.GetString(reader.ReadString());
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			// The length field counts the type byte, the request id and each path with its 4-byte
			// length prefix, but not the length field itself.
			byte[] oldpath = pathEncoding.GetBytes(oldPath);
			byte[] newpath = pathEncoding.GetBytes(newPath);
			// Example: old path 6 bytes, new path 8 bytes gives 9+6+4+8 = 27.
			writer.WriteInt32(9 + oldpath.Length + 4 + newpath.Length);
			writer.WriteByte(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(oldpath);
			writer.WriteAsString(newpath);
			return (writer.GetBytes());
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("oldpath=").Append(oldPath);
			sb.Append(Environment.NewLine).Append("newpath=").Append(newPath);
			return (sb.ToString());
		}
	}
}
