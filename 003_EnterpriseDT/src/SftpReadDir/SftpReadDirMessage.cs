/*
 * Carries an SFTP readdir request for a directory handle, parsed from a reader or built for
 * sending, with the handle kept as raw bytes rather than text.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using PacketWriters;
namespace SftpReadDir
{
	internal class SftpReadDirMessage : SFTPMessage
	{
		private byte[] handle;

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_READDIR");
			}
		}

		internal byte[] Handle()
		{
			return (handle);
		}

		public SftpReadDirMessage(int requestId, byte[] directoryHandle)
			: base(12)
		{
			SetRequestId(requestId);
			handle = directoryHandle;
		}

		public SftpReadDirMessage(SSHDataReader reader, int msglen)
			: base(12, msglen)
		{
			SetRequestId(reader.ReadInt32());
			handle = reader.ReadString();
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			// The handle is written as-is, so 9 covers the type, request id and its length prefix;
			// an 8-byte handle gives 17.
			writer.WriteInt32(9 + handle.Length);
			writer.WriteByte(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(handle);
			return (writer.GetBytes());
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			// Handle bytes are shown in hex because they need not be printable.
			sb.Append(Environment.NewLine).Append("handle=").Append(HexFormatting.HexFormatter.BytesToHex(handle));
			return (sb.ToString());
		}
	}
}
