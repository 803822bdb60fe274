using EnterpriseDT.Net.Ftp;

namespace FtpSessionSettings
{
    /// <summary>
    /// Used to compare server parameters.
    /// </summary>
    internal class ConnectionSettingsSnapshot
    {
        private readonly string serverDirectory;

        private readonly FTPConnectMode connectMode;

        private readonly FTPTransferType transferType;

        /// <summary>
        /// Captures the values at construction; later changes to the source connection are not
        /// reflected.
        /// </summary>
        internal ConnectionSettingsSnapshot(FTPConnection conn)
        {
            serverDirectory = conn.ServerDirectory;
            connectMode = conn.ConnectMode;
            transferType = conn.TransferType;
        }

        /// <summary>
        /// The ServerDirectory being compared.
        /// </summary>
        public string ServerDirectory
        {
            get
            {
                return serverDirectory;
            }
        }

        /// <summary>
        /// The connect mode being compared.
        /// </summary>
        public FTPConnectMode ConnectMode
        {
            get
            {
                return connectMode;
            }
        }

        /// <summary>
        /// The transfer type being compared.
        /// </summary>
        public FTPTransferType TransferType
        {
            get
            {
                return transferType;
            }
        }

        /// <summary>
        /// Applies compared values to a connection.
        /// </summary>
        public void ApplyTo(ExFTPConnection conn)
        {
            // A null directory means it was not known, so the target keeps its own.
            if (ServerDirectory != null)
            {
                // Assignments happen only on a difference, so unchanged settings are never sent to
                // the server again.
                if (conn.ServerDirectory != ServerDirectory)
                {
                    conn.ServerDirectory = ServerDirectory;
                }
            }

            if (conn.ConnectMode != ConnectMode)
            {
                conn.ConnectMode = ConnectMode;
            }

            if (conn.TransferType != TransferType)
            {
                conn.TransferType = TransferType;
            }
        }
    }
}
