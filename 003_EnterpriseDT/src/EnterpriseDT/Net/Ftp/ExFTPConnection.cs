// Missing core of 003, written from its callers (the script commands, the shell and 020 Admin's
// SFTP upload): the connection component EnterpriseDT.Net.Ftp.ExFTPConnection and its secure
// subclass SecureFTPConnection. Only the members that the callers use.
//
// Connect checks the licence first, as ExFTPClient.Connect does: the owner and key are checked by
// LicenseProperties.CheckLicense, which throws when they are not valid. Nothing passes that check
// in this build (see LicenseProperties), so a connection is never opened. Behind the check, plain
// FTP goes through FTPClient; the other protocols' clients (FTPS, the SSH core) are not part of
// this build and refuse with an FTPException.
using System;
using System.ComponentModel;
using System.IO;
using App.Wildcards;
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
        private FTPClient client;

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
            set { connectMode = value; if (client != null) client.ConnectMode = value; }
        }

        public virtual FTPTransferType TransferType
        {
            get { return transferType; }
            set { if (client != null) client.TransferType = value; transferType = value; }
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
            if (protocol != FileTransferProtocol.FTP)
            {
                throw new FTPException("No " + protocol + " client is available to connect to " + serverAddress + ":" + port);
            }
            FTPClient ftp = new FTPClient();
            ftp.RemoteHost = serverAddress;
            ftp.ControlPort = port;
            ftp.Timeout = timeout;
            ftp.ConnectMode = connectMode;
            ftp.CommandSent += delegate(object s, FTPMessageEventArgs e) { OnCommandSent(e.Message); };
            ftp.ReplyReceived += delegate(object s, FTPMessageEventArgs e) { OnReplyReceived(e.Message); };
            ftp.Connect();
            try
            {
                ftp.Login(userName, password);
                ftp.TransferType = transferType;
            }
            catch
            {
                ftp.QuitImmediately();
                throw;
            }
            client = ftp;
            connected = true;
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
            FTPClient ftp = client;
            client = null;
            connected = false;
            if (ftp != null)
            {
                if (abruptClose) ftp.QuitImmediately();
                else ftp.Quit();
            }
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

        /// <summary>The FTP client of the open connection; NoClient() otherwise.</summary>
        private FTPClient Client
        {
            get
            {
                if (client == null) throw NoClient();
                return client;
            }
        }

        public virtual string ServerDirectory
        {
            get { return Client.Pwd(); }
            set { Client.ChDir(value); }
        }

        public virtual bool ChangeWorkingDirectoryUp()
        {
            Client.CdUp();
            return true;
        }

        public virtual string[] GetFiles(string directory, bool full) { return Client.Dir(directory, full); }

        public virtual void DownloadFile(string localPath, string remoteFile)
        {
            // a local directory receives the file under its remote name
            if (Directory.Exists(localPath)) localPath = Path.Combine(localPath, Path.GetFileName(remoteFile));
            Client.Get(localPath, remoteFile);
        }

        /// <summary>Downloads the files of the current remote directory that match the wildcard.</summary>
        public virtual void DownloadMultiple(string localDirectory, string wildcard)
        {
            foreach (FTPFile file in Client.DirDetails(null))
            {
                if (!file.Dir && Matches(file.Name, wildcard)) Client.Get(Path.Combine(localDirectory, file.Name), file.Name);
            }
        }

        public virtual void UploadFile(string localPath, string remoteFile)
        {
            UploadFile(localPath, remoteFile, false);
        }

        public virtual void UploadFile(string localPath, string remoteFile, bool append)
        {
            UploadFile(localPath, remoteFile, append ? WriteMode.Append : WriteMode.Overwrite);
        }

        public virtual void UploadFile(string localPath, string remoteFile, WriteMode writeMode)
        {
            if (writeMode == WriteMode.Resume) throw new FTPException("Resume is not supported by this connection");
            Client.Put(localPath, remoteFile, writeMode == WriteMode.Append);
        }

        /// <summary>Uploads the local files that match the wildcard to the current remote directory.</summary>
        public virtual void UploadMultiple(string localDirectory, string wildcard)
        {
            FTPClient ftp = Client;
            foreach (string path in Directory.GetFiles(localDirectory, wildcard))
            {
                ftp.Put(path, Path.GetFileName(path), false);
            }
        }

        public virtual bool DeleteFile(string remoteFile)
        {
            Client.Delete(remoteFile);
            return true;
        }

        public virtual void DeleteMultipleFiles(string wildcard)
        {
            foreach (FTPFile file in Client.DirDetails(null))
            {
                if (!file.Dir && Matches(file.Name, wildcard)) Client.Delete(file.Name);
            }
        }

        public virtual bool RenameFile(string from, string to)
        {
            Client.Rename(from, to);
            return true;
        }

        public virtual void CreateDirectory(string directory) { Client.MkDir(directory); }

        public virtual void DeleteDirectory(string directory) { Client.RmDir(directory); }

        public virtual FTPReply InvokeFTPCommand(string command, params string[] validCodes) { return Client.Quote(command, validCodes); }

        public virtual FTPReply InvokeSiteCommand(string command, params string[] arguments)
        {
            string line = "SITE " + command;
            if (arguments != null && arguments.Length > 0) line += " " + string.Join(" ", arguments);
            return Client.Quote(line, null);
        }

        /// <summary>Wildcard match of a file name (App.Wildcards glob: the pattern comes first).</summary>
        private static bool Matches(string name, string wildcard)
        {
            return new WildcardMatcher().IsMatch(wildcard, name);
        }
    }
}
