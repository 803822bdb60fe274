/*
 * SFTP SSH_FXP_STAT request holding one path. One constructor builds it from an id, a path and an
 * encoding for sending. The other reads the id and path from an SSHDataReader. BuildPayload writes
 * the message bytes back out, with the path encoded by the stored encoding.
 */
using System;
using System.Text;

namespace Ssh.Sftp.FileRequests
{
	/// <summary>
	/// [Protocol] SSH_FXP_STAT
	/// </summary>
	internal class StatRequest : SftpMessageBase.ce
	{
		private const byte SSH_FXP_STAT = 17;

		internal string GetPath() 
		{
			return filePath;
		}

		internal override string Name
		{        
			get{ return "SSH_FXP_STAT"; }
		}

		internal StatRequest( int id, string path, Encoding encoding ) : base( SSH_FXP_STAT )
		{
			kHEUXSeF5j( id );
			filePath = path;
			pathEncoding = encoding;
		}

		internal StatRequest( EnterpriseDT.Net.Ssh.Tallelio.SSHC.SSHDataReader reader, int length, Encoding encoding )
			: base( SSH_FXP_STAT, length )
		{
			kHEUXSeF5j( reader.ReadInt32() );
			pathEncoding = encoding;
			// The id is read before the path string, and the string is decoded with the supplied
			// encoding, which is also kept for BuildPayload.
			filePath = encoding.GetString( reader.ReadString() );
		}

		internal override byte[] BuildPayload()
		{
			SshPayloadWriting.SshPayloadWriter ms = new SshPayloadWriting.SshPayloadWriter();
			byte[] path = pathEncoding.GetBytes( filePath );
			// The value given is 9 plus the encoded path's byte count; a 2-byte path gives 11.
			ms.Y9sO4CwiFM( 9 + path.Length );
			ms.WriteByte( WfhUCiitpu() );
			ms.Y9sO4CwiFM( hx() );
			ms.HuxO3vc1tj( path );
			return ms.RWEOU5X0aV();
		}

		public override string ToString()
		{
			StringBuilder text = new StringBuilder( base.ToString() );
			text.Append( Environment.NewLine ).Append( "path=" ).Append( filePath );
			return text.ToString();
		}

		string filePath = null;
		Encoding pathEncoding;
	}
}
