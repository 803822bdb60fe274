/*
 * SFTP SSH_FXP_REALPATH request carrying the path to resolve. It is built either from an id, a
 * path and an encoding, or by reading the id and then the path from an SSHDataReader. OriginalPath
 * returns the stored path, and BuildPayload serializes it with the stored encoding.
 */
using System;
using System.Text;

namespace Ssh.Sftp.PathRequests
{
    /// <summary>
    /// [Protocol] SSH_FXP_REALPATH
    /// </summary>
	internal class RealPathRequest : SftpMessageBase.ce
    {
		/// <summary>
		/// Message type 16, passed to the base constructor by both constructors.
		/// </summary>
		private const byte SSH_FXP_REALPATH = 16;

		public RealPathRequest( int id, string path, Encoding encoding ) : base( SSH_FXP_REALPATH )
        {
            kHEUXSeF5j( id );
            originalPath = path;
            pathEncoding = encoding;
        }

        internal RealPathRequest( EnterpriseDT.Net.Ssh.Tallelio.SSHC.SSHDataReader reader, int length, Encoding encoding )
            : base( SSH_FXP_REALPATH, length )
        {
            kHEUXSeF5j( reader.ReadInt32() );
            pathEncoding = encoding;
            originalPath = encoding.GetString( reader.ReadString() );
        }

        internal override string Name
        {
            get{ return "SSH_FXP_REALPATH"; }
        }

		internal string OriginalPath()
		{
			return originalPath;
		}

		internal override byte[] BuildPayload()
		{
			SshPayloadWriting.SshPayloadWriter ms = new SshPayloadWriting.SshPayloadWriter();
			// The byte length, not the character count, sets the 9 + length value, so a path of
			// one character taking 3 bytes in UTF-8 gives 12.
			byte[] original = pathEncoding.GetBytes( originalPath );
			ms.Y9sO4CwiFM( 9 + original.Length );
			ms.WriteByte( WfhUCiitpu() );
			ms.Y9sO4CwiFM( hx() );
			ms.HuxO3vc1tj( original );
			return ms.RWEOU5X0aV();
		}

		public override string ToString()
        {
            StringBuilder text = new StringBuilder( base.ToString() );
            text.Append( Environment.NewLine ).Append( "originalPath=" ).Append( originalPath );
            return text.ToString();
        }

		/// <summary>
		/// Set by both constructors; BuildPayload passes it to Encoding.GetBytes, which throws on
		/// null, so a request built with a null path cannot produce a payload.
		/// </summary>
		string originalPath = null;
        Encoding pathEncoding;
    }
}
