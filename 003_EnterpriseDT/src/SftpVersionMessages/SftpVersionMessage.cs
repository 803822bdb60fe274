/*
 * Represents the SFTP version message, type code 2: one constructor holds a version to send, the
 * other parses a received version plus name-value extensions, BuildPayload serializes it, and
 * ToString summarizes it.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using System;
using System.Text;
using System.Collections.Specialized;

namespace SftpVersionMessages
{
    class SftpVersionMessage : SFTPMessage

    {
        private const byte SSH_FXP_VERSION = 2;

        override internal string Name
        {
            get { return "SSH_FXP_VERSION"; }
        }

        private int version;
        internal int Version
        {
            get { return version; }
        }


        /// <summary>
        /// Filled only by the parsing constructor; StringDictionary keys are case-insensitive and
        /// Add throws on a repeated name.
        /// </summary>
        private StringDictionary extensions = new StringDictionary();
        internal StringDictionary GetExtensions()
        {
            return extensions;
        }

        public SftpVersionMessage(int version) : base(SSH_FXP_VERSION)
        {
            this.version = version;
        }

        internal SftpVersionMessage(SSHDataReader reader, int length): base(SSH_FXP_VERSION, length)
        {
            version = reader.ReadInt32();

            // After the version, bytes are read as ASCII string pairs, name then value, until the
            // reader is empty.
            while(reader.Available>0)
            {
                String name = Encoding.ASCII.GetString(reader.ReadString());
                String val = Encoding.ASCII.GetString(reader.ReadString());
                extensions.Add(name, val);
                log.Debug("Read version extension [" + name + "," + val + "]");
            }
        }

        internal override byte[] BuildPayload()
        {
            SftpPacketFactory.PayloadWriter writer = new SftpPacketFactory.PayloadWriter(); 

            // Only the fixed 5, the type byte and the version are written; extensions are not.
            writer.gbUTiCy67K(5);
            writer.WriteByte(SSH_FXP_VERSION);
            writer.gbUTiCy67K(version);

            return writer.LIWTIGMVBM();
        }

      
        public override String ToString()
        {
            StringBuilder buf = new StringBuilder(base.ToString());
            buf.Append(Environment.NewLine).Append("version="+version);
            // Shows only how many extensions there are, not their pairs.
            buf.Append(Environment.NewLine).Append("extension count="+extensions.Count);
            return buf.ToString();
        }
    }
}
