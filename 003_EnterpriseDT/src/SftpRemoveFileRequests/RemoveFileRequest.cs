/*
 * Holds one SFTP remove request naming a single file, created from a request id and a filename for
 * sending or parsed from a received packet. BuildPayload writes a length prefix, the type byte,
 * the id and the UTF-8 filename, with the id and filename in the order the reading constructor
 * reads them.
 */
namespace SftpRemoveFileRequests {
    using System;
    using System.Text;
    using KyjRgKRhUXWCIOQuvRd;
    using UYyOU5q7uCaFPxVL8RT;
    using RZsL4EZwUcV0HhJZYUv;

    /// <summary>
    /// Implements the FXP_REMOVE message.
    /// </summary>
    class RemoveFileRequest : SftpRequestBase {
        private const byte SSH_FXP_REMOVE = 13;

        private string filename;

        public RemoveFileRequest(
            int requestId, 
            string filename) : 
                base(SSH_FXP_REMOVE) {
            
            SetRequestId(requestId);
            this.filename = filename;
        }

        internal RemoveFileRequest(
                SshPacketReader reader,
                int length) : 
                    base(SSH_FXP_REMOVE, length) {
            // The id must be consumed before the filename, since both come off the reader in
            // sequence.
            SetRequestId(reader.ReadInt32());
            filename = System.Text.Encoding.UTF8.GetString(reader.ReadByteString());
        }

        internal override byte[] BuildPayload() {
            SshPacketWriter packet = new SshPacketWriter();

            // Length is counted in encoded bytes, not characters: the 9 covers the type byte, the
            // four-byte id and the string's four-byte length prefix, so a name like a.txt yields
            // 14.
            byte[] filenameEncoded = System.Text.Encoding.UTF8.GetBytes(filename);
            
            // length = int32(type + request-id + filename)
            packet.WriteInt32(9 + filenameEncoded.Length);
            packet.WriteByte((byte)GetPacketType());
            packet.WriteInt32(GetRequestId());
            packet.WriteString(filenameEncoded);

            return packet.ToByteArray();
        }

        internal override string Name {
            get {return "SSH_FXP_REMOVE";}
        }

        internal string Filename {
            get {return filename;}
        }

        /// <summary>
        /// Summarises the class as a string
        /// </summary>
        /// <returns>a string</returns>
        public override String ToString() {
            StringBuilder str = new StringBuilder(base.ToString());
            str.Append(Environment.NewLine).Append("filename=").Append(filename);

            return str.ToString();
        }
    }
}
