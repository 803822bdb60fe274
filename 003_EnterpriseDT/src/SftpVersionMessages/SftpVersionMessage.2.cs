using EnterpriseDT.Net.Ftp.Ssh;
using System;
using System.Collections.Specialized;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpPacketBuilding;

namespace SftpVersionMessages
{
    /// <summary>
    /// An SSH_FXP_VERSION message
    /// </summary>
    class SftpVersionMessage : SFTPMessage 
    {						
        /// <summary>
        /// Create an FXP_VERSION message from a binary stream
        /// </summary>
        /// <param name="br">The reader from which to read the message data</param>
        /// <param name="length">The length of the remaining message</param>
        internal SftpVersionMessage(SSHDataReader br, int length) : base(FXP_VERSION, length) 
        {			
			// StringDictionary stores keys in lower case, so extension names are looked up without
			// regard to case.
			extensions = new StringDictionary();

			// version
			version = br.ReadInt32();

            // extensions
            while (br.Available>0)
            {
                // Extensions are name/value string pairs that fill the rest of the message, so
                // reading stops only when the reader has no bytes left.
                string n = Encoding.ASCII.GetString(br.ReadString());
                string v = Encoding.ASCII.GetString(br.ReadString());
                // A repeated extension name makes Add throw, so a reply that lists the same name
                // twice fails the whole parse.
                extensions.Add(n,v);
                log.Debug("Read version extension [" + n + "," + v + "]");
            }
		}

        /// <summary>
        /// The version number
        /// </summary>
		internal int Version 
        {
			get 
            {
                return version;
            }
		}

        /// <summary>
        /// Extensions for this version
        /// </summary>
        internal StringDictionary GetExtensions()
        {
            return extensions;
        }

        /// <summary>
        /// Create an FXP_VERSION command 
        /// </summary>
        /// <param name="version">The version</param>
		public SftpVersionMessage(int version) : base(FXP_VERSION) 
        {			
			extensions = new StringDictionary();

            // version
			this.version = version;
        }

		/// <summary>
		/// Get the wire format message
		/// </summary>
		/// <returns>A byte array containing the wire format</returns>
		internal override byte[] ToBytes() 
        {			

            SftpPacketBuilder b = new SftpPacketBuilder();
            // The length 5 covers the one-byte type plus the four-byte version; no extension pairs
            // are counted or written.
            b.wximyk23Px(5);
            b.xismha6pyd(FXP_VERSION);
            b.wximyk23Px(version);
            return b.i9emj1Rf9H();
		}	
		
        /// <summary>
        /// Return a string representation of this message
        /// </summary>
        /// <returns>A string representation of this message</returns>
		public override string ToString() 
        {
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("version=").Append(version);
            // Only the number of extensions is shown, not their names or values.
            sb.Append(Environment.NewLine).Append("extension count=").Append(extensions.Count);
			return sb.ToString();
		}

        // Private fields
		private int version;
        private StringDictionary extensions;
        internal override string Name
        {
            get
            {
                return "SSH_FXP_VERSION";
            }
        }
    }
}
