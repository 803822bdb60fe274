/*
 * Represents message type 20, which creates a link at linkPath pointing to targetPath under a
 * request id. It is built from arguments or parsed from a reader, and the path encoding is kept
 * for serializing. Both the reader and ToBytes handle the link path first and the target path
 * second. The constructor's arguments come in the opposite order, target before link.
 */
namespace SymlinkMessages;
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using PacketBuilders;
internal class SymlinkMessage : global::EnterpriseDT.Net.Ftp.Ssh.SFTPMessage
{
       private string linkPath;

       private string targetPath;

       private global::System.Text.Encoding encoding;

       internal override string Name
       {
               get
               {
                       return "SSH_FXP_SYMLINK";
               }
       }

       internal string GetLinkPath()
       {
               return linkPath;
       }

       internal string GetTargetPath()
       {
               return targetPath;
       }

       /// <summary>
       /// The parameters come as (target, link), yet they are stored and written link first.
       /// Callers must pass them in this declared order.
       /// </summary>
       public SymlinkMessage(int requestId, string target, string link, global::System.Text.Encoding pathEncoding)
               : base(20)
       {
               SetRequestId(requestId);
               linkPath = link;
               targetPath = target;
               encoding = pathEncoding;
       }

       internal SymlinkMessage(SSHDataReader reader, int length, global::System.Text.Encoding pathEncoding)
               : base(20, length)
       {
               SetRequestId(reader.ReadInt32());
               encoding = pathEncoding;
               // The first string is the link path and the second the target path, the same order
               // ToBytes writes them.
               linkPath = pathEncoding.GetString(reader.ReadString());
               targetPath = pathEncoding.GetString(reader.ReadString());
       }

       internal override byte[] ToBytes()
       {
               PacketBuilder builder = new PacketBuilder();
               byte[] linkPathBytes = encoding.GetBytes(linkPath);
               byte[] targetPathBytes = encoding.GetBytes(targetPath);
               // 9 covers the type, the request id and the first prefix; 4 is the second prefix.
               // For link "l" and target "tt" in UTF-8 the result is 9 + 1 + 4 + 2 = 16.
               builder.WriteInt32(9 + linkPathBytes.Length + 4 + targetPathBytes.Length);
               builder.WriteByte(MessageType());
               builder.WriteInt32(GetRequestId());
               builder.WriteAsString(linkPathBytes);
               builder.WriteAsString(targetPathBytes);
               return builder.GetBytes();
       }

       public override string ToString()
       {
               StringBuilder stringBuilder = new StringBuilder(base.ToString());
               stringBuilder.Append(global::System.Environment.NewLine).Append("linkpath=").Append(linkPath).Append(global::System.Environment.NewLine);
               stringBuilder.Append("targetpath=").Append(targetPath);
               return stringBuilder.ToString();
       }
}
