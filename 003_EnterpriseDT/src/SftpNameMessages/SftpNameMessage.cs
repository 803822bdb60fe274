using System;
using System.Text;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Util;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpPacketBuilding;
using YiahlAXFwU1RDgXoQBZ;
using sqj1rnwn50jLkn2YJua;
using SftpAttributeTypes;

namespace SftpNameMessages
{
    /// <summary>
    /// An SSH_FXP_NAME message: a request id followed by a counted list of entries, each with a
    /// short name, a long name and attributes.
    /// </summary>
    internal class SftpNameMessage : SFTPMessage 
    {		
		/// <summary>
		/// Create an FXP_NAME message from a binary stream
		/// </summary>
		/// <param name="br">The reader from which to read the message data</param>
		/// <param name="length">The length of the remaining message</param>
		internal SftpNameMessage(SSHDataReader br, int length, Encoding encoding): base(FXP_NAME, length)
        {
			this.encoding = encoding;
			FUOT2cKyTQ(br.ReadInt32());
			int count = br.ReadInt32();
			// Each entry takes several bytes, so a count above the bytes still unread cannot be
			// valid. Rejecting it here also stops a huge or negative count from sizing the array.
			if (count < 0 || count > br.Available)
				throw new System.IO.InvalidDataException("Invalid file count in SSH_FXP_NAME: " + count);
			files = new SftpFileEntry[count];
			log.Debug("SSH_FXP_NAME: requestID={0}, {1} files", dN1TIaegDK(), count);
			// If the data runs out before count entries are read, the remaining array slots stay
			// null.
			for (int i = 0; i < count && br.Available > 0; i++)
			{
				string shortName = encoding.GetString(br.ReadString());
				log.Log(Debug.Level.ALL, "count={0},short={1}", i, shortName);
				string longName = encoding.GetString(br.ReadString());
				log.Log(Debug.Level.ALL, "count={0},long={1}", i, longName);
				// handleInfo is still null here because SetHandleInfo can only run after
				// construction. A later SetHandleInfo call does not reach entries built by this
				// constructor.
				files[i] = new SftpFileEntry(shortName, longName, new SftpFileAttributes(br), handleInfo);
			}
		}

        public SftpFileEntry[] FileEntries
        {
            get
            {
                return files;
            }
        }

        internal override string Name
        {
            get
            {
                return "SSH_FXP_NAME";
            }
        }

        internal SftpFileHandleInfo HandleInfo()
        {
            return handleInfo;
        }

        internal void SetHandleInfo(SftpFileHandleInfo handleInfo)
        {
            this.handleInfo = handleInfo;
        }

        /// <summary>
        /// Create an FXP_NAME command
        /// </summary>
        /// <param name="reqID">The request id</param>
		public SftpNameMessage(int reqID, SftpFileEntry[] files, Encoding encoding) : base(FXP_NAME)
        {			
            FUOT2cKyTQ(reqID);
            this.files = files;
            this.encoding = encoding;
        }

        /// <summary>
        /// Create an FXP_NAME message with a single name
        /// </summary>
        /// <param name="reqID"></param>
        /// <param name="path"></param>
        /// <param name="encoding"></param>
        public SftpNameMessage(int reqID, string path, Encoding encoding)
            : base( FXP_NAME)
		{			
			FUOT2cKyTQ(reqID);
			// A single entry whose path is passed as its only name, with empty attributes and no
			// handle info.
			files = new SftpFileEntry[1];
			files[0] = new SftpFileEntry(path, new SftpFileAttributes(), null);
            this.encoding = encoding;
		}

		
		/// <summary>
		/// Get the wire format message
		/// </summary>
		/// <returns>A byte array containing the wire format</returns>
		internal override byte[] ToBytes()
        {
			// The list is built first so that its length is known before the length field is
			// written.
			byte[] fileList = this.GenerateFileList();

            SftpPacketBuilder b = new SftpPacketBuilder();
            // 5 is the one-byte type plus the four-byte request id; the list bytes follow.
            b.wximyk23Px(5 + fileList.Length);
            b.xismha6pyd(FXP_NAME);
            b.wximyk23Px(dN1TIaegDK());
            b.XVrmBQRyl1(fileList);
            return b.i9emj1Rf9H();
		}

		
		/// <summary>
		/// Generate the file listing. This method doesn't include the requestID,
		/// messageType or length fields
		/// </summary>
		/// <returns>The file list</returns>
		private byte[] GenerateFileList()
        {			
			SftpPacketBuilder buf = new SftpPacketBuilder();
			// The count is taken from the array, so every slot must be non-null or this loop
			// throws.
			buf.wximyk23Px(files.Length);
			for (int i = 0; i < files.Length; i++) 
            {
                SftpFileEntry f = files[i];

                // The same encoding is used for decoding and encoding, so both peers must agree on
                // it for non-ASCII names.
                byte[] shortNameBytes = encoding.GetBytes(f.wBVMU0bQSr3());
				buf.XkkmlVheiE(shortNameBytes);

				byte[] longNameBytes = encoding.GetBytes(f.pCAMUxd2tsq());
                buf.XkkmlVheiE(longNameBytes);
				
                buf.XVrmBQRyl1(f.arsMUpfrQAD().soAMUvk4Ipu());
			}
            return buf.i9emj1Rf9H();
		}
		
        /// <summary>
        /// Return a string representation of this message
        /// </summary>
        /// <returns>A string representation of this message</returns>
		public override string ToString() 
        {
			StringBuilder sb = new StringBuilder(base.ToString());
			for (int i = 0; i < files.Length; i++) 
            {
				sb.Append(Environment.NewLine).Append(files[i].ToString());						
			}
			return sb.ToString();
		}

		// Private fields
		private SftpFileHandleInfo handleInfo;
		private SftpFileEntry[] files;
		private Encoding encoding;
    }
}
