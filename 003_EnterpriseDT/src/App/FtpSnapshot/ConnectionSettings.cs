/*
 * Snapshots a connection's server directory, connect mode and transfer type when constructed, and
 * later copies them onto another connection through ApplyTo. The fields are only set in the
 * constructor, so later changes to the source connection are not reflected here.
 */
using EnterpriseDT.Net.Ftp;

namespace App.FtpSnapshot
{
    /// <summary>
    /// Provide a private copy of default connection
    /// settings for initializing newly created concurrent
    /// connections.
    /// </summary>
    internal class ConnectionSettings
    {
        private string serverDirectory;
        private FTPConnectMode connectMode;
        private FTPTransferType transferType;

        internal ConnectionSettings(FTPConnection conn)
        {
            serverDirectory = conn.ServerDirectory;
            connectMode = conn.ConnectMode;
            transferType = conn.TransferType;
        }

        public string ServerDirectory
        {
            get { return serverDirectory; }
        }

        public FTPConnectMode ConnectMode
        {
            get { return connectMode; }
        }

        public FTPTransferType TransferType
        {
            get {   return transferType; }
        }

        public void ApplyTo(ExFTPConnection conn)
        {
            // Each property is assigned only when its value differs, and the directory is left
            // untouched when none was captured.
            if (ServerDirectory != null &&
                conn.ServerDirectory != ServerDirectory)
                conn.ServerDirectory = ServerDirectory;
            if (conn.ConnectMode != ConnectMode)
                conn.ConnectMode = ConnectMode;
            if (conn.TransferType != TransferType)
                conn.TransferType = TransferType;
        }
    }
}
