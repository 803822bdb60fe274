/*
 * Represents message type 11, which asks to open a directory by path. It is built from a request
 * id, path and encoding, or parsed from a reader. The encoding is kept so ToBytes writes the path
 * with the same encoding that was used to decode it. The packet holds a length, type byte, request
 * id and the length-prefixed path bytes.
 */
namespace OpenDirMessages;
using System;
using System.Text;

using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using PacketBuilders;

internal class OpenDirMessage : global::EnterpriseDT.Net.Ftp.Ssh.SFTPMessage
{
       private string path;

       /// <summary>
       /// The encoding turns the path into bytes in ToBytes. It must match what the peer expects,
       /// or non-ASCII names will arrive garbled.
       /// </summary>
       private global::System.Text.Encoding encoding;

       internal override string Name
       {
               get
               {
                       return "SSH_FXP_OPENDIR";
               }
       }

       internal string GetPath()
       {
               return path;
       }

       public OpenDirMessage(int requestId, string dirPath, global::System.Text.Encoding pathEncoding)
               : base(11)
       {
               SetRequestId(requestId);
               path = dirPath;
               encoding = pathEncoding;
       }

       internal OpenDirMessage(SSHDataReader reader, int length, global::System.Text.Encoding pathEncoding)
               : base(11, length)
       {
               SetRequestId(reader.ReadInt32());
               encoding = pathEncoding;
               // The path comes in as raw bytes and is decoded with the given encoding; the reader
               // must sit just after the request id.
               path = pathEncoding.GetString(reader.ReadString());
       }

       internal override byte[] ToBytes()
       {
               PacketBuilder builder = new PacketBuilder();
               byte[] pathBytes = encoding.GetBytes(path);
               // 9 is the type byte, the request id and the path's 4-byte length prefix. For
               // "/tmp" in UTF-8 that gives 9 + 4 = 13. The byte count, not the character count,
               // is used, so multibyte characters are measured correctly.
               builder.WriteInt32(9 + pathBytes.Length);
               builder.WriteByte(MessageType());
               builder.WriteInt32(GetRequestId());
               builder.WriteAsString(pathBytes);
               return builder.GetBytes();
       }

       public override string ToString()
       {
               StringBuilder stringBuilder = new StringBuilder(base.ToString());
               stringBuilder.Append(global::System.Environment.NewLine).Append("path=").Append(path);
               return stringBuilder.ToString();
       }
}
