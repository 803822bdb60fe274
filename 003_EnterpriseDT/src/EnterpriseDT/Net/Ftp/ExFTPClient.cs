using System;
using System.IO;
using System.Security.Authentication;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.License;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Net.Proxy;
using ProxiedFtp;
using FtpClientAdapters;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary>
    /// Extends FTPClient with PRO functionality
    /// such as proxy support, MODE Z compression, CRC checks and
    /// multiple file operations
    /// </summary>
    public partial class ExFTPClient : FTPClient, IExFileTransferClient
    {
        /// <summary>
        /// SOCKS context with properties
        /// </summary>
        protected internal SocksContext socks;

        /// <summary>
        /// Holds multiple channel settings and implements multiple
        /// file operations
        /// </summary>
        private ClientRecursiveOperations channels;

        /// <summary>
        /// Whether to force use of secure extensions PBSZ and PROT
        /// </summary>
        private bool forceConnectModeExtensions;
        
        /// <summary>
        /// Whether we requested Mode-Z support
        /// </summary>
        private bool modeZCompression;

        /// <summary>
        /// Our stored license
        /// </summary>
        internal LicenseProperties licenseProperties;
        
        /// <summary>
        /// The license key - an alternative mechanism to setting this value
        /// is to call the class constructor that specifies these items
        /// </summary>
        protected string key;

        /// <summary>
        /// The license owner - an alternative mechanism to setting this value
        /// is to call the class constructor that specifies these items
        /// </summary>
        protected string owner;

        private Logger log = Logger.GetLogger("ExFTPClient");

        /// <summary>
        /// The proxy settings
        /// </summary>
        private ProxySettings ps = new ProxySettings();

        /// <summary>
        /// Whether to detect the transfer mode on a file-by-file basis
        /// </summary>
        private bool m_detectTransferMode = true;

        /// <summary>
        /// Constructs an ExFTPClient
        /// </summary>
        public ExFTPClient () 
        {
            channels = new ClientRecursiveOperations(this);
        }

        /// <summary>
        /// A new session always starts with MODE Z off, so an earlier EnableModeZCompression call
        /// does not carry over and must be repeated after each Connect.
        /// </summary>
        public override void Connect()
		{
            modeZCompression = false;
            // The licence is checked first, so an invalid licence stops Connect before any host
            // check or socket is opened.
            CheckLicense();
            EnsureConnectionUnlocked(false);
            if (m_remoteHost == null)
            {
                throw new FTPException("RemoteHost not set.");
            }

            // A negative port means "not set" and falls back to 21, the standard FTP control port.
            if (m_remotePort < 0) m_remotePort = 21;
            if (log.DebugEnabled)
            {
                log.Debug("Connecting to " + m_remoteHost
                   + ":" + m_remotePort);
            }
            // Proxy and SOCKS settings are read only here, so changes made to them later affect
            // only the next Connect.
            ProxyControlSocket conn = new ProxyControlSocket(socks, ps, m_remoteHost,
                 m_remotePort, certificateValidator, ControlEncoding,logTag);
            // The flag is copied before the socket is published, so that Validate already runs
            // with it.
            conn.ForceConnectModeExtensions = forceConnectModeExtensions;
            connection = conn;
            Validate();
        }

        /// <summary>
        /// Return the CRC of the local file
        /// </summary>
        /// <param name="path">The file name</param>
        /// <param name="offset">The start offset of the data</param>
        /// <param name="length">The number of bytes to process</param>
        /// <returns>The CRC, or 0 for an empty file</returns>
        public uint GetLocalCRC(string path, 
            long offset = 0L,
            int length = -1)
        {
            return new EnterpriseDT.Util.CRC32().CalculateCRC(path,offset,length);
        }

        /// <summary>
        /// Return the CRC of the remote file
        /// </summary>
        /// <param name="path">The file name</param>
        /// <param name="offset">The start offset of the data</param>
        /// <param name="length">The number of bytes to process</param>
        /// <returns>The CRC, or 0 for an empty file</returns>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public uint GetRemoteCRC(string path, 
            long offset = 0L,
            int length = -1) 
        {
            // XCRC goes over the control connection, so a logged-in session is required.
            EnsureConnectionUnlocked(true);
            string cmd = "XCRC "+path;
            // With the defaults the command becomes "XCRC name 0", because the offset is sent
            // whenever it is zero or more and a negative length is left out.
            if (offset >= 0) cmd += " "+offset;
            if (length >= 0) cmd += " "+length;
            FTPReply reply = connection.SendCommand(cmd);
            lastValidReply = connection.ValidateReply(reply,new String[]{"250"});
            // The reply text is read as hex after trailing periods are removed, e.g. "1A2B." gives
            // 0x1A2B = 6699.
            return UInt32.Parse(lastValidReply.ReplyText.TrimEnd(new char[] {'.'}),System.Globalization.NumberStyles.HexNumber);
        }

        /// <summary>
        /// Send a request to the server to indicate activation of a block mode (zlib) 
        /// data compression for data transfer.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void EnableModeZCompression()
        {
            EnsureConnectionUnlocked(true);

            FTPReply reply = connection.SendCommand("MODE Z");
            lastValidReply = connection.ValidateReply(reply,new String[]{"200"});
            // The flag is set only after the 200 reply has been validated.
            modeZCompression = true;
        }

        /// <summary>
        /// Use our data input and output stream when in compression mode
        /// </summary>
        /// <returns>Our output stream</returns>
        protected override Stream GetOutputStream() 
        {
            // Any failure while getting or wrapping the stream is reported as an IOException, and
            // the original message goes only to the debug log.
            try 
            {
                Stream retVal = serverTransferSocket.GetStream();
                // If Mode Z, wrap our streams 
                if (modeZCompression) 
                {
                    // Outgoing data is compressed on top of the raw socket stream, so the caller
                    // writes uncompressed bytes.
                    retVal = new EnterpriseDT.Net.Zlib.ZOutputStream(retVal,8);
                    log.Info("Using MODE Z for data");
                }
                return retVal;
            } 
            catch (Exception e) 
            {
                log.Debug("GetOutputStream(): "+e.Message);
                throw new IOException("Failed to create output stream");
            }
        }

        /// <summary>
        /// Use our data input and output stream when in compression mode
        /// </summary>
        /// <returns>Our input stream</returns>
        protected override Stream GetInputStream() 
        {
            try
            {
                Stream retVal = serverTransferSocket.GetStream();
                
                // If Mode Z, wrap our streams
                if (modeZCompression) 
                {
                    // Incoming data is decompressed on top of the raw socket stream, and this only
                    // works if the server is also sending MODE Z data.
                    retVal = new EnterpriseDT.Net.Zlib.ZInputStream(retVal);
                    log.Info("Using MODE Z for data");
                }
                return retVal;
            }
            catch (Exception e) 
            {
                log.Debug("GetInputStream(): "+e.Message);
                throw new IOException("Failed to create input stream");
            }
        }

        /// <summary>
        /// Maximum transfer rate in bytes per second, or -1 if unlimited
        /// </summary>
        public int MaxTransferRate 
        {
            get 
            {
                if (throttler != null)
                    return throttler.Threshold;

                return -1;
            }
            set 
            {
                // Zero and negative values both remove the limit, so setting 0 and then reading
                // gives -1.
                if (value <= 0) 
                {
                    throttler = null;
                    log.Debug("No limit now set on transfers");
                    return;
                }
                log.Debug("Setting transfer limit of {0} bytes/sec", value);
                // An existing throttler is updated in place rather than replaced.
                if (throttler == null)
                    throttler = new BandwidthThrottler(value);
                else
                    throttler.Threshold = value;
            }
        }

        /// <summary>
        /// Set count before sleep
        /// </summary>
        public int CountBeforeSleep 
        {
            get 
            {
                // The sleep settings live in channels and apply to the multiple file operations.
                return channels.CountBeforeSleep;
            }
            set 
            {
                channels.CountBeforeSleep = value;
            }
        }

        /// <summary>
        /// Whether sleep is enabled
        /// </summary>
        public bool SleepEnabled 
        {
            get 
            {
                return channels.SleepEnabled;
            }
            set 
            {
                channels.SleepEnabled = value;
            }
        }

        /// <summary>
        /// The sleep time to use
        /// </summary>
        public int SleepTime 
        {
            get 
            {
                return channels.SleepTime;
            }
            set 
            {
                channels.SleepTime = value;
            }
        }

        
        /// <summary>
        /// Whether to detect the transfer mode on a file-by-file basis
        /// </summary>
        public bool DetectTransferMode 
        {
            get 
            {
                return m_detectTransferMode;
            }
            set 
            {
                // Read by every MultiplePut and MultipleGet call at the time it runs, and passed
                // on to channels.
                m_detectTransferMode = value;
            }
        }

        /// <summary>
        /// Whether to force use of secure extensions PBSZ and PROT if supported
        /// by the SSL socket factory
        /// </summary>
        public bool ForceConnectModeExtensions 
        {
            get 
            {
                return forceConnectModeExtensions;
            }
            set 
            {
                // The value is kept for the next Connect and also pushed to the current control
                // socket if there is one.
                forceConnectModeExtensions = value;
                if (connection != null)
                {
                    // Connect in this class always creates a ProxyControlSocket, so this cast
                    // relies on that.
                    ProxyControlSocket conn = (ProxyControlSocket)connection;
                    conn.ForceConnectModeExtensions=value;
                }
            }
        }

        /// <summary>
        /// Lists the files and directories contained in the given remote directory,
        /// optionally including those of all its subdirectories.
        /// </summary>
        /// <param name="directory">The remote directory to list</param>
        /// <param name="includeSubdirectories">Whether to list subdirectories recursively</param>
        public FTPFile[] DirDetails(string directory, bool includeSubdirectories)
        {
            // Only the recursive listing goes through channels; otherwise the single-directory
            // listing of the base client is used.
            if(includeSubdirectories)
                return channels.DirDetails(directory);

            return this.DirDetails(directory);
        }

        /// <summary>
        /// Delete files from current directory (using up to <code>maxConnections</code> active
        /// threads) that match the  wildcard. Multiple connections are more appropriate for large 
        /// scale operations.
        /// </summary>
        /// <param name="wildcard">Wildcard is the pattern to match filenames against (i.e. "*.txt")</param>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleDelete(string wildcard) 
        {
            this.channels.DeleteFilesCurrentDir(wildcard);
        }

        /// <summary>
        /// Delete files from current directory (using up to <code>maxConnections</code> active
        /// threads) that match the filter. Multiple connections are more appropriate for large 
        /// scale operations.
        /// </summary>
        /// <param name="filter">Filter for files to delete</param>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleDelete(FileFilter filter) 
        {
            this.channels.DeleteFilesCurrentDir(filter);
        }

        /// <summary>
        /// Delete directory structure using up to <code>maxConnections</code> active
        /// connections. Multiple connections are more approprite for large scale operations.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleDelete(string remoteDir, string wildcard, bool recurse) 
        {
            channels.DeleteFiles(remoteDir,wildcard,recurse);
        }

        /// <summary>
        /// Delete directory structure using up to <code>maxConnections</code> active
        /// connections. Multiple connections are more approprite for large scale operations.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleDelete(string remoteDir, FileFilter filter, bool recurse) 
        {
            channels.DeleteFiles(remoteDir,filter,recurse);
        }

        ///<summary>
        /// Delete the given remote directory, using up to <code>maxConnections</code>
        /// active connections.
        ///</summary>
        /// <param name="remoteDir">The remote directory to delete</param>
        ///<exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleDeleteDirectories(string remoteDir) 
        {
             // The directory and its contents are removed through channels, not with a single
             // command on this connection.
             channels.Delete(remoteDir);
        }
        
        /// <summary>
        /// Put file(s) to current remote directory from the 
        /// given local directory using up to <code>maxConnections</code>
        /// simultaneous connections. Will only transfer local
        /// files that don't exist or aren't the same size as remote
        /// files on the remote host.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultiplePut(string localDir, string wildcard) 
        {
            // The current detect-transfer-mode setting is passed with every multiple put and get.
            this.channels.PutFilesIntoCurrentDir(localDir,wildcard,
                m_detectTransferMode);
        }

        /// <summary>
        /// Put file(s) to current remote directory from the 
        /// given local directory using up to <code>maxConnections</code>
        /// simultaneous connections. Will only transfer local
        /// files that don't exist or aren't the same size as remote
        /// files on the remote host.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultiplePut(string localDir, FileFilter filter) 
        {
            this.channels.PutFilesIntoCurrentDir(localDir,filter,
                m_detectTransferMode);
        }

        /// <summary>
        /// Put file(s) to remote directory from the 
        /// given local directory using up to <code>maxConnections</code>
        /// simultaneous connections. Will only transfer local
        /// files that don't exist or aren't the same size as remote
        /// files on the remote host.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultiplePut(string localDir, string remoteDir, string wildcard,
            bool recurse) 
        {
            channels.Put(localDir,remoteDir,wildcard,
                m_detectTransferMode,recurse);
        }

        /// <summary>
        /// Put file(s) to remote directory from the 
        /// given local directory using up to <code>maxConnections</code>
        /// simultaneous connections. Will only transfer local
        /// files that don't exist or aren't the same size as remote
        /// files on the remote host.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultiplePut(string localDir, string remoteDir, FileFilter filter,
            bool recurse) 
        {
            channels.Put(localDir,remoteDir,filter,
                m_detectTransferMode,recurse);
        }

        /// <summary>
        /// Retrieve files to local directory from the current remote 
        /// directory using up to <code>maxConnections</code>
        /// simultaneous connections. Will only transfer remote files that don't
        /// exist or are not the same size as local files.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleGet(string localDir, string wildcard) 
        {
            this.channels.GetFilesFromCurrentDir(localDir,wildcard,
                m_detectTransferMode);
        }

        /// <summary>
        /// Retrieve files to local directory from the current remote 
        /// directory using up to <code>maxConnections</code>
        /// simultaneous connections. Will only transfer remote files that don't
        /// exist or are not the same size as local files.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleGet(string localDir, FileFilter filter) 
        {
            this.channels.GetFilesFromCurrentDir(localDir,filter,
                m_detectTransferMode);
        }

        /// <summary>
        /// Retrieve files to local directory from the given remote directory
        /// using up to <code>maxConnections</code> simultanous connections. 
        /// Will only transfer remote files that don't
        /// exist or are not the same size as local files.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleGet(string localDir, string remoteDir, string wildcard,
            bool recurse) 
        {
            channels.Get(localDir,remoteDir,wildcard,
                m_detectTransferMode,recurse);
        }

        /// <summary>
        /// Retrieve files to local directory from the given remote directory
        /// using up to <code>maxConnections</code> simultanous connections. 
        /// Will only transfer remote files that don't
        /// exist or are not the same size as local files.
        /// </summary>
        /// <exception cref="InvalidOperationException">You must be logged in to call this method</exception>
        public void MultipleGet(string localDir, string remoteDir, FileFilter filter,
            bool recurse) 
        {
            channels.Get(localDir,remoteDir,filter,
                m_detectTransferMode,recurse);
        }

        /// <summary>
        /// This API method is obsolete and deprivated,  
        /// use the EnterpriseDT.Net.Proxy.ProxySettings s member variable instead,
        /// as continued use of the SocksContext member variable can lead to errors.
        /// If a SOCKS parameter is changed directly, then the EnterpriseDT.Net.Proxy.ProxySettings
        /// SOCKS parameter should be set to the same value, to maintain the correct state.
        /// In some cases the code may disregard parameters that are incorrectly set.
        /// </summary>
        [Obsolete("Use ProxySettings")]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public EnterpriseDT.Util.Socks.SocksContext SocksContext 
        {
            get{ return socks; }
            set 
            { 
                // The same guard as Connect, so the SOCKS context is not replaced while a
                // connection is in use.
                EnsureConnectionUnlocked(false); 
                socks = value;
            }
        }

        /// <summary>
        /// This public property is the proxy settings for when using a proxy
        /// server
        /// </summary>
        public EnterpriseDT.Net.Proxy.ProxySettings ProxySettings
        {
            get{ return this.ps; }
            set
            {
                // The proxy settings are given to the control socket only in Connect, so they are
                // guarded the same way.
                EnsureConnectionUnlocked(false);
                ps = value;
            }
        }

        /// <summary>
        /// The license owner
        /// </summary>
        public virtual string LicenseOwner
        {
            get { return owner; }
            set { owner = value; }
        }

        /// <summary>
        /// The license key
        /// </summary>
        public virtual string LicenseKey
        {
            get { return key; }
            set { key = value; }
        }
        /// <summary>
        /// Set the license. The alternative mechanism is to pass in your license 
        /// to the class constructor. 
        /// <p>
        /// Note that although you can use this method to specify settings for 
        /// Licensing, that you also have the option of specifying this details 
        /// as an Assembly custom attribute in your AssemblyInfo.cs file.
        /// </p>
        /// </summary>
        /// <param name="owner">The license owner</param>
        /// <param name="key">The license key</param>
        public void Unlock(string owner, string key)
        {
            // The values are only stored here and are checked at the next Connect.
            this.owner = owner;
            this.key = key;
        }

        /// <summary>
        /// Check if the given license is valid. Will throw an exception
        /// if the license is invalid or the product does not support the
        /// component we are trying to use. Does not check for nulls
        /// </summary>
        internal virtual void CheckLicense()
        {
            // A new LicenseProperties is built on each call, so owner or key changes made since
            // the last call are used.
            licenseProperties = new LicenseProperties(owner,key);
            // A licence for any one of these products is accepted.
            NorremexProduct[] prod = 
                new NorremexProduct [] { NorremexProduct.MelbeTra,
                                   NorremexProduct.ZalvoTroExpress,
                                   NorremexProduct.ZalvoTroCompact};
            licenseProperties.CheckLicense("ExFTPClient",
                prod);
        }
    }
}
