using System;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace J3aCOXXJ9si3gbwLO4L
{
	internal class jFokjNXSDNTQJVB1kFc : dskxMs58o74vfJOHSP.ce
	{

		private			byte[] data;

		public			jFokjNXSDNTQJVB1kFc(int requestId, byte[] data)
			: base( (byte)103 )
		{
			this.kHEUXSeF5j(requestId);
			this.data = data;
		}

		public			jFokjNXSDNTQJVB1kFc(SSHDataReader reader, int length)
			: base( (byte)103, length )
		{
			this.kHEUXSeF5j(reader.ReadInt32());
			this.data = reader.ReadString();
		}

		#region AbstractMessage members

		internal override byte[]	uKvNBs5vklk()
		{
			FJ6wd5PpldFaNUdZgVv.P8HQmnP4IB9gnuCJDAY writer = new FJ6wd5PpldFaNUdZgVv.P8HQmnP4IB9gnuCJDAY(
				this.data.Length + 50
				);
			
			writer.Y9sO4CwiFM((int)(9 + this.data.Length));
			writer.ZejO6X0uLs(this.WfhUCiitpu());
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
