using System;

namespace EnterpriseDT.Net.Ftp
{
	/// <summary> FTPTaskCancelledException is thrown when a transfer is cancelled.
	/// 
	/// </summary>
    [Serializable]
	public class FTPTaskCancelledException:FTPException
	{

		/// <summary>
		/// Derives from FTPException so existing FTP error handlers also catch cancellations.
		/// </summary>
		public FTPTaskCancelledException(System.String message):base(message)
		{
		}
	}
}
