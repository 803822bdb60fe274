using System;
using System.Text;

using EnterpriseDT.Util;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using egQflhaGmpjYoOlerlv;

namespace App.Ssh.SftpMessages
{
	/// <summary>
	/// Communicates client protocol version.
	///
	///	byte		SSH_FXP_INIT
	///	uint32		version(<= 3)
	///	<extension-pairs>
	/// </summary>
	internal class SftpInitMessage : SFTPMessage
	{
		#region Instance fields

		private int		clientVersion;

		#endregion
		
		#region Public Properties

		/// <summary>
		/// Message name
		/// </summary>
		internal override string Name
		{
			get { return "SSH_FXP_INIT"; }
		}

		internal int Version
		{
			get { return clientVersion; }
		}

		#endregion

		#region Instance methods

		internal override byte[] ToBytes() 
		{
			// build the binary packet
			SshPacketWriter buf = new SshPacketWriter();
			
			// length: 1 (type) + 4 (version)
			buf.WriteInt32(5);

			// type
			buf.WriteByte(SFTPMessage.SSH_FXP_INIT);
			
			// client SFTP version
			buf.WriteInt32(clientVersion); 
			
			// return the data
			return buf.GetBuffer();
		}
	
		#endregion

		#region Constructors

		/// <summary>
		/// Create outgoing INIT message
		/// </summary>
		public SftpInitMessage(int clientVersion) : base(SFTPMessage.SSH_FXP_INIT) 
		{
			this.clientVersion = clientVersion;
		}

		internal SftpInitMessage(SSHDataReader dr, int length) : base(SFTPMessage.SSH_FXP_INIT, length) 
		{
			// Reads only the version; the caller's length is passed to the base and any extension
			// bytes are left unread.
			this.clientVersion = dr.ReadInt32();
		}

		#endregion

		#region Object overrides
		
		/// <summary>
		/// Display in human-readable form
		/// </summary>
		public override string ToString()
		{
			StringBuilder buf = new StringBuilder(base.ToString());
			buf.Append(Environment.NewLine).Append("version=").Append(clientVersion);
			return buf.ToString();
		}
		#endregion
	}
}
