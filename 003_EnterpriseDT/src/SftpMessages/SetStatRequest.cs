/*
 * Holds an SFTP SSH_FXP_SETSTAT request, which carries a path and the attributes to set on it. One
 * constructor takes these values from the caller, and the other reads the request id, path and
 * attributes from a reader in that order. BuildPayload writes them out again, encoding the path
 * with the stored encoding.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ssh;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using dUlOOAa4MBZYYhVQ7dA;
using EnterpriseDT.Util.Debug;
using aLT1U75FnteiGEcdGOJ;

namespace SftpMessages
{
	internal class SetStatRequest : SFTPMessage
	{
		internal override string Name
		{
			get
			{
				return "SSH_FXP_SETSTAT";
			}
		}

		private string path;

		private SftpFileAttributes attributes;

		private Encoding encoding;

		internal string Path()
		{
			return path;
		}

		internal SftpFileAttributes Attributes()
		{
			return attributes;
		}

		public SetStatRequest(int requestId, string path, SftpFileAttributes attributes, Encoding encoding)
		 : base(SSH_FXP_SETSTAT)
		{
			AxNmilLkwp(requestId);
			this.path = path;
			this.attributes = attributes;
			this.encoding = encoding;
		}

		internal SetStatRequest(SSHDataReader reader, int length, Encoding encoding)
		 : base(SSH_FXP_SETSTAT, length)
		{
			AxNmilLkwp(reader.ReadInt32());
			this.encoding = encoding;
			// The path bytes are decoded with the supplied encoding, so names outside ASCII need
			// the same encoding on both sides.
			path = encoding.GetString(reader.ReadString());
			attributes = new SftpFileAttributes(reader);
		}

		internal override byte[] BuildPayload()
		{
			SftpPacketWriter writer = new SftpPacketWriter();
			byte[] pathBytes = encoding.GetBytes(path);
			byte[] attributeBytes = attributes.LEVyWiEBGAd();
			// In the SFTP packet layout the 9 counts the one-byte type, the four-byte request id
			// and the path's four-byte length prefix; for example, a 5-byte path with 8 attribute
			// bytes gives 22.
			writer.DcyyeOAlSyn(9 + pathBytes.Length + attributeBytes.Length);
			writer.VG2yeql6Ah1(MessageType());
			writer.DcyyeOAlSyn(OZumoNK9LI());
			writer.ckyyeIamAjf(pathBytes);
			writer.mTSyebLyTXj(attributeBytes);
			return writer.L3GyeghbTME();
		}

		public override string ToString()
		{
			StringBuilder stringBuilder = new StringBuilder(base.ToString());
			stringBuilder.Append(Environment.NewLine).Append("path=").Append(path);
			stringBuilder.Append(Environment.NewLine).Append("attributes=").Append(attributes.ToString());
			return stringBuilder.ToString();
		}
	}
}
