// Missing core of 003, written from its callers: the basic types of EnterpriseDT.Net.Ftp
// (exception, server reply, message events, enums). Only the members that the files in the build call.
using System;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary>An FTP failure, with the server's reply code when there is one.</summary>
    [Serializable]
    public class FTPException : Exception
    {
        private readonly string replyCode;

        public FTPException(string message) : base(message)
        {
        }

        public FTPException(string message, string replyCode) : base(message)
        {
            this.replyCode = replyCode;
        }

        public FTPException(string message, Exception innerException) : base(message, innerException)
        {
        }

        /// <summary>The 3-digit reply code, or null.</summary>
        public string ReplyCode { get { return replyCode; } }
    }

    /// <summary>A server reply: a reply code and its text.</summary>
    public class FTPReply
    {
        private readonly string replyCode;
        private readonly string replyText;
        private readonly string[] replyData;

        public FTPReply(string replyCode, string replyText) : this(replyCode, replyText, null)
        {
        }

        public FTPReply(string replyCode, string replyText, string[] replyData)
        {
            this.replyCode = replyCode;
            this.replyText = replyText;
            this.replyData = replyData;
        }

        public string ReplyCode { get { return replyCode; } }
        public string ReplyText { get { return replyText; } }
        public string[] ReplyData { get { return replyData; } }

        public override string ToString()
        {
            return replyCode + " " + replyText;
        }
    }

    /// <summary>A command sent to the server or a reply received from it.</summary>
    public class FTPMessageEventArgs : EventArgs
    {
        private readonly string message;

        public FTPMessageEventArgs(string message)
        {
            this.message = message;
        }

        public string Message { get { return message; } }
    }

    public delegate void FTPMessageHandler(object sender, FTPMessageEventArgs e);

    /// <summary>The base of the connection events; the number of the connection that raised it.</summary>
    public class FTPEventArgs : EventArgs
    {
        private int connectionInstanceNumber;

        public int ConnectionInstanceNumber
        {
            get { return connectionInstanceNumber; }
            set { connectionInstanceNumber = value; }
        }
    }

    /// <summary>The protocol a connection uses.</summary>
    public enum FileTransferProtocol
    {
        FTP = 0,
        FTPSExplicit = 1,
        FTPSImplicit = 2,
        SFTP = 3,
        SCP = 4,
        HTTP = 5,
        HTTPS = 6
    }

    /// <summary>Active or passive data connections.</summary>
    public enum FTPConnectMode
    {
        ACTIVE = 0,
        PASV = 1
    }

    /// <summary>ASCII or binary transfers.</summary>
    public enum FTPTransferType
    {
        ASCII = 0,
        BINARY = 1
    }

    /// <summary>How an upload treats an existing remote file.</summary>
    public enum WriteMode
    {
        Overwrite = 0,
        Append = 1,
        Resume = 2
    }

    /// <summary>How a secure connection validates the server.</summary>
    public enum SecureFTPServerValidationType
    {
        None = 0,
        Automatic = 1,
        AutomaticNoNameCheck = 2,
        Callback = 3
    }

    /// <summary>The range of local ports used for active-mode data connections (0 = any).</summary>
    public class PortRange
    {
        private int lowPort;
        private int highPort;

        public int LowPort
        {
            get { return lowPort; }
            set { lowPort = value; }
        }

        public int HighPort
        {
            get { return highPort; }
            set { highPort = value; }
        }
    }
}

namespace EnterpriseDT.Net.Ftp.Ssl
{
    /// <summary>The highest SSL/TLS version a secure connection offers; DETECT leaves the default.</summary>
    public enum SSLFTPSSLVersion
    {
        DETECT = 0,
        SSL3 = 1,
        TLS1 = 2,
        TLS11 = 3,
        TLS12 = 4,
        TLS13 = 5
    }

    /// <summary>Protection level of FTPS data channels (PROT C / PROT P).</summary>
    public enum SSLFTPDataProtectionType
    {
        Clear = 0,
        Private = 1
    }
}

namespace EnterpriseDT.Net.Ssh
{
    /// <summary>How an SSH connection authenticates the user.</summary>
    public enum AuthenticationType
    {
        Password = 0,
        PublicKey = 1,
        KeyboardInteractive = 2
    }
}

namespace EnterpriseDT.Net.Ftp.Ssl
{
    /// <summary>A failure of a secure (FTPS) connection or of its certificates.</summary>
    [Serializable]
    public class SSLFTPException : FTPException
    {
        public SSLFTPException(string message) : base(message)
        {
        }

        public SSLFTPException(string message, string replyCode) : base(message, replyCode)
        {
        }
    }

    /// <summary>Certificate store locations.</summary>
    public enum SSLFTPStoreLocation
    {
        CurrentUser,
        LocalMachine,
        CurrentUserGroupPolicy,
        LocalMachineGroupPolicy,
        LocalMachineEnterprise,
        Services,
        Users
    }

    /// <summary>Certificate stores.</summary>
    public enum SSLFTPStoreName
    {
        TrustedRootCAs,
        IntermediateCAs,
        CurrentUser,
        SoftwarePublishers
    }
}
