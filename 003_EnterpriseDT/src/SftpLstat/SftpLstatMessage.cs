using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using BFY4aMXS044iRUGRnH7;
namespace SftpLstat
{
	internal class SftpLstatMessage : SFTPMessage
	{
		private string remotePath;

		internal override string Name
		{
			get
			{
				return ("SSH_FXP_LSTAT");
			}
		}

		internal string Path()
		{
			return (remotePath);
		}

		/// <summary>
		/// Type 7; the path is stored as given and encoded as UTF-8 only when encoded.
		/// </summary>
		internal SftpLstatMessage(int requestId, string path)
			: base(7)
		{
			XkXaBSrU8bC(requestId);
			remotePath = path;
		}

		internal SftpLstatMessage(SSHDataReader reader, int msglen)
			: base(7, msglen)
		{
			XkXaBSrU8bC(reader.ReadInt32());
			remotePath = System.Text.Encoding.UTF8.GetString(reader.ReadString());
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			byte[] path = System.Text.Encoding.UTF8.GetBytes(remotePath);
			// 9 covers the type byte, 4-byte id and 4-byte string length. Example: a 10-byte UTF-8
			// path gives a length of 19.
			writer.aRlaS05ZEx2(9 + path.Length);
			writer.wy6aSEVgbA0(w7baBvJRrQq());
			writer.aRlaS05ZEx2(UmxaBbgAV9i());
			writer.WriteAsString(path);
			return (writer.PD6aSn9iyEh());
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("path=").Append(remotePath);
			return (sb.ToString());
		}
	}
}
