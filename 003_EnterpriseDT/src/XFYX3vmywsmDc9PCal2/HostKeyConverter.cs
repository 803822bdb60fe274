using System;
using System.Text;
using EnterpriseDT.Net.Ftp.Ssh;

namespace XFYX3vmywsmDc9PCal2
{
	/// <summary>
	/// Reads SSH host keys given as text in the form "type base64body".
	/// </summary>
	internal class HostKeyConverter : Bn0AFkms8kdsAbSdXxa.XyARHRmiSgOEJ7l7VXy
	{
		public bool IsSupportedKeyType( byte[] blob )
		{
			string str = Encoding.ASCII.GetString( blob );
			// Only the prefix is checked, so any text starting with "ssh-dss" or "ssh-rsa" passes,
			// including a longer type name.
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
			// Only the first two space-separated fields are used; a trailing comment field is
			// ignored.
			string[] vals = text.Split( ' ' );
			if( vals.Length < 2 ) throw new SFTPException( "Data format error" );
			string type = vals[0];
			string body = vals[1];

			try
			{
				Seqf8OmBDRNJKmVBuoP.sraDnbmo2JEbQM6ETk3.IGmOFGcFld( type );
                byte[] keyBlob = UM997lhebnsgr7argAS.Sl2s2dhcyB0AsHbukEX.vk0pwmbjqg( Encoding.ASCII.GetBytes( body ) );
                return keyBlob;
			}
			catch( EnterpriseDT.Net.Ssh.Tallelio.SSHC.SSHException )
			{
				// An unrecognised key type surfaces as SFTPException and names the type in the
				// message.
				throw new SFTPException( "Did not recognize algorithm '" + type + "'" );
			}
		}
	}
}
