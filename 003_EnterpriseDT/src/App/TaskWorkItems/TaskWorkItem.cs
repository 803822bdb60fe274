using EnterpriseDT.Net.Ftp;

namespace App.TaskWorkItems {
	/// <summary>
	/// Provides a custom container for an FTP task and its target connection.
	/// </summary>
	internal class TaskWorkItem {
		
		/// <summary>
		/// Keep track of the FTP task.
		/// </summary>
		private FTPTask task;
		
		/// <summary>
		/// Keep track of the target connection.
		/// </summary>
		private ExFTPConnection connection;
		
		/// <summary>
		/// Initialize a new container with the given FTP task and target connection.
		/// </summary>
		/// <param name="task">An FTP task.</param>
		/// <param name="con">A target connection.</param>
		public TaskWorkItem(FTPTask task, ExFTPConnection con) {
			// Both references are fixed at construction; there are no setters.
			this.task = task;
			this.connection = con;
		}
		
		/// <summary>
		/// Get the FTP task.
		/// </summary>
		/// <returns>The FTP task.</returns>
		public FTPTask Task {
			get {
				return this.task;
			}
		}
		
		/// <summary>
		/// Get the target connection.
		/// </summary>
		/// <returns>The target connection.</returns>
		public ExFTPConnection Connection {
			get {
				return this.connection;
			}
		}
	}
}
