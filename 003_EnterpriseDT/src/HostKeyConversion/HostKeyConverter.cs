/*
 * Turns host key text of the form "type base64 [more]" into the decoded key blob. Only texts
 * starting with ssh-dss or ssh-rsa count as supported, and ConvertFromBytes reads the blob as
 * ASCII before passing it to ParseHostKeyString.
 */
using System;
using System.Text;
using EnterpriseDT.Net.Ftp.Ssh;

namespace HostKeyConversion
{
	internal class HostKeyConverter : KeyBlobConverters.IHostKeyConverter
	{
		public bool IsSupportedKeyType( byte[] blob )
		{
			string str = Encoding.ASCII.GetString( blob );
			if( str.StartsWith( "ssh-dss" ) || str.StartsWith( "ssh-rsa" ) )
				return true;
			return false;
		}

		public byte[] ConvertFromBytes( byte[] blob )
		{
			string str = Encoding.ASCII.GetString( blob );
			return ParseHostKeyString( str );
		}

		public byte[] ParseHostKeyString( string text )
		{
			// Only the first two space-separated fields count; "ssh-rsa AAAAB3 comment" gives type
			// ssh-rsa and body AAAAB3, and the third field is ignored.
			string[] vals = text.Split( ' ' );
			if( vals.Length < 2 ) throw new SFTPException( "Data format error" );
			string type = vals[0];
			string body = vals[1];

			try
			{
				// The parse result is discarded; the call only rejects an unknown type, and its
				// SSHException becomes an SFTPException naming that type.
				SshKeyAlgorithmParsing.PublicKeyAlgorithmHelper.ParseAlgorithm( type );
                byte[] keyBlob = Base64Encoding.Base64Codec.Decode( Encoding.ASCII.GetBytes( body ) );
                return keyBlob;
			}
			catch( EnterpriseDT.Net.Ssh.Tallelio.SSHC.SSHException )
			{
				throw new SFTPException( "Did not recognize algorithm '" + type + "'" );
			}
		}
	}
}
