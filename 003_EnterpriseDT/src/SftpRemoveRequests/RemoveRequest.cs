/*
 * SFTP REMOVE request holding a request id and a file name. It can be built from values for
 * sending or parsed from a packet reader, and it serializes to the same layout as ReadLinkRequest.
 */
using SftpRequestWriting;
using SftpRequests;
using SftpPacketReading;
using SftpProtocol;

using System.Text;

namespace SftpRemoveRequests
{
	internal class RemoveRequest : SftpRequest
	{
        private string fileName;

		public RemoveRequest(int requestId,string filename) : base(SftpConstants.MsgRemove)
		{
			this.tWfK3cCYb(requestId);
            this.fileName = filename;
		}

        /// <summary>
        /// The read order must match Serialize: the request id from acj first, then the name's
        /// bytes from CnuJEdCHl decoded as UTF-8.
        /// </summary>
        internal RemoveRequest(IPacketReader reader, int length)
            : base(SftpConstants.MsgRemove, length)
        {
            this.tWfK3cCYb(reader.acj());
            this.fileName = Encoding.UTF8.GetString(reader.CnuJEdCHl());
        }

        internal override string Name
        {
			get
			{
				return "SSH_FXP_REMOVE";
			}
		}

        internal string GetTargetName()
        {
            return this.fileName;
        }

		internal override byte[] Serialize()
		{
			SftpPacketWriter b = new SftpPacketWriter();
            byte[] filename = Encoding.UTF8.GetBytes(this.fileName);
            // The length counts the UTF-8 bytes of the name, which can exceed its character count.
            b.WriteInt32(9 + filename.Length);
			b.WriteByte(this.Sd0kkZPEW());
			b.WriteInt32(this.Y4qDVUU2J());
            b.B2p5YfjjO(filename);
			return b.nw();
		}
		
		public override string ToString()
		{
            StringBuilder sb = new StringBuilder(base.ToString());
            sb.Append(System.Environment.NewLine).Append("filename=").Append(this.fileName);
			return sb.ToString();
		}
	}
}
