/*
 * Represents an SFTP SSH_FXP_OPENDIR request that names a directory to open. It is either built
 * from a path for sending or parsed from an SSHDataReader, and the stored Encoding converts the
 * path between string and bytes.
 */
using System;

using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using XArgswtet2noi2X1NJV;

namespace SftpOpenDirMessages
{

	class OpenDirRequest : SFTPMessage
	{
		public OpenDirRequest(int reqid, string path, System.Text.Encoding m) : base(SSH_FXP_OPENDIR)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			SetRequestId(reqid);
			directoryPath = path;
			encoding = m;
		}

		/// <summary>
		/// Reads the request id and then the path, in the same order that Serialize writes them.
		/// </summary>
		internal OpenDirRequest(SSHDataReader r, int l, System.Text.Encoding m) : base(SSH_FXP_OPENDIR, l)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			SetRequestId(r.ReadInt32());
			encoding = m;			
			directoryPath = m.GetString(r.ReadString());			
		}
		
		internal override byte[] Serialize()
		{	
			SftpPacketWriting.PacketWriter writer = new SftpPacketWriting.PacketWriter();			
			byte[] bytes = encoding.GetBytes(directoryPath);
			// 9 covers the type byte, the request id and the four-byte length prefix of the path;
			// a 12-byte encoded path gives 21.
			writer.WriteInt32(9 + bytes.Length);
			writer.Write(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(bytes);
			return writer.ToByteArray();
			
		}
		
		internal override string Name
		{
			get 
			{
				return "SSH_FXP_OPENDIR";
			}
		}

		public override string ToString() 
		{
			System.Text.StringBuilder s = new System.Text.StringBuilder(base.ToString());
			s.Append(Environment.NewLine).Append("path=").Append(directoryPath);
			return(s.ToString());
		}

		internal string GetPath()
		{
			return directoryPath;
		}
		
		string directoryPath;
		System.Text.Encoding encoding;
	}
}
