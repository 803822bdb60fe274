// Missing core of 003, written from its callers (the script commands, the shell and 020 Admin's
// SFTP upload): the connection component EnterpriseDT.Net.Ftp.ExFTPConnection and its secure
// subclass SecureFTPConnection. Only the members that the callers use.
//
// Connect checks the licence first, as ExFTPClient.Connect does: the owner and key are checked by
// LicenseProperties.CheckLicense, which throws when they are not valid. Nothing passes that check
// in this build (see LicenseProperties), so a connection is never opened; the protocol clients that
// would lie behind it (FTPClient and its subclasses, the SSH core) are not part of this build, and
// the members that need an open connection refuse with an FTPException.
using System;
using System.ComponentModel;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.License;

namespace EnterpriseDT.Net.Ftp
{
    public class ExFTPConnection : Component
    {
        private Logger log = Logger.GetLogger("ExFTPConnection");

        protected string owner;
        protected string key;
        internal LicenseProperties licenseProperties;

        private FileTransferProtocol protocol = FileTransferProtocol.FTP;
        private string serverAddress;
        private int serverPort = -1;
        private string userName;
        private string password;
        private int timeout;
        private FTPConnectMode connectMode = FTPConnectMode.PASV;
        private FTPTransferType transferType = FTPTransferType.BINARY;
        private readonly PortRange activePortRange = new PortRange();
        private bool connected;

        /// <summary>A command was sent to the server.</summary>
        public event FTPMessageHandler CommandSent;

        /// <summary>A reply was received from the server.</summary>
        public event FTPMessageHandler ReplyReceived;

        public virtual string LicenseOwner
        {
            get { return owner; }
            set { owner = value; }
        }

        public virtual string LicenseKey
        {
            get { return key; }
            set { key = value; }
        }

        public virtual FileTransferProtocol Protocol
        {
            get { return protocol; }
            set { CheckNotConnected("Protocol"); protocol = value; }
        }

        public virtual string ServerAddress
        {
            get { return serverAddress; }
            set { CheckNotConnected("ServerAddress"); serverAddress = value; }
        }

        /// <summary>The server port; -1 (not set) means the protocol's default port.</summary>
        public virtual int ServerPort
        {
            get { return serverPort; }
            set { CheckNotConnected("ServerPort"); serverPort = value; }
        }

        public virtual string UserName
        {
            get { return userName; }
            set { CheckNotConnected("UserName"); userName = value; }
        }

        public virtual string Password
        {
            get { return password; }
            set { CheckNotConnected("Password"); password = value; }
        }

        /// <summary>Timeout of reads and connects in milliseconds (0 = none).</summary>
        public virtual int Timeout
        {
            get { return timeout; }
            set { timeout = value; }
        }

        public virtual FTPConnectMode ConnectMode
        {
            get { return connectMode; }
            set { connectMode = value; }
        }

        public virtual FTPTransferType TransferType
        {
            get { return transferType; }
            set { transferType = value; }
        }

        public PortRange ActivePortRange
        {
            get { return activePortRange; }
        }

        public virtual bool IsConnected
        {
            get { return connected; }
        }

        /// <summary>The default port of the protocol, used when ServerPort is not set.</summary>
        protected int DefaultPort
        {
            get
            {
                switch (protocol)
                {
                    case FileTransferProtocol.FTPSImplicit: return 990;
                    case FileTransferProtocol.SFTP:
                    case FileTransferProtocol.SCP: return 22;
                    case FileTransferProtocol.HTTP: return 80;
                    case FileTransferProtocol.HTTPS: return 443;
                    default: return 21;
                }
            }
        }

        /// <summary>
        /// Opens the connection. The licence is checked first, so an invalid licence stops Connect
        /// before any host check or socket is opened.
        /// </summary>
        public virtual void Connect()
        {
            if (connected)
            {
                throw new FTPException("The connection is already open");
            }
            CheckLicense();
            if (serverAddress == null || serverAddress.Length == 0)
            {
                throw new FTPException("ServerAddress not set.");
            }
            int port = serverPort < 0 ? DefaultPort : serverPort;
            if (log.DebugEnabled)
            {
                log.Debug("Connecting to " + serverAddress + ":" + port + " (" + protocol + ")");
            }
            throw new FTPException("No " + protocol + " client is available to connect to " + serverAddress + ":" + port);
        }

        /// <summary>
        /// Checks the licence owner and key; throws NORREMEXLicenseException when they are not valid.
        /// </summary>
        protected virtual void CheckLicense()
        {
            licenseProperties = new LicenseProperties(owner, key);
            licenseProperties.CheckLicense("ExFTPConnection",
                new NorremexProduct[] { NorremexProduct.MelbeTra, NorremexProduct.ZalvoTroExpress, NorremexProduct.ZalvoTroCompact });
        }

        public void Close()
        {
            Close(false);
        }

        /// <summary>Closes the connection; abruptly when true, without the QUIT exchange.</summary>
        public virtual void Close(bool abruptClose)
        {
            connected = false;
        }

        protected void OnCommandSent(string message)
        {
            FTPMessageHandler h = CommandSent;
            if (h != null) h(this, new FTPMessageEventArgs(message));
        }

        protected void OnReplyReceived(string message)
        {
            FTPMessageHandler h = ReplyReceived;
            if (h != null) h(this, new FTPMessageEventArgs(message));
        }

        private void CheckNotConnected(string property)
        {
            if (connected)
            {
                throw new FTPException("Cannot set " + property + " while connected");
            }
        }

        /// <summary>Throws unless the connection is open.</summary>
        private void CheckConnected()
        {
            if (!connected)
            {
                throw new FTPException("The connection has not been opened");
            }
        }

        /// <summary>
        /// The error for the members below, which work on an open connection: "not opened" (the
        /// only state this build reaches, see the header), else "no protocol client".
        /// </summary>
        protected FTPException NoClient()
        {
            CheckConnected();
            return new FTPException("No " + protocol + " client is available on this connection");
        }

        // The members below work on an open connection only.

        public virtual string ServerDirectory
        {
            get { throw NoClient(); }
            set { throw NoClient(); }
        }

        public virtual bool ChangeWorkingDirectoryUp() { throw NoClient(); }

        public virtual string[] GetFiles(string directory, bool full) { throw NoClient(); }

        public virtual void DownloadFile(string localPath, string remoteFile) { throw NoClient(); }

        public virtual void DownloadMultiple(string localDirectory, string wildcard) { throw NoClient(); }

        public virtual void UploadFile(string localPath, string remoteFile)
        {
            UploadFile(localPath, remoteFile, false);
        }

        public virtual void UploadFile(string localPath, string remoteFile, bool append)
        {
            UploadFile(localPath, remoteFile, append ? WriteMode.Append : WriteMode.Overwrite);
        }

        public virtual void UploadFile(string localPath, string remoteFile, WriteMode writeMode) { throw NoClient(); }

        public virtual void UploadMultiple(string localDirectory, string wildcard) { throw NoClient(); }

        public virtual bool DeleteFile(string remoteFile) { throw NoClient(); }

        public virtual void DeleteMultipleFiles(string wildcard) { throw NoClient(); }

        public virtual bool RenameFile(string from, string to) { throw NoClient(); }

        public virtual void CreateDirectory(string directory) { throw NoClient(); }

        public virtual void DeleteDirectory(string directory) { throw NoClient(); }

        public virtual FTPReply InvokeFTPCommand(string command, params string[] validCodes) { throw NoClient(); }

        public virtual FTPReply InvokeSiteCommand(string command, params string[] arguments) { throw NoClient(); }
    }
}
