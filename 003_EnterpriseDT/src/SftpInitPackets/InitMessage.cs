/*
 * Carries the SFTP init request that announces a protocol version. One constructor takes the
 * version to send and the other reads it from inbound data, and Serialize writes the length, type
 * byte and version.
 */
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpMessageWriting;
namespace SftpInitPackets
{
	internal class InitMessage : SFTPMessage
	{
		internal override string Name { get { return "SSH_FXP_INIT"; } }

		private int version;

		internal int Version { get { return version; } }

		internal override byte[] Serialize()
		{
			PacketWriter msg = new PacketWriter();
			// The length is fixed because the body is only ever one type byte plus a 4-byte
			// version, with nothing further written.
			msg.WriteInt32(5); // type(byte)+version(int)
			msg.WriteByte(SSH_FXP_INIT);
			msg.WriteInt32(version);
			return msg.ToByteArray();
		}

		/**
		 * Client-side instantiation method
		 */
		public InitMessage(int version): base(SSH_FXP_INIT)
		{
			this.version = version;
		}

		/**
		 * Server-side instantiation method
		 */
		internal InitMessage(SSHDataReader reader, int length):base(SSH_FXP_INIT, length)
		{
			version = reader.ReadInt32();
		}
		public override string ToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("version=").Append(version);
			return sb.ToString();
		}
	}
}
