/*
 * Builds an SFTP READLINK request that carries a request id and a path, and serializes it as a
 * length-prefixed packet.
 */
using SftpRequestWriting;
using SftpRequests;
using SftpProtocol;

using System.Text;

namespace SftpLinkRequests
{
	internal class ReadLinkRequest : SftpRequest
	{
        private string linkPath;

		public ReadLinkRequest(int requestId,string path) : base(SftpConstants.MsgReadLink)
		{
			this.tWfK3cCYb(requestId);
            this.linkPath = path;
		}

		internal override string Name
		{
			get
			{
				return "SSH_FXP_READLINK";
			}
		}

		internal override byte[] Serialize()
		{
			SftpPacketWriter b = new SftpPacketWriter();
            byte[] path = Encoding.UTF8.GetBytes(this.linkPath);
            // The length counts 9 plus the path's UTF-8 byte count, not its characters; for
            // example, a 3-character path with one two-byte character gives 13.
            b.WriteInt32(9 + path.Length);
			b.WriteByte(this.Sd0kkZPEW());
			b.WriteInt32(this.Y4qDVUU2J());
            b.B2p5YfjjO(path);
			return b.nw();
		}
		
		public override string ToString()
		{
            StringBuilder s = new StringBuilder(base.ToString());
            s.Append(System.Environment.NewLine).Append("path=").Append(this.linkPath);
			return s.ToString();
		}
	}
}
