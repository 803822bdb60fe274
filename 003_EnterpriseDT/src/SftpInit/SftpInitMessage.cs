/*
 * Encodes and decodes the SFTP init message, which carries only a protocol version number after
 * its type byte.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using PacketWriters;
namespace SftpInit
{
	internal class SftpInitMessage : SFTPMessage
	{
		private int protocolVersion;

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_INIT");
			}
		}

		internal int Version
		{
			get
			{
				return (protocolVersion);
			}
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			// Length 5 covers the type byte plus the 4-byte version; the type is written as the
			// literal 1, matching the base(1) type.
			writer.WriteInt32(5);
			writer.WriteByte(1);
			writer.WriteInt32(protocolVersion);
			return (writer.GetBytes());
		}

		public SftpInitMessage(int version)
			: base(1)
		{
			protocolVersion = version;
		}

		internal SftpInitMessage(SSHDataReader reader, int msglen)
			: base(1, msglen)
		{
			// Reading starts after the type, so the version is the only field left.
			protocolVersion = reader.ReadInt32();
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("version=").Append(protocolVersion);
			return (sb.ToString());
		}
	}
}
