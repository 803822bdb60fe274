/*
 * Represents the SFTP open-directory request, which carries a request id and a directory path. One
 * constructor builds an outgoing message from values, and the other rebuilds it from a reader
 * using the same field order. BuildPayload serialises the packet length, the type byte, the
 * request id and the path bytes in the given text encoding.
 */
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpPayloadWriting;

namespace SftpMessages
{
    /// <summary>
    /// For internal use.
    /// <para>
    /// A message of SSH File Transfer Protocol.
    /// </para>
    /// </summary>
    /// <exclude/>
    internal class SftpOpenDirMessage:SFTPMessage
    {
        private String dirPath;
        private System.Text.Encoding textEncoding;
    
        internal override String Name
        {
            get
            {
                return "SSH_FXP_OPENDIR";
            }
        }

        internal String GetPath() { return dirPath; }

        /// <summary>
        /// 11 is the SSH_FXP_OPENDIR packet type number in the SFTP protocol; both constructors
        /// pass it to the base.
        /// </summary>
        public SftpOpenDirMessage(int requestId, String path, System.Text.Encoding encoding) 
            : base(11)
        {
            VCud8NFJHM(requestId);
            dirPath=path;
            textEncoding=encoding;
        }

        internal SftpOpenDirMessage(SSHDataReader reader, int len, System.Text.Encoding encoding)
            : base(11, len)
        {
            // The fields are read in wire order, request id before path, and the path bytes are
            // decoded with the supplied encoding, which must match the sender's.
            VCud8NFJHM(reader.ReadInt32());
            textEncoding=encoding;
            dirPath=encoding.GetString(reader.ReadString());
        }

        internal override byte[] BuildPayload()
        {
            PacketWriter writer = new PacketWriter();
            byte[] arr=textEncoding.GetBytes(dirPath);
            // The 9 counts the type byte, the 4-byte request id and the 4-byte length prefix SFTP
            // puts before a string; for a 4-byte path the value written is 13.
            writer.WriteInt32(9+arr.Length) /*length*/;
            writer.WriteByte(MessageType());
            writer.WriteInt32(JFqdYyPsjY());
            writer.FYlAKhr5gn(arr);
            return writer.ToByteArray();
        }

        public override String ToString()
        {
            System.Text.StringBuilder builder=new System.Text.StringBuilder(base.ToString());
            builder.Append(Environment.NewLine).Append("path=").Append(dirPath);
            return builder.ToString();
        }
    }
}
