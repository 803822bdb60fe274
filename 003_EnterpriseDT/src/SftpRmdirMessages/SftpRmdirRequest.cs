/*
 * Carries an SFTP request to remove a directory by path, along with the text encoding that turns
 * the path into bytes. The reading constructor decodes the path with the same encoding that
 * Serialize later uses to encode it, so both directions agree only if callers pass the same
 * encoding.
 */
using System.Text;
using System;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using SftpPacketWriting;
namespace SftpRmdirMessages
{
	internal class SftpRmdirRequest : SFTPMessage 
	{
		string _path;
		System.Text.Encoding enc;

      internal override String Name 
      {
          get { return "SSH_FXP_RMDIR"; }
      }

		internal string GetPath() 
		{
			return _path;
		}

      public SftpRmdirRequest(int id, string path, System.Text.Encoding e) : base(15)
      {
          ReqID = id;
          _path = path;
          enc = e;
      }

      internal SftpRmdirRequest(SSHDataReader d, int len, System.Text.Encoding e) : base(15, len)
      {
          ReqID = d.ReadInt32();
          enc = e;
          _path = e.GetString(d.ReadString());
      }

      internal override byte[] Serialize()
      {
          PacketWriter o = new PacketWriter();
          // The length must use the encoded byte count, not the string length. Under UTF-8, "é" is
          // two bytes, giving 11.
          byte[] pathb = enc.GetBytes(_path);
          o.WriteInt32(9 + pathb.Length);
          o.Write(MessageType());
          o.WriteInt32(ReqID);
          o.WriteAsString(pathb);
          return o.ToByteArray();
      }
    
      public override String ToString() 
      {
          StringBuilder buf = new StringBuilder(base.ToString());
          buf.Append(Environment.NewLine).Append("path=").Append(_path);
          return buf.ToString();
      }
    }
}
