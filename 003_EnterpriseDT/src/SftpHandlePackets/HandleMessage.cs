/*
 * Represents an SFTP handle reply. One constructor reads the request id and handle from inbound
 * data; the other takes values to send. Serialize writes the length-prefixed packet, and ToString
 * adds the handle in hex.
 */
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpMessageWriting;
using HexFormatting;
namespace SftpHandlePackets
{
	internal class HandleMessage : SFTPMessage
	{
		internal override string Name { get { return "SSH_FXP_HANDLE"; } }

		byte[] handle;
		/**
		 * Construct from inbound data
		 */
		public HandleMessage(SSHDataReader reader, int length): base(SSH_FXP_HANDLE, length)
		{
			// Fields are read in wire order: the request id first, then the handle string as raw
			// bytes.
			RequestId = reader.ReadInt32();
			handle = reader.ReadString();
		}

		/**
		 * Construct from outbound data
		 */
		public HandleMessage(int requestId, byte[] handle)
			:base(SSH_FXP_HANDLE)
		{
			RequestId = requestId;
			this.handle = handle;
		}

		internal override byte[] Serialize()
		{
			PacketWriter msg = new PacketWriter();
			// The length counts the type byte, the 4-byte request id and the string's 4-byte
			// prefix, so a 16-byte handle gives 1+4+4+16 = 25.
			msg.WriteInt32(9 + handle.Length); // SSH_FXP_HANDLE type = 102
			msg.WriteByte(SSH_FXP_HANDLE);
			msg.WriteInt32(RequestId);
			msg.WriteString(handle);
			return msg.ToByteArray();
		}

		internal byte[] GetHandle()
		{
			// The stored array itself is returned, so changing it changes what Serialize writes.
			return handle;
		}
		public override string ToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("handle=")
				.Append(HexFormatter.BytesToHex(handle));
			return sb.ToString();
		}
	}
}
