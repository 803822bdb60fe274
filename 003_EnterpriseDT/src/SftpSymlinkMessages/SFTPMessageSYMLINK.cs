/*
 * Carries an SFTP request to create a symbolic link. It holds the link path, the target path and
 * the encoding that converts both between strings and bytes. On the wire the link path comes
 * before the target path, both when read and when serialized, while the public constructor takes
 * the target first. Passing the two paths in swapped order there would reverse the link without
 * any error.
 */
using System.Text;
using System;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using SftpPacketWriting;

namespace SftpSymlinkMessages
{
    internal class SFTPMessageSYMLINK : SFTPMessage 
    {
		string linkpath;
		string targetpath;
		System.Text.Encoding enc;

      internal override String Name 
      {
          get { return "SSH_FXP_SYMLINK"; }
      }
      
		internal string GetLinkPath() 
		{
			return linkpath;
		}

		internal string GetTargetPath() 
		{
			return targetpath;
		}

      /// <summary>
      /// The arguments arrive target first but are stored by name, so their order here does not
      /// decide the wire order.
      /// </summary>
      public SFTPMessageSYMLINK(int id, string targetpath, string linkpath, System.Text.Encoding e) : base(20) 
      {
          ReqID = id;
          this.linkpath = linkpath;
          this.targetpath = targetpath;
          this.enc = e;
      }

      internal SFTPMessageSYMLINK(SSHDataReader d, int len, System.Text.Encoding e) : base(20, len) 
      {
          ReqID = d.ReadInt32();
          enc = e;
          linkpath = e.GetString(d.ReadString());
          targetpath = e.GetString(d.ReadString());
      }
  
      internal override byte[] Serialize() 
      {
          PacketWriter o = new PacketWriter();
          byte[] linkpathb = enc.GetBytes(linkpath);
          byte[] targetpathb = enc.GetBytes(targetpath);

          // The prefix covers the type byte, the id, each path's four-byte length prefix and their
          // encoded bytes. Paths of 3 and 5 bytes give 21.
          o.WriteInt32(9 + linkpathb.Length + 4 + targetpathb.Length);
          o.Write(MessageType());
          o.WriteInt32(ReqID);
          o.WriteAsString(linkpathb);
          o.WriteAsString(targetpathb);
          return o.ToByteArray();
      }

      public override String ToString() 
      {
          StringBuilder buf = new StringBuilder(base.ToString());
          buf.Append(Environment.NewLine).Append("linkpath=").Append(linkpath);
          buf.Append(Environment.NewLine).Append("targetpath=").Append(targetpath);
          return buf.ToString();
      }
   }
}
