/*
 * Holds one SSH_FXP_DATA message, a request id and a byte block, built either from given values or
 * from an SSHDataReader and written back out by BuildPayload; both constructors pass type byte 103
 * to the base.
 */
using System;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace SftpDataMessages
{
	internal class SftpDataMessage : SftpMessageBase.ce
	{

		private			byte[] data;

		public			SftpDataMessage(int requestId, byte[] data)
			: base( (byte)103 )
		{
			this.kHEUXSeF5j(requestId);
			this.data = data;
		}

		public			SftpDataMessage(SSHDataReader reader, int length)
			: base( (byte)103, length )
		{
			// The request id is read before the data, the same order BuildPayload writes them
			// after its length and type fields.
			this.kHEUXSeF5j(reader.ReadInt32());
			this.data = reader.ReadString();
		}

		#region AbstractMessage members

		internal override byte[]	BuildPayload()
		{
			SshPayloadWriting.SshPayloadWriter writer = new SshPayloadWriting.SshPayloadWriter(
				this.data.Length + 50
				);
			
			// The length field is 9 plus the data length, so 4 data bytes give 13.
			writer.Y9sO4CwiFM((int)(9 + this.data.Length));
			writer.WriteByte(this.WfhUCiitpu());
			writer.Y9sO4CwiFM(this.hx());
			writer.HuxO3vc1tj(this.data);
			return writer.RWEOU5X0aV();
		}

		public override string		ToString()
		{
			System.Text.StringBuilder builder = new System.Text.StringBuilder(base.ToString());
			builder.Append(
				System.Environment.NewLine
				).Append(
				"datalen="
				).Append(
				this.data.Length
				);
			return builder.ToString();
		}
		#endregion

		#region Message name
		internal override string	Name
		{
			get{return "SSH_FXP_DATA";}
		}
		#endregion

		internal			byte[] agu()
		{
			return this.data;
		}
	}
}
