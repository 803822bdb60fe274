/*
 * Represents message type 18, which renames oldPath to newPath under a request id. It is built
 * from arguments or parsed from a reader, which must yield the old path before the new one.
 * ToBytes encodes both paths with the kept encoding and writes them as length-prefixed strings in
 * that same order, so parse and serialize agree.
 */
namespace RenameMessages;
using System;
using System.Text;

using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using PacketBuilders;

internal class RenameMessage : global::EnterpriseDT.Net.Ftp.Ssh.SFTPMessage
{
       private string oldPath;

       private string newPath;

       /// <summary>
       /// The same encoding is used for both paths, whether decoding or encoding.
       /// </summary>
       private global::System.Text.Encoding encoding;

       internal override string Name
       {
               get
               {
                       return "SSH_FXP_RENAME";
               }
       }

       internal string GetOldPath()
       {
               return oldPath;
       }

       internal string GetNewPath()
       {
               return newPath;
       }

       public RenameMessage(int requestId, string fromPath, string toPath, global::System.Text.Encoding pathEncoding)
               : base(18)
       {
               SetRequestId(requestId);
               oldPath = fromPath;
               newPath = toPath;
               encoding = pathEncoding;
       }

       internal RenameMessage(SSHDataReader reader, int length, global::System.Text.Encoding pathEncoding)
               : base(18, length)
       {
               SetRequestId(reader.ReadInt32());
               encoding = pathEncoding;
               // The order matters: the first string read is the old path, the second the new
               // path, matching the write order in ToBytes.
               oldPath = pathEncoding.GetString(reader.ReadString());
               newPath = pathEncoding.GetString(reader.ReadString());
       }

       internal override byte[] ToBytes()
       {
               PacketBuilder builder = new PacketBuilder();
               byte[] oldPathBytes = encoding.GetBytes(oldPath);
               byte[] newPathBytes = encoding.GetBytes(newPath);
               // 9 covers the type, the request id and the first prefix; the extra 4 is the second
               // path's prefix. Renaming "a" to "bb" in UTF-8 gives 9 + 1 + 4 + 2 = 16.
               builder.WriteInt32(9 + oldPathBytes.Length + 4 + newPathBytes.Length);
               builder.WriteByte(MessageType());
               builder.WriteInt32(GetRequestId());
               builder.WriteAsString(oldPathBytes);
               builder.WriteAsString(newPathBytes);
               return builder.GetBytes();
       }

       public override string ToString()
       {
               StringBuilder stringBuilder = new StringBuilder(base.ToString());
               stringBuilder.Append(global::System.Environment.NewLine).Append("oldpath=").Append(oldPath).Append(global::System.Environment.NewLine);
               stringBuilder.Append("newpath=").Append(newPath);
               return stringBuilder.ToString();
       }
}
