using EnterpriseDT.Net.Ftp;

namespace SftpResults
{
	/// <summary>
	/// Pairs a status code with the raw message bytes from the reply.
	/// </summary>
	internal struct SftpOutcome 
	{
		public yU76as2S44ExX84PvHl.SftpStatusCode Status;
		public byte[] Message;
		public SftpOutcome(yU76as2S44ExX84PvHl.SftpStatusCode status,byte[] message)
		{
			Status = status;
			Message = message;
		}
	}
}
