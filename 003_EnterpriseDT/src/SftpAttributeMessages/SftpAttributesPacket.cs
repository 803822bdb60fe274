/*
 * Holds an SSH_FXP_ATTRS message, type 105, either read from an SSHDataReader or built from a
 * request id and attributes, and turns it back into bytes with ToBytes.
 */
using System;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using Ps6ZUKC5XomKnuF0QRI;
using YKWPRsNEMaUaBYK8fBa;

namespace SftpAttributeMessages
{
	/// <summary>
	/// SSH_FXP_ATTRS
	/// </summary>
	internal class SftpAttributesPacket : SFTPMessage
	{
		private const byte MessageType = 105;

		private SftpFileAttributes attributes;

		internal override string Name
		{
			get { return "SSH_FXP_ATTRS"; }
		}
	
		/// <summary>
		/// The attributes list.
		/// </summary>
		internal SftpFileAttributes Attributes()
		{
			return attributes;
		}

		public SftpAttributesPacket(SSHDataReader reader, int length) : base(
			MessageType, length)
		{
			// The Int32 must be read before the attributes because both come from the same reader
			// in stream order.
			IMclrnXtPN(reader.ReadInt32());
			attributes = new SftpFileAttributes(reader);
		}

		public SftpAttributesPacket(int requestId, SftpFileAttributes attrs) : base(
			MessageType)
		{
			IMclrnXtPN(requestId);
			attributes = attrs;
		}

		internal override byte[] ToBytes()
		{
			byte[] data = attributes.yWR33DfwqXm();
			SftpPacketBuilder builder = new SftpPacketBuilder();
			// Length written first covers the type byte, the naMlmiA309 value and the attribute
			// bytes; for example, 20 attribute bytes give 25.
			builder.SMBWY5GEJl(5+data.Length);
			builder.ut5k0K5mFW(MessageType);
			builder.SMBWY5GEJl(naMlmiA309());
			builder.QZ1knNWsPL(data);
			return builder.e7RkD4DNU2();
		}

		public override string ToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("attributes=").Append(attributes.ToString());
			return sb.ToString();
		}
	}
}
