/*
 * Holds one SFTP realpath request, built either from a request id and a path for sending or by
 * reading the id and UTF-8 path from an incoming packet. BuildPayload serialises the type byte,
 * the id and the path behind a length prefix.
 */
namespace SftpRealPathRequests {
    using System;
    using KyjRgKRhUXWCIOQuvRd;
    using UYyOU5q7uCaFPxVL8RT;
    using RZsL4EZwUcV0HhJZYUv;

    /// <summary>
    /// Implements the FXP_REALPATH message.
    /// </summary>
    class RealPathRequest : SftpRequestBase {
        private const byte SSH_FXP_REALPATH = 16;

        private string path;

        public RealPathRequest(int requestId, string path) : 
                base(SSH_FXP_REALPATH) {
            
            SetRequestId(requestId);
            this.path = path;
        }

        /// <summary>
        /// Reads the request id before the path, the same order in which BuildPayload writes them.
        /// </summary>
        internal RealPathRequest(SshPacketReader reader, int length) : base(SSH_FXP_REALPATH, length) {
            SetRequestId(reader.ReadInt32());
            path = System.Text.Encoding.UTF8.GetString(reader.ReadByteString());
        }

        internal override byte[] BuildPayload() {
            SshPacketWriter packet = new SshPacketWriter();

            // The 9 counts the type byte, the four-byte id and the four-byte length prefix of the
            // path string, so a five-byte path such as /home gives a length of 14.
            byte[] pathEncoded = System.Text.Encoding.UTF8.GetBytes(path);
            
            // length = int32(type + request-id + path)
            packet.WriteInt32(9 + pathEncoded.Length);
            packet.WriteByte((byte)GetPacketType());
            packet.WriteInt32(GetRequestId());
            packet.WriteString(pathEncoded);

            return packet.ToByteArray();
        }

        internal override string Name {
            get {return "SSH_FXP_REALPATH";}
        }

        internal string Path {
            get {return path;}
        }

        /// <summary>
        /// Summarises the class as a string
        /// </summary>
        /// <returns>a string</returns>
        public override String ToString() {
            System.Text.StringBuilder str = new System.Text.StringBuilder(base.ToString());
            str.Append(Environment.NewLine).Append("originalPath=").Append(path);
            return str.ToString();
        }
    }
}
