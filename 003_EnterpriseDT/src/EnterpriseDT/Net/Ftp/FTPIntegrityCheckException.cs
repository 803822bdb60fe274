using System;

namespace EnterpriseDT.Net.Ftp
{
	/// <summary>
	/// Exception class which is raised when an FTP integrity check fails.
	/// </summary>
	[Serializable]
	public class FTPIntegrityCheckException : FTPException
	{	
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="message">Exception message.</param>
		public FTPIntegrityCheckException(string message) 
			: base(message) 
		{
		}
	}
}
