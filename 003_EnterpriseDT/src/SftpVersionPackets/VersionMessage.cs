/*
 * Represents the SFTP version reply. The outbound form holds only a version number. The inbound
 * form also reads the extension name and version pairs that follow, until the reader has no bytes
 * left, and keeps them in a dictionary. Serialize writes only the version, so extensions that were
 * read are not sent back out.
 */
using System;
using System.Collections.Specialized;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpMessageWriting;

namespace SftpVersionPackets
{
	internal class VersionMessage : SFTPMessage
	{
		internal override string Name { get { return "SSH_FXP_VERSION"; } }

		private int version;

		private StringDictionary extensions;

		internal int Version { get { return version; } }
		internal StringDictionary GetExtensions()
		{
			return extensions;
		}
		/**
		 * Client-side instantiation method
		 */
		public VersionMessage(int version) : base(SSH_FXP_VERSION)
		{
			this.extensions = new StringDictionary();
			this.version = version;			
		}
		/**
		 * Server-side instantiation method
		 */
		internal VersionMessage(SSHDataReader reader, int length)
			: base(SSH_FXP_VERSION, length)
		{
			this.extensions = new StringDictionary();

			version = reader.ReadInt32();

		    // Each pass consumes two strings, the name and then the extension version, both
		    // decoded as ASCII; an empty tail leaves the dictionary empty.
		    while(reader.Available > 0)
			{
				string name = System.Text.Encoding.ASCII.GetString(reader.ReadString());
				string extVersion = System.Text.Encoding.ASCII.GetString(reader.ReadString());
				// StringDictionary keys are case-insensitive, and Add throws if the same name
				// appears twice in any letter case.
				extensions.Add(name, extVersion);
			    log.Debug("Read version extension [" + name + "," + extVersion + "]");
			}
		}


		internal override byte[] Serialize()
		{
			PacketWriter msg = new PacketWriter();
			msg.WriteInt32(5); // type(byte)+version(int)
			msg.WriteByte(SSH_FXP_VERSION);
			msg.WriteInt32(version);
			return msg.ToByteArray();
		}

		public override string ToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("version=").Append(version);
			sb.Append(Environment.NewLine).Append("extension count=").Append(extensions.Count);
			return sb.ToString();
		}
	}
}
