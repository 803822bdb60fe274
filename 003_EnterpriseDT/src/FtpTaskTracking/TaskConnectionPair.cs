using EnterpriseDT.Net.Ftp;

namespace FtpTaskTracking
{
	/// <summary>
	/// Pairs a task with the connection it runs on.
	/// </summary>
	internal class TaskConnectionPair
	{
		/// <summary>
		/// Both values are stored as given; null is not rejected.
		/// </summary>
		private FTPTask task;
		private ExFTPConnection connection;

		public TaskConnectionPair(FTPTask task, ExFTPConnection connection) 
		{
			this.task = task;
			this.connection = connection;
		}

		public FTPTask Task()
		{
			return task;
		}

		public ExFTPConnection Connection()
		{
			return connection;
		}
	}
}
