using EnterpriseDT.Net.Ftp.Ssh;
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpPacketBuilding;
using SftpAttributeTypes;

namespace SftpOpenMessages
{
    /// <summary>
    /// An SSH_FXP_OPEN request: request id, path, open-mode bit flags and initial attributes.
    /// </summary>
    class SftpOpenMessage : SFTPMessage
    {

        // Open mode flags
        /// <summary>
        /// Open mode - read
        /// </summary>
        internal const int FlagRead		=1;
        /// <summary>
        /// Open mode - write
        /// </summary>
        internal const int FlagWrite		=2; 
        /// <summary>
        /// Open mode - append
        /// </summary>
        internal const int FlagAppend		=4;
        /// <summary>
        /// Open mode - create. Create the file if it does not already exist
        /// </summary>
        internal const int FlagCreate		=8;
        /// <summary>
        /// Open mode - truncate. Truncate the file if it does exist. Must be
        /// used with OPEN_CREATE
        /// </summary>
        internal const int FlagTruncate		=16;
        /// <summary>
        /// Open mode - exclusive. Fail if the file alreday exists
        /// </summary>
        internal const int FlagExclusive		=32; 

        /// <summary>
        /// Create an FXP_OPEN message from a binary stream
        /// </summary>
        /// <param name="br">The reader from which to read the message data</param>
        /// <param name="length">The length of the remaining message</param>
        public SftpOpenMessage(SSHDataReader br, int length, Encoding encoding) : base(FXP_OPEN, length) 
        {
			FUOT2cKyTQ(br.ReadInt32());
			this.encoding = encoding;
			absolutePath = encoding.GetString(br.ReadString());
			openMode = br.ReadInt32();
			// Attributes are read last because they fill the end of the message after the mode.
			attributes = new SftpFileAttributes(br);
		}

        internal override string Name
        {
            get
            {
                return "SSH_FXP_OPEN";
            }
        }

        internal string AbsolutePath
        {
            get
            {
                return absolutePath;
            }
        }

        internal int OpenMode
        {
            get
            {
                return openMode;
            }
        }

        internal SftpFileAttributes GetAttributes()
        {
            return attributes;
        }

        /// <summary>
        /// Create an FXP_OPEN command
        /// </summary>
        /// <param name="reqID">The request id</param>
        /// <param name="absolutePath">The path of the file</param>
        /// <param name="openMode">The open mode flags</param>
		public SftpOpenMessage(int reqID, string absolutePath, int openMode, SftpFileAttributes attrs, Encoding encoding) : base(FXP_OPEN)
        {			
			FUOT2cKyTQ(reqID);
			this.absolutePath = absolutePath;
			this.openMode = openMode;
			attributes = attrs;
            this.encoding = encoding;
		}

        /// <summary>
        /// Get the wire format message
        /// </summary>
        /// <returns>A byte array containing the wire format</returns>
        internal override byte[] ToBytes() 
        {			
			// The path is encoded once so that the same byte count is used in the length and in
			// the body.
			byte[] tempBytes = encoding.GetBytes(absolutePath);
			byte[] b = new byte[0];
			// Null attributes are sent as no bytes rather than causing an error.
			if (attributes != null) b = attributes.soAMUvk4Ipu();

            SftpPacketBuilder buf = new SftpPacketBuilder();
            // The length is 9 (type byte, four-byte request id, four-byte path length), plus the
            // path bytes, plus 4 for the mode, plus the attribute bytes. For example, a 10-byte
            // path with 4 attribute bytes gives 27.
            buf.wximyk23Px(9 + tempBytes.Length + 4 + b.Length);
            buf.xismha6pyd(qYNT7RSc2p());
            buf.wximyk23Px(dN1TIaegDK());
            buf.XkkmlVheiE(tempBytes);
            buf.wximyk23Px(openMode);
            buf.XVrmBQRyl1(b);
            return buf.i9emj1Rf9H();
		}

        /// <summary>
        /// Return a string representation of this message
        /// </summary>
        /// <returns>A string representation of this message</returns>
		public override string ToString() 
        {
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("absolutePath=").Append(absolutePath);
			sb.Append(Environment.NewLine).Append("flags=").Append(openMode);
			// A null attributes value appends nothing after "attributes=".
			sb.Append(Environment.NewLine).Append("attributes=").Append(attributes);
			return sb.ToString();
		}
		
        // Private fields
		private string absolutePath;
		private int openMode;
		private SftpFileAttributes attributes;
		private Encoding encoding;
		// End fields
    }
}
