/*
 * Models an SFTP write request carrying a file handle, a 64-bit file position and a block of data,
 * either copied from a caller's buffer for sending or read back from a reader.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using PacketWriters;
namespace SftpWrite
{
	internal class SftpWriteMessage : SFTPMessage
	{
		private byte[] handle;

		private long fileOffset;

		private byte[] data;

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_WRITE");
			}
		}

		internal byte[] Handle()
		{
			return (handle);
		}

		internal long Offset()
		{
			return (fileOffset);
		}

		internal byte[] Data()
		{
			return (data);
		}

		public SftpWriteMessage(int requestId, byte[] fileHandle, long position, byte[] buffer, int offset, int count)
			: base(6)
		{
			SetRequestId(requestId);
			handle = fileHandle;
			fileOffset = position;
			data = new byte[count];
			// Copies the count bytes at offset into a new array, so later edits to the caller's
			// buffer leave the message unchanged.
			System.Buffer.BlockCopy(buffer, offset, data, 0, count);
		}

		internal SftpWriteMessage(SSHDataReader reader, int msglen)
			: base(6, msglen)
		{
			SetRequestId(reader.ReadInt32());
			handle = reader.ReadString();
			fileOffset = reader.ReadInt64();
			data = reader.ReadString();
		}

		internal override byte[] Encode()
		{
			using (PacketWriter writer = new PacketWriter(data.Length + 100))
			{
				// 9 covers the type, request id and handle prefix, then 8 for the position and 4
				// for the data prefix; a 4-byte handle and 1000 bytes of data give 1025.
				writer.WriteInt32(9 + handle.Length + 8 + 4 + data.Length);
				writer.WriteByte(MessageType());
				writer.WriteInt32(RequestId());
				writer.WriteAsString(handle);
				writer.WriteInt64(fileOffset);
				writer.WriteAsString(data);
				return (writer.GetBytes());
			}
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("handle=").Append(HexFormatting.HexFormatter.BytesToHex(handle));
			sb.Append(",offset=").Append(fileOffset).Append(",datalen=").Append(data.Length);
			return (sb.ToString());
		}
	}
}
