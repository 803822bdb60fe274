/*
 * Builds the SFTP open-directory request: the constructor records the request id and the path, and
 * Encode serializes the message type, the id and the UTF-8 path into a length-prefixed byte array.
 */
using System;
using System.Text;
using ax;
using System.Security.Cryptography;
using k24Iv25VTQokEE0L103;
using SftpPacketCore;

namespace Sftp
{
	internal class OpenDirPacket : SftpPacket
	{
		private readonly string path;

		/// <summary>
		/// 11 is the SSH_FXP_OPENDIR message type number that Name reports.
		/// </summary>
		public OpenDirPacket( int requestId, string path )
			: base( 11 )
		{
			ags( requestId );
			this.path = path;
		}

		internal override string Name { get { return "SSH_FXP_OPENDIR"; } }

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			// The length is taken in UTF-8 bytes, not characters, so multi-byte paths are counted
			// correctly.
			byte[] pathBytes = Encoding.UTF8.GetBytes( path );
			// The body length is 1 type byte, a 4-byte id and a 4-byte string length, plus the
			// path. For the path "/tmp" that is 9 + 4 = 13.
			writer.o40WMBPDs( 9 + pathBytes.Length );
			writer.k1HoBbv0y( MessageType() );
			writer.o40WMBPDs( UQuUYSHsV() );
			writer.GMkky4XsF( pathBytes );
			return writer.ix();
		}

		public override string ToString()
		{
			StringBuilder builder = new StringBuilder( base.ToString() );
			builder.Append( Environment.NewLine ).Append( "path=" ).Append( path );
			return builder.ToString();
		}
	}
}
