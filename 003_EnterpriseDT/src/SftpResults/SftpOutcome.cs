using EnterpriseDT.Net.Ftp;

namespace SftpResults
{
	/// <summary>
	/// Public, mutable pair of an SFTP status code and a message byte array.
	/// </summary>
	internal struct SftpOutcome 
	{
		public SftpStatusCodes.SftpStatusCode Status;
		public byte[] Message;
		public SftpOutcome(SftpStatusCodes.SftpStatusCode status,byte[] message)
		{
			Status = status;
			Message = message;
		}
	}
}
