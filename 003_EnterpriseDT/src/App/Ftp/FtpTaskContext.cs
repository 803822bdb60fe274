/*
 * Pairs an FTPTask with the ExFTPConnection given alongside it, so both travel as one object and
 * are read back unchanged through the two getters.
 */
namespace App.Ftp
{
    internal class FtpTaskContext
    {
        private EnterpriseDT.Net.Ftp.FTPTask task;
        private EnterpriseDT.Net.Ftp.ExFTPConnection connection;
        public FtpTaskContext(
            EnterpriseDT.Net.Ftp.FTPTask task,
            EnterpriseDT.Net.Ftp.ExFTPConnection ftpTaskConn)
        {
            this.task = task;
            connection = ftpTaskConn;
        }

        public EnterpriseDT.Net.Ftp.FTPTask GetFtpTask()
        {
            return task;
        }

        public EnterpriseDT.Net.Ftp.ExFTPConnection GetConnection()
        {
            return connection;
        }
    }
}
