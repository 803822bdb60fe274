using EnterpriseDT.Net.Ftp;

namespace FtpTaskTracking
{
    /// <summary>
    /// Simple class for identifying a task and its associated connection.
    /// </summary>
    internal class TaskConnection
    {
        private FTPTask task;

        private ExFTPConnection connection;

        /// <summary>
        /// Pairs a task with the connection running it; either may be null as no check is made.
        /// </summary>
        public TaskConnection(FTPTask task, ExFTPConnection connection)
        {
            this.task = task;
            this.connection = connection;
        }

        public FTPTask GetTask()
        {
            return task;
        }

        public ExFTPConnection GetConnection()
        {
            return connection;
        }
    }
}
