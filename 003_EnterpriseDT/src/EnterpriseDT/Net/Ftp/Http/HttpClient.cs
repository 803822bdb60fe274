using System;
using System.Collections.Specialized;
using System.Configuration;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.License;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Net.Proxy;
using Ftp.Transfers;
using FtpClientAdapters;

namespace EnterpriseDT.Net.Ftp.Http
{
    /// <summary>
    /// Maps the FTP-style client interfaces onto HTTP. There is no persistent connection: every
    /// operation builds a fresh request from RemoteHost, ControlPort and the current directory, and
    /// HTML pages act as directories whose links are their entries.
    /// </summary>
    public class HttpClient : IExFileTransferClient, IFileTransferClient
    {
        /// <summary> Logging object </summary>
        private Logger log = Logger.GetLogger("HTTPClient");

        /// <summary>
        /// The port to use for the control 
        /// socket connection to the server
        /// </summary>
        private int controlPort = 80;
        /// <summary>
        /// Hostname of remote host
        /// </summary>
        private string host;
        /// <summary> Indicates if this client is connected to
        /// a remote host.
        /// </summary>
        protected bool connected = false;
        /// <summary>
        /// User agent string
        /// </summary>
        private string userAgent = "zalvoTro/PRO";
        /// <summary>
        /// Indicates if the HttpClient is resuming a download
        /// </summary>
        private bool doResume;
        /// <summary>
        /// Offset from which a download is resumed
        /// </summary>
        private long resumeMarker;
        /// <summary> This variable tells us to stop downloading
        /// a file.
        /// </summary>
        private bool cancelTransfer;

        /// <summary> Timeout on responses from the server
        /// </summary>
        private int timeout = 120000;
        /// <summary> Transfer notification monitor interval
        /// </summary>
        protected long monitorInterval = 4096;
        /// <summary> Buffer size for file transfers
        /// </summary>
        private int transferBufferSize = 32700;
        /// <summary>
        /// Http method
        /// </summary>
        private HttpMethod method = HttpMethod.GET;
        /// <summary>
        /// Http parameters
        /// </summary>
        private NameValueCollection parameters = new NameValueCollection();
        /// <summary>
        /// User name for authentication
        /// </summary>
        private string userName;
        /// <summary>
        /// Password for authentication
        /// </summary>
        private string password;

        /// <summary>
        /// Pattern to find links (URL's) in HTML content
        /// </summary>
        private Regex a_href_pattern = new Regex("<a.*?href=[\"'](?<url>.*?)[\"'].*?>(?<name>.*?)</a>",
                                                 RegexOptions.IgnoreCase | RegexOptions.Compiled);
        /// <summary>
        /// Only downloads to a local file path act on this. Downloads into a caller's stream never
        /// delete anything.
        /// </summary>
        private bool deleteOnFailure = true;
        /// <summary>
        /// Code page 1252 is single-byte. It is used for ASCII transfers and for decoding listing
        /// pages. Setting DataEncoding to null makes ASCII transfers use the StreamReader and
        /// StreamWriter defaults.
        /// </summary>
        private Encoding defaultEncoding = Encoding.GetEncoding(1252);

        /// <summary>
        /// Current remote directory
        /// </summary>
        protected string currentDirectory = "/";

        /// <summary>
        /// Current transfer type
        /// </summary>
        protected FTPTransferType transferType = FTPTransferType.BINARY;

        /// <summary>
        /// Indicates if a directory listing is currently being retrieved
        /// </summary>
        protected bool currentlyListing;

        /// <summary>
        /// Number of bytes transferred in the last transfer
        /// </summary>
        protected long lastBytesTransferred;

        /// <summary>
        /// Last file transferred
        /// </summary>
        protected string lastFileTransferred;

        /// <summary>
        /// Helper for operations spanning subdirectories
        /// </summary>
        private ClientRecursiveOperations recursiveOperations;

        private SecureFTPServerValidationType serverValidation = SecureFTPServerValidationType.Automatic;

        /// <summary>
        /// Creates a new HTTP client
        /// </summary>
        public HttpClient()
        {
            // Built with this client, so recursive listings run through this client's own requests
            // and state.
            recursiveOperations = new ClientRecursiveOperations(this);
        }

        /// <summary> Either a transfer has started or is finished </summary>
        /// <param name="sender">The object sender</param>
        /// <param name="e">Event arguments including the local and remote file paths</param>
        public virtual event TransferHandler TransferStartedEx;

        protected virtual void OnTransferStartedEx(TransferEventArgs e)
        {
            // The handler is copied to a local so that one removed on another thread between the
            // test and the call cannot cause a NullReferenceException.
            var handler = TransferStartedEx;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Called when a file transfer has finished
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public virtual event TransferHandler TransferCompleteEx;

        protected virtual void OnTransferCompleteEx(TransferEventArgs e)
        {
            var handler = TransferCompleteEx;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Called after each chunk of data is sent or received from the browser.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public virtual event BytesTransferredHandler BytesTransferred;

        protected virtual void OnBytesTransferred(BytesTransferredEventArgs e)
        {
            var handler = BytesTransferred;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Called for each link found when a directory listing is parsed.
        /// </summary>
        public virtual event ParseHtmlLinkHandler ParseHtmlLink;

        private EnterpriseDT.Net.Proxy.ProxySettings proxySettings = new EnterpriseDT.Net.Proxy.ProxySettings();

        /// <summary>
        /// Flag to enable/disable transfer mode checks
        /// </summary>
        private bool detectTransferMode = true;

        /// <summary>
        /// Indicates how many bytes are transferred at a time by file transfers.
        /// </summary>
        /// <value>The transfer buffer size.</value>
        public int TransferBufferSize
        {
            get { return transferBufferSize; }
            set
            {
                // This value becomes the length of the chunk arrays in binary transfers, so it
                // must be positive.
                if (value <= 0)
                {
                    throw new System.ArgumentException("TransferBufferSize must be greater than 0.");
                }
                transferBufferSize = value;
            }
        }

        /// <summary> This is the number of bytes to wait before calling
        /// the BytesTransferred event for notification.
        /// </summary>
        public long TransferNotifyInterval
        {
            get { return monitorInterval; }
            set { monitorInterval = value; }
        }

        /// <summary>
        /// Flag to indicate whether data connection notifications
        /// related to directory listings should be made.
        /// </summary>
        public bool TransferNotifyListings
        {
            set { this.transferNotifyListings = value; }
            get { return transferNotifyListings; }
        }
        /// <summary>
        /// By default, listing downloads raise no BytesTransferred events.
        /// </summary>
        protected bool transferNotifyListings = false;

        /// <summary>
        /// The transfer type (ASCII or binary) used for transfers.
        /// </summary>
        public FTPTransferType TransferType
        {
            get { return transferType; }
            set { transferType = value; }
        }

        /// <summary>
        /// Indicates if the next download is a resume.
        /// </summary>
        public bool IsResuming
        {
            get { return doResume; }
        }

        /// <summary> Sets the timeout on the response from the server when
        /// written in milliseconds.  By default timeout = 120000 (2 minutes).
        /// </summary>
        /// <value>The timeout.</value>
        public virtual int Timeout
        {
            get { return timeout; }
            set { timeout = value; }
        }

        /// <summary>
        /// Http method for GET, POST, PUT operations
        /// </summary>
        public HttpMethod HttpMethod
        {
            get { return method; }
            set { method = value; }
        }

        /// <summary> Http parameters sent with requests
        /// </summary>
        public NameValueCollection HttpParameters
        {
            get { return parameters; }
        }

        /// <summary>
        /// Remote port to connect to
        /// </summary>
        public int ControlPort
        {
            get { return controlPort; }
            set { controlPort = value; }
        }

        /// <summary>
        /// Indicates if throttling is on and how many bytes per second are being used.
        /// -1 indicates non-throttling activated.
        /// </summary>
        /// <value>The maximum transfer rate.</value>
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
                // Zero or a negative value removes throttling, and the getter then reports -1. An
                // existing throttler is reused, and only its threshold changes.
                if (value <= 0)
                {
                    throttler = null;
                    log.Debug("No limit now set on transfers");
                }
                else
                {
                    log.Debug("Setting transfer limit of {0} bytes/sec",
                        new object[] { value });
                    if (throttler == null)
                    {
                        throttler = new BandwidthThrottler(value);
                    }
                    else
                    {
                        throttler.Threshold = value;
                    }
                }
            }
        }

        /// <summary> Specifies what encoding to use to convert between
        /// characters and bytes in ASCII transfers and listings.
        /// </summary>
        /// <value>The data encoding.</value>
        public Encoding DataEncoding
        {
            get { return defaultEncoding; }
            set { defaultEncoding = value; }
        }

        /// <summary>
        /// Throttling object (if throttling is on)
        /// else null.
        /// </summary>
        protected BandwidthThrottler throttler = null;


        #region IFileTransferClient Members

        /// <summary>
        /// Indicates if the browser should keep any streams used after the end of a transfer
        /// </summary>
        /// <value>If true, the streams are closed, if false, they are  kept open.</value>
        public bool CloseStreamsAfterTransfer
        {
            get { return closeStreamsAfterTransfer; }
            set { closeStreamsAfterTransfer = value; }
        }

        /// <summary>
        /// By default the caller's streams are closed once a transfer ends.
        /// </summary>
        private bool closeStreamsAfterTransfer = true;

        /// <summary>
        /// Indicates if hidden files are shown in the FTP server's
        /// directory listings.
        /// </summary>
        public bool ShowHiddenFiles
        {
            // Hidden files have no meaning for HTTP links, so this always reads false and the
            // setter throws.
            get { return false; }
            set { throw new System.NotSupportedException("This operation is not currently supported."); }
        }

        /// <summary>
        /// Welcome message; always null as HTTP has none.
        /// </summary>
        public string[] WelcomeMessage => null;

        /// <summary>
        /// Gets the number of bytes transferred in the last transfer.
        /// </summary>
        /// <value>The last bytes transferred.</value>
        public virtual long LastBytesTransferred => lastBytesTransferred;

        /// <summary>
        /// Indicates the name of the last file (path) transferred by the FTP client.
        /// </summary>
        /// <value>The last name of the file.</value>
        public string LastFileTransferred => lastFileTransferred;

        /// <summary>
        /// Indicates if files should be deleted on failure of a file transfer.  The
        /// default value is True.
        /// </summary>
        /// <value><c>true</c> if [delete on failure]; otherwise, <c>false</c>.</value>
        public bool DeleteOnFailure
        {
            get { return deleteOnFailure; }
            set { deleteOnFailure = value; }
        }

        /// <summary>
        /// Returns true if the client is connected to a remote host
        /// </summary>
        public bool IsConnected => connected;

        /// <summary>
        /// Get/set the remote host name.  Overrides base.
        /// </summary>
        /// <value>The name of the remote host.</value>
        public virtual string RemoteHost
        {
            get { return host; }
            set { host = value; }
        }

        /// <summary>
        /// Get/set the user agent string
        /// </summary>
        public virtual string UserAgent
        {
            get { return userAgent; }
            set { userAgent = value; }
        }
        
        /// <summary>
        /// Get/set user name for authentication
        /// </summary>
        public virtual string UserName
        {
            get { return userName; }
            set { userName = value; }
        }

        /// <summary>
        /// Get/set password for authentication
        /// </summary>
        public virtual string Password
        {
            get { return password; }
            set { password = value; }
        }

        /// <summary> 
        /// Socks context for making connections through a socks proxy server
        /// </summary>
        protected internal SocksContext socks = null;

        /// <summary> Received cookies</summary>
        private CookieCollection receivedCookies;

        /// <summary>
        /// Gets the received cookies
        /// </summary>
        /// <value>The cookies.</value>
        public virtual CookieCollection Cookies => receivedCookies;

        /// <summary>
        /// Controls how server certificates are validated for HTTPS connections
        /// </summary>
        public SecureFTPServerValidationType ServerValidation
        {
            get { return serverValidation; }
            set { 
                serverValidation = value;
                try
                {
                    switch (value)
                    {
                        case SecureFTPServerValidationType.None:
                        case SecureFTPServerValidationType.Callback:
                        case SecureFTPServerValidationType.Automatic:
                        case SecureFTPServerValidationType.AutomaticNoNameCheck:
                            // ServicePointManager.ServerCertificateValidationCallback is static,
                            // so whatever is set here applies to every HttpWebRequest in the
                            // AppDomain, not just to this client. A failure is only logged, and
                            // the stored ServerValidation value keeps the new setting.
                            ServicePointManager.ServerCertificateValidationCallback = null;
                            break;
                        default:
                            ServicePointManager.ServerCertificateValidationCallback = null;
                            break;
                    }
                }
                catch (Exception ex)
                {
                    log.Warn("Failed to initialize ServicePointManager.ServerCertificateValidationCallback", ex);
                }

            }
        }
        #endregion

        /// <summary>
        /// Calculates the CRC of a local file.
        /// </summary>
        public uint GetLocalCRC(string path, long offset = 0L, int length = -1)
        {
            return new CRC32().CalculateCRC(path, offset, (long)length);
        }

        /// <summary>
        /// Calculates the CRC of a remote file. Not supported.
        /// </summary>
        public uint GetRemoteCRC(string path, long offset = 0L, int length = -1)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary>
        /// Tests the connection to see if we are still connected to the
        /// FTP server.
        /// </summary>
        /// <returns>True if the connection is still alive, false otherwise.</returns>
        public bool TestConnection()
        {
            // Reports only the flag set by Connect and Quit. No request is made.
            return connected;
        }

        /// <summary> Connects to the remote server
        /// </summary>
        public virtual void Connect()
        {
            // No network traffic happens here. Connect only sets the flag and drops cookies from
            // an earlier session, and the operations in this class do not test the flag.
            receivedCookies = null;
            connected = true;
        }

        /// <summary>
        /// Disconnects from the remote host.
        /// </summary>
        public void Quit()
        {
            connected = false;
            receivedCookies = null;
        }

        /// <summary>
        /// Disconnects the client and returns immediately terminating all commands.
        /// </summary>
        public void QuitImmediately()
        {
            connected = false;
            receivedCookies = null;
        }

        /// <summary>
        /// Downloads a remote file to a byte array.
        /// </summary>
        /// <param name="remoteFile"></param>
        /// <returns>File content in a byte array. 
        /// If resource is a directory, the byte array contains an html page of the contents.</returns>
        public byte[] Get(string remoteFile)
        {
            log.Debug("Get(" + remoteFile + ")");
            using (MemoryStream m_Output = new MemoryStream())
            {
                Get(m_Output, remoteFile);
                // ToArray still works after the MemoryStream has been closed, which happens inside
                // Get when CloseStreamsAfterTransfer is true.
                return m_Output.ToArray();
            }
        }

        /// <summary> Puts bytes to a remote file.
        /// </summary>
        public void Put(byte[] bytes, string remoteFile)
        {
            Put(bytes, remoteFile, false);
        }

        /// <summary> 
        /// Puts a range of bytes to a remote file.
        /// </summary>
        public virtual void Put(byte[] bytes, string remoteFile, bool append)
        {
            System.IO.MemoryStream in_Renamed = new System.IO.MemoryStream(bytes);
            Put(in_Renamed, remoteFile, append);
            in_Renamed.Close();
        }

        /// <summary>
        /// Gets a remote file
        /// </summary>
        /// <param name="destStream"></param>
        /// <param name="remoteFile"></param>
        public void Get(Stream destStream, string remoteFile)
        {
            log.Debug("Get(stream, " + remoteFile + ")");

            IFtpTransferChannel httpRequest = CreateRequest(remoteFile);
            lastFileTransferred = httpRequest.GetRequestUri();

            if (TransferStartedEx != null)
            {
                TransferEventArgs e = new TransferEventArgs(
                                destStream, 
                                remoteFile, 
                                TransferDirection.DOWNLOAD,
                                transferType);
                TransferStartedEx(this, e);
            }
            
            InitResume();

            try
            {
                if (transferType == FTPTransferType.ASCII)
                {
                    GetASCII(destStream, remoteFile, httpRequest);
                }
                else
                {
                    GetBinary(destStream, remoteFile, httpRequest);
                }
            }
            catch (System.SystemException e)
            {
                log.Error("SystemException in Get(Stream,string)", e);
                throw;
            }

            if (TransferCompleteEx != null)
            {
                TransferEventArgs e = new TransferEventArgs(
                                destStream, 
                                remoteFile, 
                                TransferDirection.DOWNLOAD,
                                transferType);
                TransferCompleteEx(this, e);
            }
        }

        /// <summary>
        /// Gets a remote file
        /// </summary>
        /// <param name="localPath">Local path or directory</param>
        /// <param name="remoteFile">Remote file</param>
        public virtual void Get(string localPath, string remoteFile)
        {
            log.Debug("Get(" + localPath + ", " + remoteFile + ")");

            var httpRequest = CreateRequest(localPath, remoteFile);
            lastFileTransferred = httpRequest.GetRequestUri();

            // When localPath is a directory, the remote name is appended to it, so "dl" with
            // "a.txt" gives "dl\a.txt".
            if (localPath != null && Directory.Exists(localPath))
            {
                localPath = Path.Combine(localPath, remoteFile);
                log.Debug("Setting local path to " + localPath);
            }
            if (TransferStartedEx != null)
            {
                var e = new TransferEventArgs(
                                localPath, 
                                remoteFile, 
                                TransferDirection.DOWNLOAD,
                                transferType);
                TransferStartedEx(this, e);
                // A TransferStartedEx handler may redirect the local file, and the path it leaves
                // in the event arguments is used for the transfer and for the completion event.
                localPath = e.LocalFilePath;
            }
            
            InitResume();

            try
            {
                if (transferType == FTPTransferType.ASCII)
                {
                    GetASCII(localPath, remoteFile, httpRequest);
                }
                else
                {
                    GetBinary(localPath, remoteFile, httpRequest);
                }
            }
            catch (System.IO.IOException e)
            {
                log.Error("SystemException in Get(string,string)", e);
                throw;
            }

            if (TransferCompleteEx != null)
            {
                TransferEventArgs e = new TransferEventArgs(localPath, remoteFile, TransferDirection.DOWNLOAD, transferType);
                TransferCompleteEx(this, e);
            }
        }

        /// <summary>
        /// Resets the cancel flag and the resume marker
        /// </summary>
        private void InitResume()
        {
            cancelTransfer = false;
            resumeMarker = 0;
        }

        /// <summary>
        /// Prepares the state for an upload
        /// </summary>
        private void InitTransfer()
        {
            InitResume();
        }

        #region RequestBuilding

        internal virtual IFtpTransferChannel CreateRequest(string localFile, string remoteFile)
        {
            return CreateRequest(remoteFile);
        }

        internal virtual IFtpTransferChannel CreateRequest(string remoteFile)
        {
            // The licence is checked on every request build, so without a valid licence every
            // remote operation throws before any network traffic.
            CheckLicense();

            string url = "";
            // Absolute http: and https: URLs are used as given, ignoring the host, the port and
            // the current directory. The test is case-sensitive, so "HTTP:" is treated as a
            // relative path.
            if (remoteFile.StartsWith("http:") ||
                remoteFile.StartsWith("https:"))
            {
                url = remoteFile;
            }
            else
            {
                if (host.IndexOf("//") <= 0)
                {
                    url = "http://";
                }
                url = url + host;
                // Port 80 is left out of the URL. Any other port is appended after the host.
                if (controlPort != 80)
                {
                    url = url + ":" + controlPort.ToString();
                }
                // Path.Combine may join with '\' and returns remoteFile alone when it is rooted,
                // so all backslashes are then turned into '/'. For example, "/docs" and "a.txt"
                // give "/docs\a.txt", then "/docs/a.txt", and with host "h" and port 8080 the
                // result is "h:8080/docs/a.txt" after the scheme. Characters that are invalid in
                // Windows paths, such as '|' or '"', make Path.Combine throw.
                url += Path.Combine(currentDirectory, remoteFile);
                url = url.Replace("\\", "/");
            }
            // Parameters go into the query string only for GET. For other methods they are passed
            // to the request object below. '&' is used instead of '?' when the URL already has a
            // query.
            if (method == EnterpriseDT.Net.Ftp.Http.HttpMethod.GET &&
                parameters.Count > 0)
            {
                if (url.IndexOf('?') < 0)
                {
                    url += "?";
                }
                else
                {
                    url += "&";
                }
                url += BuildQueryString(parameters);
            }
            log.Debug("Get: URL=" + url);
            // Every request carries the cookies kept from the last response that set any, plus the
            // current proxy settings.
            return new HttpRequests.HttpWebRequestWrapper(url, method, this.transferType, parameters, timeout, this.userAgent, userName, password, this.receivedCookies, ProxySettings);
        }

        internal static String BuildQueryString(NameValueCollection values)
        {
            // Joins the pairs with '&' and no leading separator, so {a=1, b=2} gives "a=1&b=2" and
            // an empty collection gives "". A key with several values yields them comma-joined, as
            // the NameValueCollection indexer returns them. Names and values are not escaped, so
            // they must already be URL-safe.
            var sb = new StringBuilder();
            String[] keys = values.AllKeys;
            for (int i = 0; i < keys.Length; i++)
            {
                sb.Append(keys[i]).Append("=").Append(values[keys[i]]);
                if (i + 1 < keys.Length)
                {
                    sb.Append("&");
                }
            }
            return sb.ToString();
        }

        #endregion

        private void UpdateResponseState(IHttpResponse response)
        {
            // Accepts null because the catch blocks call it with a response that may never have
            // been assigned.
            if (response != null)
            {
                log.Debug("StatusCode=" + response.GetStatusCode().ToString());
            }
            else
            {
                log.Debug("Null response");
            }
        }


        /// <summary>
        /// Gets a remote file in ASCII mode
        /// </summary>
        private void GetASCII(string localPath, string remoteFile, IFtpTransferChannel request)
        {
            log.Debug("GetASCII(" + localPath + ", " + remoteFile + ")");

            FileInfo file = new FileInfo(localPath);
            StreamWriter streamWriter = null;
            if (file.Exists)
            {
                if ((file.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                {
                    throw new FTPException(localPath + " is readonly - cannot write");
                }
                // An existing file is checked for read-only and test-opened for writing, without
                // truncation, before the response is requested. A read-only file therefore raises
                // before anything is read from the server.
                new FileStream(localPath, FileMode.Open, FileAccess.Write).Close();
            }

            System.SystemException ex = null;
            lastBytesTransferred = 0;
            lastFileTransferred = null;

            IHttpResponse response = null;
            try
            {
                response = request.GetResponse();
                UpdateResponseState(response);
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK)
                {
                    throw new FTPException("Failed to retrieve file '" + remoteFile + "': " + response.GetStatusDescription());
                }
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }

            // Cookies are replaced only when this response set at least one. Otherwise the earlier
            // cookies stay and go with later requests. Connect and Quit discard them.
            if (response.Cookies.Count > 0)
            {
                receivedCookies = response.Cookies;
            }

            // A new file is created only once the status check above has passed.
            if (streamWriter == null)
            {
                streamWriter = defaultEncoding == null ?
                    new StreamWriter(localPath) : new StreamWriter(localPath, false, defaultEncoding);
            }

            //This next section actually gets the file...
            StreamReader dataStreamReader = null;
            try
            {
                System.IO.Stream dataStream = response.GetResponseStream();
                
                dataStreamReader = defaultEncoding == null ?
                    new StreamReader(dataStream) :
                    new StreamReader(dataStream, defaultEncoding);

                long bytesRead = 0;
                string l = null;
                DateTime startTime = DateTime.Now;
                if (null != throttler)
                {
                    throttler.Reset();
                }

                while (((l = ReadLineFrom
                    (dataStreamReader)) != null) && (!cancelTransfer))
                {
                    // Progress counts characters plus two for a CRLF, not encoded bytes, so the
                    // line "abc" counts as 5. With the single-byte default encoding and CRLF input
                    // this equals the bytes received. LF-only input counts one extra per line.
                    lastBytesTransferred += l.Length + 2;
                    bytesRead += l.Length + 2;
                    // ReadLine strips any line ending and WriteLine writes Environment.NewLine, so
                    // ASCII mode rewrites every line ending, and a last line without a newline
                    // gets one.
                    streamWriter.WriteLine(l);

                    // Listing downloads are never throttled.
                    if (null != throttler && (false == currentlyListing))
                    {
                        throttler.ThrottleTransfer(lastBytesTransferred);
                    }

                    if ((false == currentlyListing) || (true == currentlyListing && transferNotifyListings))
                    {
                        if ((null != BytesTransferred) && (false == cancelTransfer))
                        {
                            // bytesRead counts only since the last event. With the default 4096
                            // interval and 1000-character lines (1002 counted each), an event
                            // fires after every fifth line at 5010, and the counter then starts
                            // again from zero.
                            if (bytesRead >= monitorInterval)
                            {
                                BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, 0));
                                bytesRead = 0;
                            }
                        }
                    }
                }
            }
            catch (System.SystemException e)
            {
                ex = e;
            }
            //Close output streams etc
            try
            {
                streamWriter.Close();
            }
            catch (System.SystemException e)
            {
                log.Warn("Caught exception closing output stream", e);
            }
            //Close input streams etc
            try
            {
                if (null != dataStreamReader)
                {
                    dataStreamReader.Close();
                }
            }
            catch (System.SystemException e)
            {
                log.Warn("Caught exception closing data socket", e);
            }
            try
            {
                response.Close();
            }
            catch (System.SystemException e)
            {
                log.Warn("Caught exception closing response", e);
            }

            //Any errors so far will cause delete
            if (null != ex)
            {
                if (deleteOnFailure)
                {
                    file.Delete();
                }
                //Now rethrow the exception
                log.Error("Caught exception", ex);
                throw ex;
            }
            
            // The final event reports the total, so listeners see the last figure even when the
            // last interval was never reached.
            if ((null != BytesTransferred) && (false == cancelTransfer))
            {
                BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, 0));
            }
        }

        /// <summary>
        /// Gets a remote file in ASCII mode
        /// </summary>
        private void GetASCII(System.IO.Stream destStream, string remoteFile, IFtpTransferChannel request)
        {
            log.Debug("GetASCII(stream, " + remoteFile + ")");

            StreamWriter streamWriter = defaultEncoding == null ?
                                        new StreamWriter(destStream) : new StreamWriter(destStream, defaultEncoding);

            StreamReader dataStreamReader = null;
            IHttpResponse response = null;
            try
            {
                response = request.GetResponse();
                UpdateResponseState(response);
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK)
                {
                    throw new FTPException("Failed to retrieve file '" + remoteFile + "': " + response.GetStatusDescription());
                }
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }

            if (response.Cookies.Count > 0)
            {
                receivedCookies = response.Cookies;
            }

            System.SystemException ex = null;
            lastBytesTransferred = 0;

            try
            {
                System.IO.Stream dataStream = response.GetResponseStream();
                
                dataStreamReader = defaultEncoding == null ?
                    new StreamReader(dataStream) : new StreamReader(dataStream, defaultEncoding);

                var bytesRead = 0L;
                string l = null;
                DateTime startTime = DateTime.Now;
                if (null != throttler)
                {
                    throttler.Reset();
                }
                while (((l = ReadLineFrom(dataStreamReader)) != null) && (!cancelTransfer))
                {
                    lastBytesTransferred += l.Length + 2;
                    bytesRead += l.Length + 2;
                    streamWriter.WriteLine(l);

                    if (null != this.throttler && (false == this.currentlyListing))
                    {
                        throttler.ThrottleTransfer(lastBytesTransferred);
                    }

                    if ((false == this.currentlyListing) || (true == this.currentlyListing && this.transferNotifyListings))
                    {
                        if ((null != BytesTransferred) && (false == cancelTransfer))
                        {
                            if (bytesRead >= monitorInterval)
                            {
                                BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, 0));
                                bytesRead = 0;
                            }
                        }
                    }
                }
                // The flush pushes the writer's buffered text into destStream, which matters when
                // the writer is left open because CloseStreamsAfterTransfer is false.
                streamWriter.Flush();
            }
            catch (System.SystemException e)
            {
                ex = e;
            }
            try
            {
                if (closeStreamsAfterTransfer)
                {
                    streamWriter.Close();
                }
            }
            catch (System.SystemException e)
            {
                log.Warn("Caught exception closing output stream", e);
            }
            try
            {
                if (dataStreamReader != null)
                {
                    dataStreamReader.Close();
                }
            }
            catch (System.SystemException e)
            {
                log.Warn("Caught exception closing data socket", e);
            }
            try
            {
                response.Close();
            }
            catch (System.SystemException e)
            {
                log.Warn("Caught exception closing response", e);
            }

            //Any errors so far will cause download to be incomplete
            if (null != ex)
            {
                log.Error("Caught exception", ex);
                throw ex;
            }

            if ((false == this.currentlyListing) || (true == this.currentlyListing && this.transferNotifyListings))
            {
                if ((null != BytesTransferred) && (false == cancelTransfer))
                {
                    BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, 0));
                }
            }
        }

        /// <summary>
        /// Gets a remote file in BINARY mode
        /// </summary>
        private void GetBinary(string localPath, string remoteFile, IFtpTransferChannel request)
        {
            log.Debug("GetBinary(" + localPath + ", " + remoteFile + ")");

            FileInfo file = new FileInfo(localPath);
            // A resume appends to the existing local file. Otherwise Create truncates the file or
            // makes a new one.
            FileMode act = doResume ? FileMode.Append : FileMode.Create;

            BufferedStream stream = null;
            if (file.Exists)
            {
                if ((file.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                {
                    throw new FTPException(localPath + " is readonly - cannot write");
                }
                if (doResume)
                {
                    // A zero marker means no explicit offset was given, so the length of the local
                    // file becomes the offset. A 10,000-byte partial file asks the server for
                    // bytes from offset 10,000 onward.
                    if (0 == resumeMarker)
                    {
                        resumeMarker = file.Length;
                    }
                    else
                    {
                        log.Debug("Resume marker already set explicitly: " + resumeMarker.ToString());
                    }
                }
                else
                {
                    resumeMarker = 0;
                }
                log.Debug("Local file exists. ResumeMarker=" + resumeMarker.ToString());
                // For an existing file a test open, without truncation, is made before the response
                // is requested, so a file that cannot be opened fails here without reading anything
                // from the server.
                new FileStream(localPath, FileMode.Open, FileAccess.Write).Close();
            }
            // A range is requested only when resuming with a positive offset. AddRange takes an
            // int here, so the long marker is cast down, and the offset must not exceed
            // int.MaxValue (2,147,483,647 bytes) for the range to match the local file.
            if (doResume && resumeMarker > 0)
            {
                int value = (int)resumeMarker;
                log.Debug("Adding range=" + value.ToString());
                request.AddRange(value);
            }
            
            IHttpResponse response = null;
            try
            {
                response = request.GetResponse();
                UpdateResponseState(response);
                // A status other than 200 or 206 raises only while resuming. Outside a resume this
                // test lets any status through, and the body is written as it is received.
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK &&
                    response.GetStatusCode() != System.Net.HttpStatusCode.PartialContent && doResume)
                {
                    throw new FTPException("Failed to retrieve file '" + remoteFile + "': " + response.GetStatusDescription());
                }
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }

            if (response.Cookies.Count > 0)
            {
                receivedCookies = response.Cookies;
            }

            // A file that did not exist is created only after a response has been obtained, so a
            // request that fails leaves no empty local file behind.
            if (stream == null)
            {
                stream = new BufferedStream(new FileStream(localPath, act));
            }

            //This next section actually gets the file...
            BufferedStream dataStreamReader = null;
            lastBytesTransferred = 0;
            System.SystemException ex = null;
            try
            {
                dataStreamReader = new BufferedStream(response.GetResponseStream());

                long bytesRead = 0;
                // With the default 32700-byte buffer and a 4096-byte interval, every full read is
                // already past the interval, so a listener gets roughly one event per chunk.
                var chunk = new byte[transferBufferSize];
                DateTime startTime = DateTime.Now;
                if (null != throttler)
                {
                    throttler.Reset();
                }
                int count;
                while (((count = ReadChunk(dataStreamReader, chunk, transferBufferSize)) > 0) && (!cancelTransfer))
                {
                    stream.Write(chunk, 0, count);
                    lastBytesTransferred += count;
                    bytesRead += count;

                    if ((null != throttler) && (false == currentlyListing))
                    {
                        throttler.ThrottleTransfer(lastBytesTransferred);
                    }

                    if ((false == currentlyListing) || (true == currentlyListing && transferNotifyListings))
                    {
                        if ((null != BytesTransferred) && (false == cancelTransfer))
                        {
                            if (bytesRead >= monitorInterval)
                            {
                                // The third argument carries the resume offset, so listeners can
                                // add it to the bytes received in this session.
                                BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, resumeMarker));
                                bytesRead = 0;
                            }
                        }
                    }
                }
            }
            catch (System.SystemException e)
            {
                ex = e;
            }
            finally
            {
                // Resume state is cleared in every outcome, so Resume() or ResumeDownload()
                // applies to one download only and must be called again before the next one.
                this.doResume = false;
                this.resumeMarker = 0;
                try
                {
                    stream.Close();
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing output stream", e);
                }
                try
                {
                    if (null != dataStreamReader)
                    {
                        dataStreamReader.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing data socket", e);
                }
                try
                {
                    response.Close();
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing response", e);
                }
                // On failure the local file is deleted when DeleteOnFailure is set, which also
                // removes the bytes kept from an earlier attempt at a resumed file. Cancellation
                // is not a failure: the loop just stops, and the partial file stays for a later
                // resume.
                if (null != ex)
                {
                    if (deleteOnFailure)
                    {
                        file.Delete();
                    }
                    //Now rethrow the exception
                    log.Error("Caught exception", ex);
                    throw ex;
                }
                
                if ((false == currentlyListing) || (true == currentlyListing && transferNotifyListings))
                {
                    if ((null != BytesTransferred) && (false == cancelTransfer))
                    {
                        BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, resumeMarker));
                    }
                }
                log.Debug("Transferred " + lastBytesTransferred.ToString() + " bytes from remote host");
            }
        }

        /// <summary>
        /// Gets a remote file in BINARY mode
        /// </summary>
        private void GetBinary(System.IO.Stream stream, string remoteFile, IFtpTransferChannel request)
        {
            log.Debug("GetBinary(stream, " + remoteFile + ")");

            if (doResume && resumeMarker > 0)
            {
                int value = (int)resumeMarker;
                log.Debug("Adding range=" + value.ToString());
                request.AddRange(value);
            }

            IHttpResponse response = null;
            try
            {
                response = request.GetResponse();
                UpdateResponseState(response);
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK &&
                    response.GetStatusCode() != System.Net.HttpStatusCode.PartialContent && doResume)
                {
                    throw new FTPException("Failed to retrieve file '" + remoteFile + "': " + response.GetStatusDescription());
                }
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }

            if (response.Cookies.Count > 0)
            {
                receivedCookies = response.Cookies;
            }

            // The caller's stream is wrapped so that small reads are batched. Whatever the wrapper
            // still holds must be flushed before the stream is used.
            var outputStream = new BufferedStream(stream);

            //This next section actually gets the file...
            BufferedStream dataStreamReader = null;
            lastBytesTransferred = 0;

            System.SystemException ex = null;
            try
            {
                dataStreamReader = new BufferedStream(response.GetResponseStream());

                long bytesRead = 0;
                var chunk = new byte[transferBufferSize];
                DateTime startTime = DateTime.Now;
                if (null != this.throttler)
                {
                    this.throttler.Reset();
                }
                int count;
                while (((count = ReadChunk(dataStreamReader,
                                                            chunk,
                                                            transferBufferSize)) > 0) && (!cancelTransfer))
                {
                    outputStream.Write(chunk, 0, count);
                    lastBytesTransferred += count;
                    bytesRead += count;

                    if (null != this.throttler && (false == currentlyListing))
                    {
                        throttler.ThrottleTransfer(lastBytesTransferred);
                    }

                    if ((false == currentlyListing) || (true == currentlyListing && transferNotifyListings))
                    {
                        if ((null != BytesTransferred) && (false == cancelTransfer))
                        {
                            if (bytesRead >= monitorInterval)
                            {
                                BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, resumeMarker));
                                bytesRead = 0;
                            }
                        }
                    }
                }
                // This flush is needed when CloseStreamsAfterTransfer is false. The BufferedStream
                // is then never closed, and without the flush its last buffered bytes would never
                // reach the caller's stream.
                outputStream.Flush();
            }
            catch (System.SystemException e)
            {
                ex = e;
            }
            finally
            {
                this.doResume = false;
                this.resumeMarker = 0;
                try
                {
                    // Closing the BufferedStream also closes the caller's stream. Set
                    // CloseStreamsAfterTransfer to false to keep that stream usable after the
                    // download.
                    if (this.closeStreamsAfterTransfer)
                    {
                        outputStream.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing output stream", e);
                }
                try
                {
                    if (dataStreamReader != null)
                    {
                        dataStreamReader.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing data socket", e);
                }
                try
                {
                    response.Close();
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing response", e);
                }
                // Unlike the file variant, nothing is deleted here, because the caller owns the
                // stream and may keep the partial data.
                if (null != ex)
                {
                    //Now rethrow the exception
                    log.Error("Caught exception", ex);
                    throw ex;
                }
                
                if ((false == currentlyListing) || (true == currentlyListing && transferNotifyListings))
                {
                    if ((null != BytesTransferred) && (false == cancelTransfer))
                    {
                        BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, resumeMarker));
                    }
                }
                log.Debug("Transferred " + lastBytesTransferred.ToString() + " bytes from remote host");
            }
        }

        /// <summary> Reads into the chunk array.
        /// </summary>
        internal virtual int ReadChunk(System.IO.Stream input, byte[] chunk, int chunksize)
        {
            // The read methods are virtual hooks for subclasses. Read may return fewer bytes than
            // chunksize, and 0 means end of stream.
            return input.Read(chunk, 0, chunksize);
        }

        /// <summary> Reads a character</summary>
        /// <throws>  IOException </throws>
        internal virtual int ReadChar(System.IO.StreamReader input)
        {
            return input.Read();
        }

        /// <summary> Reads a line</summary>
        /// <throws>  IOException </throws>
        internal virtual string ReadLineFrom(System.IO.StreamReader input)
        {
            // Returns null at end of stream, which ends the ASCII loops.
            return input.ReadLine();
        }

        /// <summary> Puts a local file to a remote file.
        /// </summary>
        /// <param name="localPath">Local file path.</param>
        /// <param name="remoteFile">Remote file name.</param>
        public void Put(string localPath, string remoteFile)
        {
            Put(localPath, remoteFile, false);
        }

        /// <summary>
        /// Puts a local file to a remote file.
        /// </summary>
        /// <param name="localPath">The local path</param>
        /// <param name="remoteFile">The remote file</param>
        /// <param name="append">Flag to append</param>
        public virtual void Put(string localPath, string remoteFile, bool append)
        {
            log.Debug("Put(" + localPath + ", " + remoteFile + "," + append.ToString() + ")");

            IFtpTransferChannel httpRequest = CreateRequest(localPath, remoteFile);
            // The method is changed to PUT after the request is built, so for this request the
            // HttpMethod property only affects whether parameters are placed in the URL.
            httpRequest.SetMethod("PUT");
            lastFileTransferred = httpRequest.GetRequestUri();
            if (localPath != null && Directory.Exists(localPath))
            {
                localPath = Path.Combine(localPath, remoteFile);
                log.Debug("Setting local path to " + localPath);
            }

            if (TransferStartedEx != null)
            {
                TransferEventArgs e = new TransferEventArgs(
                                localPath, 
                                remoteFile, 
                                TransferDirection.UPLOAD,
                                transferType);
                TransferStartedEx(this, e);
                localPath = e.LocalFilePath;
            }

            InitTransfer();

            try
            {
                if (transferType == FTPTransferType.ASCII)
                {
                    PutASCII(localPath, remoteFile, httpRequest);
                }
                else
                {
                    PutBinary(localPath, remoteFile, httpRequest);
                }
            }
            catch (System.IO.IOException e)
            {
                log.Error("SystemException in Put(string,string)", e);
                throw;
            }
            if (null != TransferCompleteEx)
            {
                TransferEventArgs e = new TransferEventArgs(
                                                localPath, 
                                                remoteFile, 
                                                TransferDirection.UPLOAD,
                                                transferType);
                TransferCompleteEx(this, e);
            }
        }

        /// <summary>
        /// Puts a local file to a remote file.
        /// </summary>
        /// <param name="srcStream">The local stream.</param>
        /// <param name="remoteFile">The remote file.</param>
        /// <returns>The number of bytes transferred or -1 if the number of bytes cannot be determined</returns>
        public long Put(Stream srcStream, string remoteFile)
        {
            return Put(srcStream, remoteFile, false);
        }

        /// <summary>
        /// Puts a local file to a remote file.
        /// </summary>
        /// <param name="srcStream">The local stream.</param>
        /// <param name="remoteFile">The remote file.</param>
        /// <param name="append">Flag to indicate resume</param>
        /// <returns>The number of bytes transferred or -1 if the number of bytes cannot be determined</returns>
        public virtual long Put(Stream srcStream, string remoteFile, bool append)
        {
            // Unlike the path overload, lastFileTransferred is not updated here.
            IFtpTransferChannel httpRequest = CreateRequest(remoteFile);
            httpRequest.SetMethod("PUT");

            if (TransferStartedEx != null)
            {
                TransferEventArgs e = new TransferEventArgs(
                                srcStream, 
                                remoteFile, 
                                TransferDirection.UPLOAD,
                                transferType);
                TransferStartedEx(this, e);
            }

            InitTransfer();

            try
            {
                if (transferType == FTPTransferType.ASCII)
                {
                    PutASCII(srcStream, remoteFile, httpRequest, false);
                }
                else
                {
                    PutBinary(srcStream, remoteFile, httpRequest, false);
                }
            }
            catch (System.IO.IOException e)
            {
                log.Error("SystemException in Put(string,string)", e);
                throw;
            }

            if (null != TransferCompleteEx)
            {
                TransferEventArgs e = new TransferEventArgs(
                                                srcStream, 
                                                remoteFile, 
                                                TransferDirection.UPLOAD,
                                                transferType);
                TransferCompleteEx(this, e);
            }

            // The count comes from the upload loop. In ASCII mode it counts characters plus 2 per
            // line, not encoded bytes.
            return lastBytesTransferred;
        }

        private void PutASCII(string srcFilePath, string remoteName, IFtpTransferChannel request)
        {
            log.Debug("PutASCII(" + srcFilePath + ", " + remoteName + ")");

            System.IO.Stream file = null;
            try
            {
                file = new System.IO.FileStream(srcFilePath, FileMode.Open, FileAccess.Read, FileShare.Read);
            }
            catch (System.Exception e)
            {
                var msg = "Failed to open file '" + srcFilePath + "'";
                log.Error(msg, e);
                throw new FTPException(msg);
            }
            PutASCII(file, remoteName, request, true);
        }

        private void PutASCII(System.IO.Stream file, string remoteName, IFtpTransferChannel request, bool closeInput)
        {
            StreamReader input = null;
            StreamWriter output = null;
            System.Exception ex = null;
            lastBytesTransferred = 0;

            try
            {
                input = defaultEncoding == null ?
                    new StreamReader(file) : new StreamReader(file, defaultEncoding);
                output = defaultEncoding == null ?
                    new StreamWriter(request.GetRequestStream()) : new StreamWriter(request.GetRequestStream(), defaultEncoding);
                long bytesRead = 0;
                string line = null;
                DateTime startTime = DateTime.Now;
                if (null != throttler)
                {
                    throttler.Reset();
                }
                while (((line = input.ReadLine()) != null) && (!cancelTransfer))
                {
                    // Each line is sent with CRLF whatever its ending was in the source, and it is
                    // counted as its characters plus 2.
                    lastBytesTransferred += line.Length + 2;
                    bytesRead += line.Length + 2;
                    output.Write(line);
                    output.Write("\r\n");

                    if (null != throttler)
                    {
                        throttler.ThrottleTransfer(lastBytesTransferred);
                    }

                    if ((null != BytesTransferred) && (false == cancelTransfer))
                    {
                        if (bytesRead >= monitorInterval)
                        {
                            BytesTransferred(this, new BytesTransferredEventArgs(remoteName, lastBytesTransferred, 0));
                            bytesRead = 0;
                        }
                    }
                }
            }
            catch (System.Exception e)
            {
                log.Error("Caught exception " + e.Message);
                ex = e;
            }
            finally
            {
                try
                {
                    // Closing the raw stream and then the reader releases a file opened by the
                    // path overload. When neither flag is set, the caller's stream stays open.
                    if (closeInput || closeStreamsAfterTransfer)
                    {
                        log.Debug("Closing source stream");
                        file.Close();
                        if (input != null)
                            input.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing stream", e);
                }
                try
                {
                    if (null != output)
                    {
                        output.Flush();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception flushing output-stream", e);
                }
                try
                {
                    if (null != output)
                    {
                        output.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing output-stream", e);
                }
                if (null != ex)
                {
                    log.Error("Caught exception", ex);
                    throw ex;
                }
                if (null != BytesTransferred && false == this.cancelTransfer)
                {
                    BytesTransferred(this, new BytesTransferredEventArgs(remoteName, lastBytesTransferred, 0));
                }
            }
            IHttpResponse response = null;
            try
            {
                response = request.GetResponse();
                UpdateResponseState(response);
                // As with binary uploads, 201 Created, 200 OK and 204 No Content count as success.
                if (response.GetStatusCode() != System.Net.HttpStatusCode.Created &&
                    response.GetStatusCode() != System.Net.HttpStatusCode.OK &&
                    response.GetStatusCode() != System.Net.HttpStatusCode.NoContent)
                {
                    throw new FTPException("Failed to upload file '" + remoteName + "': " + response.GetStatusDescription());
                }
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            if (response.Cookies.Count > 0)
            {
                receivedCookies = response.Cookies;
            }
        }

        private void PutBinary(string localPath, string remoteFile, IFtpTransferChannel request)
        {
            log.Debug("PutBinary(" + localPath + ", " + remoteFile + ")");

            System.IO.Stream file = null;
            try
            {
                file = new System.IO.FileStream(localPath, FileMode.Open, FileAccess.Read, FileShare.Read);
            }
            catch (System.Exception e)
            {
                var msg = "Failed to open file '" + localPath + "'";
                log.Error(msg, e);
                throw new FTPException(msg);
            }
            PutBinary(file, remoteFile, request, true);
        }

        private void PutBinary(System.IO.Stream srcStream, string remoteFile, IFtpTransferChannel request, bool closeSource)
        {
            // The content length is the whole stream's Length, not what remains from its current
            // position. A stream that cannot seek throws NotSupportedException here, before
            // anything is sent.
            request.SetContentLength(srcStream.Length);

            BufferedStream inputStream = null;
            BufferedStream outputStream = null;
            System.Exception ex = null;
            lastBytesTransferred = 0;

            try
            {
                inputStream = new BufferedStream(srcStream);
                outputStream = new BufferedStream(request.GetRequestStream());

                var chunk = new byte[transferBufferSize];

                long bytesRead = 0;
                int count;
                DateTime startTime = DateTime.Now;
                if (null != throttler)
                {
                    throttler.Reset();
                }
                // Read returning 0 ends the loop. Uploads are throttled and report progress
                // whether or not a listing is in progress.
                while (((count = inputStream.Read(chunk, 0, chunk.Length)) > 0) && (!cancelTransfer))
                {
                    outputStream.Write(chunk, 0, count);
                    lastBytesTransferred += count;
                    bytesRead += count;

                    if (null != throttler)
                    {
                        throttler.ThrottleTransfer(lastBytesTransferred);
                    }

                    if ((null != BytesTransferred) && (false == cancelTransfer))
                    {
                        if (bytesRead >= monitorInterval)
                        {
                            BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, resumeMarker));
                            bytesRead = 0;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                log.Error("Caught exception " + e.Message);
                ex = e;
            }
            finally
            {
                this.doResume = false;
                this.resumeMarker = 0;
                try
                {
                    // The path overloads pass closeSource as true because they opened the file
                    // themselves. Stream callers keep their stream unless
                    // CloseStreamsAfterTransfer is set. Closing the BufferedStream closes
                    // srcStream as well.
                    if (closeSource || closeStreamsAfterTransfer)
                    {
                        log.Debug("Closing source stream");
                        if (inputStream != null)
                            inputStream.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing stream", e);
                }
                // Flushing and closing ends the request body. The response is requested only after
                // this, so an error while sending is thrown before GetResponse is reached.
                try
                {
                    if (null != outputStream)
                    {
                        outputStream.Flush();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception flushing output-stream", e);
                }
                try
                {
                    if (null != outputStream)
                    {
                        outputStream.Close();
                    }
                }
                catch (System.SystemException e)
                {
                    log.Warn("Caught exception closing output-stream", e);
                }
                if (null != ex)
                {
                    log.Error("Caught exception", ex);
                    throw ex;
                }
                
                if (null != BytesTransferred && false == cancelTransfer)
                {
                    BytesTransferred(this, new BytesTransferredEventArgs(remoteFile, lastBytesTransferred, resumeMarker));
                }
                log.Debug("Transferred " + lastBytesTransferred.ToString() + " bytes to remote host");
            }

            IHttpResponse response = null;
            try
            {
                response = request.GetResponse();
                UpdateResponseState(response);
                // 201 Created, 200 OK and 204 No Content count as a successful upload.
                if (response.GetStatusCode() != System.Net.HttpStatusCode.Created &&
                    response.GetStatusCode() != System.Net.HttpStatusCode.OK &&
                    response.GetStatusCode() != System.Net.HttpStatusCode.NoContent)
                {
                    throw new FTPException("Failed to upload file '" + remoteFile + "': " + response.GetStatusDescription());
                }
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            if (response.Cookies.Count > 0)
            {
                receivedCookies = response.Cookies;
            }
        }

        /// <summary>
        /// Changes the current directory to the parent directory.
        /// </summary>
        public void CdUp()
        {
            // The root is left unchanged. Trailing slashes are trimmed first, so both "/a/b/" and
            // "/a/b" become "/a".
            if (currentDirectory != "/")
            {
                currentDirectory = currentDirectory.TrimEnd(new[] {'/'});
                int pos = currentDirectory.LastIndexOf('/');
                if (pos > 0)
                {
                    currentDirectory = currentDirectory.Substring(0, pos);
                }
                else if (pos == 0)
                {
                    currentDirectory = "/";
                }
            }
        }

        /// <summary>Changes the current directory.</summary>
        /// <param name="dir">The directoyr to change to</param>
        public virtual void ChDir(string dir)
        {
            if (dir == null)
                throw new System.ArgumentNullException("dir");

            log.Debug("CurrentDir=" + currentDirectory + "; ChangeDir=" + dir);
            // ".." moves up one level. A path that starts with '/' or a scheme replaces the
            // current directory. Anything else is treated as relative to the current directory.
            if (dir == "..")
            {
                CdUp();
            }
            else if (dir.StartsWith("http:") ||
                    dir.StartsWith("/") ||
                     dir.StartsWith("https"))
            {
                currentDirectory = dir;
            }
            else if (currentDirectory.EndsWith("/"))
            {
                currentDirectory = currentDirectory + dir;
            }
            else
            {
                // When the current directory's last element looks like a page (see
                // RemoveLastPathElement), or the current directory is a full URL, that element is
                // removed before dir is added. For example, "/docs/index.html" with "img" gives
                // "/docs/img".
                if (RemoveLastPathElement(currentDirectory))
                {
                    int pos = currentDirectory.LastIndexOf('/');
                    if (pos >= 0)
                    {
                        currentDirectory = currentDirectory.Substring(0, pos);
                    }
                }
                currentDirectory = currentDirectory + "/" + dir;
            }
        }

        /// <summary> Lists files in the current remote directory
        /// </summary>
        public string[] Dir()
        {
            return Dir(null);
        }

        /// <summary>
        /// Lists files in a remote directory using a particular output format
        /// </summary>
        public string[] Dir(string dirname, bool full)
        {
            return Dir(dirname);
        }

        /// <summary>
        /// Lists files in the current remote directory
        /// </summary>
        public virtual string[] Dir(string dirname)
        {
            if (dirname == null)
                dirname = "";

            // Listings are fetched in BINARY so that the page bytes arrive without line
            // conversion.
            FTPTransferType oldType = transferType;
            transferType = FTPTransferType.BINARY;

            byte[] results = null;
            try
            {
                // currentlyListing turns off throttling for this download and, unless
                // TransferNotifyListings is set, its progress events. The finally clears the flag
                // even when Get throws.
                this.currentlyListing = true;
                results = Get(Path.Combine(currentDirectory, dirname));
            }
            finally
            {
                this.currentlyListing = false;
            }

            transferType = oldType;
            // The page is decoded with DataEncoding (UTF-8 when it is null), whatever charset the
            // server declares.
            string strResults = (this.defaultEncoding ?? Encoding.UTF8).GetString(results, 0, results.Length);
            // Returns the href values exactly as written in the page, in document order, with
            // duplicates kept. The pattern uses IgnoreCase without Singleline, so '.' does not
            // cross line breaks. An anchor split over several lines, or one with an unquoted href,
            // is not listed.
            MatchCollection matches = a_href_pattern.Matches(strResults);
            var list = new string[matches.Count];
            int i = 0;
            foreach (Match match in matches)
            {
                string url = match.Groups["url"].Value;
                list[i++] = url;
            }
            return list;
        }

        /// <summary>
        /// Lists files in the current remote directory
        /// </summary>
        /// <param name="dirname">Directory to list files in, null if the current directory</param>
        /// <returns>FTPFile array with file details</returns>
        public virtual FTPFile[] DirDetails(string dirname)
        {
            if (dirname == null)
                dirname = "";

            FTPTransferType oldType = transferType;
            transferType = FTPTransferType.BINARY;
            byte[] results = Get(Path.Combine(currentDirectory, dirname));
            transferType = oldType;
            string strResults = (defaultEncoding ?? Encoding.UTF8).GetString(results, 0, results.Length);
            MatchCollection matches = a_href_pattern.Matches(strResults);
            var list = new FTPFile[matches.Count];
            int i = 0;
            foreach (Match match in matches)
            {
                string url = match.Groups["url"].Value;
                string name = match.Groups["name"].Value;
                bool isDirectory = false;
                isDirectory = IsDirectory(url);
                // HTML gives no size or date, so every entry has size 0 and DateTime(0), and its
                // name is the raw href.
                var file = new FTPFile(url, 0, isDirectory, new DateTime(0));

                list[i++] = file;

                // The handler receives the same FTPFile instance that is placed in the returned
                // array, together with the link text.
                if (ParseHtmlLink != null)
                {
                    var args = new ParseHtmlLinkEventArgs(file, url, name);
                    ParseHtmlLink(this, args);
                }
            }

            return list;
        }

        /// <summary>
        /// Lists files in the specified remote directory.
        /// </summary>
        /// <param name="directory">The remote directory containing the files.</param>
        /// <param name="includeSubdirectories">True to include subdirectories.</param>
        /// <returns>List of file items</returns>
        public virtual FTPFile[] DirDetails(string directory, bool includeSubdirectories)
        {
            // Recursion is handled by ClientRecursiveOperations, which was built with this client
            // and so issues its listings through it.
            if (includeSubdirectories)
                return recursiveOperations.DirDetails(directory);
            return DirDetails(directory);
        }


        /// <summary>
        /// Lists files in a remote directory, calling the callback for each file.
        /// </summary>
        /// <param name="dirname">Remote directory to list files in</param>
        /// <param name="dirListCallback">delegate to allow each record to be added to a file system as files are processed</param>
        /// <returns>Return detailed files similar to the FTP protocol</returns>
        /// <exception cref="NotSupportedException">Th method is not supported by this protocol</exception>
        public virtual FTPFile[] DirDetails(string dirname, FTPFileCallback dirListCallback)
        {
            throw new System.NotSupportedException();
        }

        /// <summary>
        /// A link counts as a directory when it ends in '/', is an absolute URL, or names a page
        /// type. "sub/" and "index.php" give true. "file.zip" gives false.
        /// </summary>
        private bool IsDirectory(string s)
        {
            if (s.EndsWith("/"))
            {
                return true;
            }
            if (RemoveLastPathElement(s))
            {
                return true;
            }
            return false;
        }

        private bool RemoveLastPathElement(string s)
        {
            // Lowercased so that ".HTML" and ".Php" match as well.
            s = s.ToLower();
            if (s.StartsWith("http:") ||
                s.StartsWith("https:"))
            {
                return true;
            }
            string name = s;
            // Only the text after the last '/' is tested, unless '/' is the final character, in
            // which case the whole string is tested. "/a/b.php" tests "b.php".
            int pos = s.LastIndexOf('/');
            if (pos >= 0 &&
                pos + 1 < s.Length)
            {
                name = s.Substring(pos + 1);
            }
            // These are substring tests, not suffix tests. ".htm" also covers ".html" and ".asp"
            // covers ".aspx", and names such as "x.php.bak" or "a.plan" count too.
            if (name.IndexOf(".html") >= 0 ||
                name.IndexOf(".htm") >= 0 ||
                name.IndexOf(".shtml") >= 0 ||
                name.IndexOf(".php") >= 0 ||
                name.IndexOf(".asp") >= 0 ||
                name.IndexOf(".aspx") >= 0 ||
                name.IndexOf(".pl") >= 0 ||
                name.IndexOf(".jsp") >= 0)
            {
                return true;
            }
            return false;
        }

        /// <summary> Lists files in the current remote directory
        /// </summary>
        public FTPFile[] DirDetails()
        {
            return DirDetails("");
        }

        /// <summary> Makes a new remote directory.
        /// </summary>
        public void MkDir(string dir)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary>
        /// print working directory
        /// </summary>
        /// <returns></returns>
        public System.String Pwd()
        {
            return currentDirectory;
        }

        /// <summary>
        /// Removes a remote directory.
        /// </summary>
        /// <param name="dir">The directory to remove</param>
        public void RmDir(string dir)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary>Tell is resource exists <see cref="IFileTransferClient.Exists"/>
        /// </summary>
        public bool Exists(string remoteFile)
        {
            IFtpTransferChannel httpRequest = CreateRequest(remoteFile);
            // HEAD fetches only the status and headers, so no body is transferred.
            httpRequest.SetMethod("HEAD");
            IHttpResponse response = null;
            try
            {
                response = httpRequest.GetResponse();
                UpdateResponseState(response);
                // Any status other than 200 that does not raise an exception means the resource is
                // treated as absent.
                if (response.GetStatusCode() == System.Net.HttpStatusCode.OK)
                {
                    return true;
                }
                return false;
            }
            catch (WebException e)
            {
                // 404, 301 and 410 map to false. Any other error status raises FTPException.
                response = new HttpResponses.HttpWebResponseWrapper((System.Net.HttpWebResponse)e.Response);
                UpdateResponseState(response);
                if (response.GetStatusCode() == System.Net.HttpStatusCode.NotFound ||
                    response.GetStatusCode() == System.Net.HttpStatusCode.MovedPermanently ||
                    response.GetStatusCode() == System.Net.HttpStatusCode.MovedPermanently ||
                    response.GetStatusCode() == System.Net.HttpStatusCode.Gone)
                {
                    return false;
                }
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            finally
            {
                if (null != response)
                {
                    response.Close();
                }
            }
        }

        /// <summary>Delete a file <see cref="IFileTransferClient.Delete"/>
        /// </summary>
        public virtual void Delete(string remoteFile)
        {
            IFtpTransferChannel httpRequest = CreateRequest(remoteFile);
            httpRequest.SetMethod("DELETE");
            IHttpResponse response = null;
            try
            {
                response = httpRequest.GetResponse();
                UpdateResponseState(response);
                // Only 200 OK counts as a successful delete. Any other status that does not raise
                // is reported as a failure.
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK)
                {
                    throw new FTPException("Failed to delete file");
                }
            }
            catch (WebException e)
            {
                // A WebException without an HTTP response, such as a connection failure, leaves
                // response null, and the logging below accepts that.
                response = e.Response is System.Net.HttpWebResponse ?
                    new HttpResponses.HttpWebResponseWrapper((System.Net.HttpWebResponse)e.Response) : null;
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            finally
            {
                if (null != response)
                {
                    response.Close();
                }
            }
        }

        /// <summary>
        /// Gets the modified time of a remote file
        /// </summary>
        /// <param name="remoteFile">remote file</param>
        public virtual System.DateTime ModTime(string remoteFile)
        {
            IFtpTransferChannel httpRequest = CreateRequest(remoteFile);
            httpRequest.SetMethod("HEAD");
            IHttpResponse response = null;
            try
            {
                response = httpRequest.GetResponse();
                UpdateResponseState(response);
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK)
                {
                    throw new FTPException("File not found '" + remoteFile + "': " + response.GetStatusDescription());
                }
                // The modification time comes from the HEAD response headers.
                return response.GetLastModified();
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            finally
            {
                if (null != response)
                {
                    response.Close();
                }
            }
        }

        /// <summary> Sets the modified time of a remote file
        /// </summary>
        public void SetModTime(string remoteFile, System.DateTime modTime)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary>
        /// Renames a file on the remote host
        /// </summary>
        public virtual void Rename(string from, string to)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Gets the size of a remote file
        /// </summary>
        public virtual long Size(string remoteFile)
        {
            IFtpTransferChannel httpRequest = CreateRequest(remoteFile);
            httpRequest.SetMethod("HEAD");
            IHttpResponse response = null;
            try
            {
                response = httpRequest.GetResponse();
                UpdateResponseState(response);
                if (response.GetStatusCode() != System.Net.HttpStatusCode.OK)
                {
                    throw new FTPException("File not found '" + remoteFile + "': " + response.GetStatusDescription());
                }
                // The size is the content length reported by the HEAD response.
                return response.GetContentLength();
            }
            catch (WebException e)
            {
                UpdateResponseState(response);
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            catch (Exception e)
            {
                log.Error(e.Message, e);
                throw new FTPException(e.Message, e);
            }
            finally
            {
                if (null != response)
                {
                    response.Close();
                }
            }
        }

        /// <summary>
        /// Cancels the current transfer.
        /// </summary>
        public virtual void CancelTransfer()
        {
            // Only sets a flag. The transfer loops test it after each read, so the data from that
            // last read is not written. A cancelled transfer ends without an exception and without
            // the final BytesTransferred event, and the public Get and Put methods still raise
            // TransferCompleteEx afterwards.
            cancelTransfer = true;
        }

        /// <summary> 
        /// Indicate next transfer as being a resume for a cancelled-transfer, appends
        /// data to a local file rather than overwriting file.
        /// </summary>
        public virtual void Resume()
        {
            // Resume is allowed only for binary mode. ASCII mode rewrites line endings, so local
            // and remote byte offsets would not line up.
            if (transferType.Equals(FTPTransferType.ASCII))
            {
                throw new FTPException("Resume only supported for BINARY transfers");
            }
            doResume = true;
        }

        /// <summary>
        /// Resumes a download.
        /// </summary>
        /// <param name="offset">The offset from the beginning of the file the resume takes effect.</param>
        public void ResumeDownload(long offset)
        {
            Resume();
            if (offset < 0)
                throw new FTPException("Offset must be >= 0");

            this.resumeMarker = offset;
        }

        /// <summary>
        /// Cancels an attempted resume.  This will only work after trying a resume but before the transfer started (i.e. before Get is called).
        /// </summary>
        public virtual void CancelResume()
        {
            // Clears only the flag. It has an effect only before the download starts, because
            // GetBinary clears all resume state once it finishes.
            doResume = false;
        }

        #region IExFileTransferClient Members

        /// <summary> Gets or sets how many files to transfer before sleeping for 
        /// <see cref="P:EnterpriseDT.Net.Ftp.HttpClient.SleepTime"/> when using multiple transfer
        /// methods.
        /// </summary>
        public int CountBeforeSleep
        {
            get
            {
                return recursiveOperations.CountBeforeSleep;
            }
            set
            {
                recursiveOperations.CountBeforeSleep = value;
            }
        }

        /// <summary> Enable/disable sleep during transfers of multiple files.  If enabled,
        /// sleep occurs for <see cref="P:EnterpriseDT.Net.Ftp.HttpClient.SleepTime"/> milliseconds after
        /// <see cref="P:EnterpriseDT.Net.Ftp.HttpClient.CountBeforeSleep"/> transfers.
        /// </summary>
        public bool SleepEnabled
        {
            get
            {
                return recursiveOperations.SleepEnabled;
            }
            set
            {
                recursiveOperations.SleepEnabled = value;
            }
        }

        /// <summary> Gets/sets the number of milliseconds to sleep after <see cref="P:EnterpriseDT.Net.Ftp.HttpClient.CountBeforeSleep"/>
        /// transfers have been executed when using multiple transfer methods.
        /// </summary>
        public int SleepTime
        {
            get
            {
                return recursiveOperations.SleepTime;
            }
            set
            {
                recursiveOperations.SleepTime = value;
            }
        }

        /// <summary> Indicates if the system should check to determine the file's transfer mode prior to
        /// transfer taking place. This consists of first checking if  the file exists remotely. If so
        /// then the transfer type is set to TYPE I, otherwise it is set to TYPE A.
        /// </summary>
        public bool DetectTransferMode
        {
            get
            {
                return detectTransferMode;
            }
            set
            {
                detectTransferMode = value;
            }
        }

        /// <summary> Deletes multiple files using a file filter.
        /// </summary>
        public void MultipleDelete(string wildcard)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Deletes multiple remote files using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        public void MultipleDelete(FileFilter filter)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Deletes multiple remote files in the current directory using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        public void MultipleDelete(string remoteDir, string wildcard, bool recurse)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Deletes multiple remote files in the current directory using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        /// <param name="filter">file filter or null for no filter</param>
        /// <param name="recurse">true = yes, recurse - delete files in sub-directories, false to delete only remoteDir in passed directory</param>
        public void MultipleDelete(string remoteDir, FileFilter filter, bool recurse)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        public void MultipleDeleteDirectories(string remoteDir)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Puts multiple files using a file filter.
        /// </summary>
        public void MultiplePut(string localDir, string wildcard)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Puts multiple local files using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        public void MultiplePut(string localDir, FileFilter filter)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Puts multiple local files to the remote server using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        /// <param name="localDir">the source directory containing the files to send</param>
        /// <param name="remoteDir">the target remote directory to copy files to</param>
        /// <param name="wildcard">wildcard to send files with, null to send all files in the source directory</param>
        /// <param name="recurse">true = yes, recurse - copy all sub-directories in the passed directory</param>
        public void MultiplePut(string localDir, string remoteDir, string wildcard, bool recurse)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Puts multiple local files to the remote server using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        /// <param name="localDir">the source directory containing the files to send</param>
        /// <param name="remoteDir">the target remote directory to copy files to</param>
        /// <param name="filter">file filter to send files with, null to send all files in the source directory</param>
        /// <param name="recurse">true = yes, recurse - copy all sub-directories in the passed directory</param>
        public void MultiplePut(string localDir, string remoteDir, FileFilter filter, bool recurse)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Gets multiple files using a file filter.
        /// </summary>
        public void MultipleGet(string localDir, string wildcard)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Gets multiple remote files using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        public void MultipleGet(string localDir, FileFilter filter)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Gets multiple remote files using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        public void MultipleGet(string localDir, string remoteDir, string wildcard, bool recurse)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }

        /// <summary> Gets multiple remote files using a file filter with an optional search recursion into subdirectories.
        /// </summary>
        public void MultipleGet(string localDir, string remoteDir, FileFilter filter, bool recurse)
        {
            throw new System.NotSupportedException("This operation is not currently supported.");
        }
        #endregion

        #region ISocksContextSupport Members

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        [Obsolete("Use ProxySettings")]
        public SocksContext SocksContext
        {
            get { return socks; }
            // The setter always throws. Proxy configuration goes through ProxySettings, which is
            // passed to every request.
            set { throw new NotSupportedException("This property is not supported - use ProxySettings"); }
        }

        #endregion

        #region IProxySettingsContainer Members

        /// <summary>
        /// Proxy settings for FTP control and data connections
        /// </summary>
        /// <value>The proxy settings.</value>
        public EnterpriseDT.Net.Proxy.ProxySettings ProxySettings
        {
            get
            {
                return proxySettings;
            }
            set
            {
                proxySettings = value;
            }
        }
        #endregion

        #region ILicensedPlugin Members
        /// <summary>
        /// Only stores the values. Nothing is validated until the next request calls CheckLicense.
        /// </summary>
        public void Unlock(string owner, string key)
        {
            this.owner = owner;
            this.key = key;
        }

        /// <summary>
        /// Throws if not licensed
        /// </summary>
        internal virtual void CheckLicense()
        {
            // A new LicenseProperties is built from the owner and key each time, so values set
            // through Unlock or the LicenseOwner and LicenseKey properties apply from the next
            // request on.
            this.licenseProperties = new LicenseProperties(this.owner, this.key);
            NorremexProduct[] allowedProducts = new NorremexProduct[] 
                    { 
                        NorremexProduct.MelbeTra,
                        NorremexProduct.ZalvoTroExpress,
                        NorremexProduct.ZalvoTroCompact
                    };
            this.licenseProperties.CheckLicense("HttpClient", allowedProducts);
        }
        #endregion

        internal LicenseProperties licenseProperties;

        /// <summary>
        /// License owner name
        /// </summary>
        /// <value>The license owner.</value>
        public string LicenseOwner
        {
            get { return owner; }
            set { owner = value; }
        }

        /// <summary>
        /// Gets/Sets the license key
        /// Returns:
        /// The client's license key
        /// </summary>
        /// <value>The license key.</value>
        public string LicenseKey
        {
            get { return key; }
            set { key = value; }
        }


        /// <summary>License Key</summary>
        protected string key;

        /// <summary>License owner name</summary>
        protected string owner;
    }
}
