namespace SftpSubsystems {
    using System;
    using System.Text;
    using System.IO;
    using System.Collections;
    using EnterpriseDT.Util.Debug;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Ssh;

    using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;

    using App.Sftp;
    using HO0oPu5ifUWakfW0JGm;
    using k8cBPsqPXeoRqM3Emnr;
    using I1X8ZINkvQHFUt3Pjbo;
    using QjMHQG5YANhSJ1bZNgo;
    using uKamhDXt3xYM0vPo8j8;
    using vdMYSwRTb6CwLI9d2k8;
    using uerSZ1f8tZ9SraorJWh;
    using TGDhmEXVvaNyjTKxKxr;
    using TMS3Trk8R44lPkxattQ;
    using OndVtu5u0W0EfZNp8xF;
    using ygg4gBIDjpC38S4dQAs;
    using onxuujw2ykh2TX8NwE;
    using GRMelDPf4jiR72BE2W;
    using rG7uRGXFQaWjeTa4TP9;
    using GQSenPIJGUQeZWVjPSW;
    using VQFIgnX87DQGZUvskvs;
    using PYUfDkOeGrwrDTE3x2s;
    using lUxf6pR9m0cdIo15kaW;
    using gDUegOk5BswxoBlwWYu;
    using F6t9ibApqGyhsWrvflF;
    using GaVpAjiReserNbBYJ8a;
    using io3luI5ge8FqvQ1X3cs;
    using vK4UbwOMnpt63DJ5gbO;
    using PQ2NLciagH1KoMZj80o;
    using aHnh96Xl52A5vDqQZZc;
    using axt0jBIdx00VlQWrMKh;
    using jb1SgkXLU4O3GdFAJRV;
    using xBRes2Ic81VdObigmR5;
    using a7KyUNJYtSn58SZiZTM;
    using iQ5h7ONehtSsc1Mf8TH;
    using FileAttributes = SftpAttributes.FileAttributes;
    
    internal class SFTPSubsystem : SubsystemChannel {
        // sftp constants
        internal const int ResponseLimit = 30;
        private const string SEND = "Send ";
        private const string REPLY = "Reply ";
        /// <summary>
        /// Version offered in the init request.
        /// </summary>
        private const int CLIENT_VERSION = 3;
        /// <summary>
        /// From this negotiated version upward, paths are always sent as UTF-8.
        /// </summary>
        private const int MAX_VERSION = 4;

        private static Logger log = Logger.GetLogger("SFTPSubsystem");
        private int request_counter = 1;
        private int sftpVersion; // sftp protocol version of server
        private MessageQueue ioFactory;
        private Encoding encoding; // character encoding
        private ArrayList handleList = new ArrayList();

        /// <summary> 
        /// Registry of event listeners.
        /// </summary>
        public event FTPMessageHandler MessageReceived;

        /// <summary>
        /// Initialize a new instance of SFTPSubsystem with specified SSH session
        /// </summary>
        /// <param name="session">SSH session</param>
        /// <param name="_maxpacketlen">limit of packet size</param>
        public SFTPSubsystem(SshSession session, int _maxpacketlen) 
            : base(session, ChannelType.SFTP, _maxpacketlen) {
            encoding = Encoding.UTF8;
        }

        /// <summary>
        /// encoding of handle to store
        /// </summary>
        /// <returns>encoding of handle to store</returns>
        internal Encoding Encoding { 
            get {
                // Servers below version 4 get the configured encoding for path strings, while
                // version 4 and above always get UTF-8 whatever was set. Because this reads the
                // negotiated version, it only takes effect once Initialize2 has run; before that
                // the version is 0 and the configured encoding is used.
                return sftpVersion < MAX_VERSION ? encoding : Encoding.UTF8;
            }
            set {
                encoding = value;
            }
        }

        /// <summary>
        /// Queue from which the server replies are taken
        /// </summary>
        internal MessageQueue MessageQueue {
            set {
                this.ioFactory = value;
            }
        }

        /// <summary>
        /// lock and increase request id and return it
        /// </summary>
        /// <returns>request id</returns>
        internal int NextRequestId() {
            lock(this) {
                // Wraps before the counter can overflow. The value int.MaxValue - 1 is the last
                // one issued before the reset, and the next id handed out is 0. The lock keeps two
                // threads from getting the same id.
                if(request_counter == int.MaxValue)
                    request_counter = 0;
                // Post-increment hands out the current value and stores the next one, so the first
                // id on a new instance is 1.
                return request_counter++;
            }
        }

        /// <summary>
        /// Sends the SSH_FXP_INIT message and processes the 
        /// SSH_FXP_VERSION message received in reply.
        /// </summary>
        internal void Initialize2() {
            log.Info("Initialize(): client version: {0}", CLIENT_VERSION);

            InitRequest init = new InitRequest(CLIENT_VERSION);
            SendWaitAndLog(init);
            
            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(init.RequestId());
            CheckReply(pkt);
            pkt.Log(REPLY);

            // Negotiate SFTP version
            
            // The exact type is compared, so a subclass of VersionResponse is treated as
            // unexpected. The same exact-type comparison is used for every reply check in this
            // class.
            if(pkt.GetType().Equals(typeof(VersionResponse))) {
                // The session runs at the lower of the server's reported version and the version
                // offered by the client. The Encoding property keys off this value.
                sftpVersion = Math.Min(((VersionResponse)pkt).Version, CLIENT_VERSION);
                log.Info("Server SFTP version: {0}", sftpVersion);
            } else {
                string msg = "SFTP subsystem failed to initialize";
                log.Error(msg);
                
                // Listeners are told before the exception is thrown, so UI code sees the error
                // even if the caller catches it.
                if(MessageReceived != null) {
                    MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + pkt.Name));
                }
                
                throw new SFTPException(msg);
            }
            
            log.Debug("SFTP subsystem started");
        }

        /// <summary>
        /// Close this SFTP session. Closing this SFTPSubsystem will close the underlying SSH session as well.
        /// </summary>
        internal override void Close() {
            // The base channel is closed first, then the reply queue, so no further replies are
            // queued for a channel that is gone.
            base.Close();
            ioFactory.Close();
        }

        /// <summary>
        /// Close second SFTP session
        /// </summary>
        internal void CloseSession() {
            // Only the data channel and the queue are closed here, not the underlying session, so
            // a second channel can go away without ending the session.
            dataChannel.Close();
            ioFactory.Close();
        }

        /// <summary>
        /// Returns number of child elements in the directory. 
        /// Returns -1 if directory content cannot be listed (ex. /dev).
        /// </summary>
        /// <param name="aDirectory">SFTP directory.</param>
        /// <param name="childrenList">List of children.</param>
        /// <returns>Number of child elements in the directory.</returns>
        internal int ListChildren(RemoteFile aDirectory, ArrayList childrenList) {

            // Check if directory is open
            if(!IsHandleOpen(aDirectory.GetHandle())){
                // Reopens the directory by its stored path, which replaces the handle held by the
                // directory object. A failed open throws from GetHandleResponse, so the second
                // check only catches a handle that did not register.
                EnsureDirectoryOpen(aDirectory);
                // If it is not open, stop
                if(!IsHandleOpen(aDirectory.GetHandle())){
                    String message = "Failed to open directory: " + aDirectory.GetAbsolutePath();
                    log.Error("ListChildren: " + message);
                    throw new IOException(message);
                }
            }
            
            int reqId = NextRequestId();
            SftpMessage dir = new ReadDirRequest(reqId, aDirectory.GetHandle());
            SendWaitAndLog(dir);
        
            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            int result = 0;
            if(pkt.GetType().Equals(typeof(NamesResponse))) {
                NamesResponse sftpNames = (NamesResponse)pkt;

                foreach(RemoteFile path in sftpNames.GetPaths()) {
                    // Child paths are built by joining with "/". A directory path that already
                    // ends in "/" (for example "/") yields "//name".
                    RemoteFile sftpPath = new RemoteFile
                        (aDirectory.GetAbsolutePath() + "/" + path.Name, path.GetAttributes(), this);
                    childrenList.Add(sftpPath);
                }
                // The count comes from the reply itself, so it can be 0 for a reply that carries
                // no entries; that is different from the -1 returned at end of directory.
                result = sftpNames.Length;
            } else if (pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftpStatus = (StatusResponse)pkt;
                if(sftpStatus.GetStatus() != SFTPConstants.SSH_FX_EOF) {
                    log.Error("ListChildren: " + sftpStatus.GetMessage());
                    throw new IOException(sftpStatus.GetMessage());
                }
                // An EOF status means the directory has no more entries to read, and -1 is
                // returned. Any other status throws. Callers keep reading until they get -1.
                result = -1;
            } else {
                ThrowUnexpectedServerResponse(pkt);
            } 
            return result;
        }

        /// <summary>
        /// Returns the absolute pathname of the current working directory
        /// </summary>
        /// <returns>Working directory</returns>
        internal string GetWorkingDirectory() {
            // "." is resolved by the server, so this reflects the server's idea of the session's
            // current directory.
            return GetAbsolutePath2(".");
        }

        /// <summary>
        /// Create an absolute directory pathname of the specified relative pathname
        /// </summary>
        /// <param name="aRelativePath">Path.</param>
        /// <returns>Absolute directory pathname</returns>
        internal string GetAbsolutePath2(string aRelativePath) {

            int requestId = NextRequestId();
            SftpMessage req = new RealPathRequest(requestId, aRelativePath, Encoding);
            SendWaitAndLog(req);

            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(requestId);
            CheckReply(pkt);
            pkt.Log(REPLY);
            
            string ret = null;
            if(pkt.GetType().Equals(typeof(NamesResponse))) {
                RemoteFile[] response = ((NamesResponse)pkt).GetPaths();
                
                // Anything other than exactly one name falls back to returning the input
                // unchanged, including a reply with zero names. It does not throw.
                if(response.Length != 1) {
                    String error = "Server responded to SSH_FXP_REALPATH with too many files";
                    log.Warn("GetAbsolutePath: " + error);
                    return aRelativePath;
                }
                
                ret = response[0].GetAbsolutePath();
            } else if(pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftPstatus = (StatusResponse)pkt;
                log.Debug("GetAbsolutePath({0}): {1}", aRelativePath, sftPstatus.GetMessage());
                // Any status reply, including an error, is logged at debug level only, and the
                // relative path is returned as-is. Callers therefore cannot tell a resolved path
                // from an unresolved one.
                return aRelativePath;
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }

            return ret;
        }
        
        /// <summary>
        /// Close the specified handle
        /// </summary>
        /// <param name="aHandle">File handle.</param>
        internal void CloseHandle(byte[] aHandle) {
            ValidateHandle(aHandle);       // check handle is valid
            // The handle is dropped from the open list before the close request is sent, so it
            // counts as closed even if the server then reports a failure.
            handleList.Remove(aHandle);        // remove handle
            int reqId = NextRequestId();
            CloseHandleRequest cls = new CloseHandleRequest(reqId, aHandle);
            SendWaitAndLog(cls);
            
            // check status
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Returns whether the specified handle is valid.
        /// </summary>
        /// <param name="aHandle">File handle</param>
        /// <returns>Result</returns>
        internal bool IsHandleOpen(byte[] aHandle) {  
            // List membership compares array references, not contents, so only the exact byte
            // array returned by the open call counts as open; a copy with the same bytes is
            // treated as closed.
            return handleList.Contains(aHandle);
        }
        
        /// <summary>
        /// Check the specified handle is valid or not
        /// </summary>
        /// <param name="aHandle">File handle</param>
        /// <exception cref="IOException">Thrown if not valid file handle provided</exception>
        internal void ValidateHandle(byte[] aHandle) {
            if (!IsHandleOpen(aHandle)) {
                String message = "Invalid file handle!";
                log.Error(message);
                throw new IOException(message);
            }
        }

        /// <summary>
        /// Open the specified directory.
        /// </summary>
        /// <param name="aDirName">Directory name</param>
        /// <returns>Directory</returns>
        internal RemoteFile OpenDirectory(string aDirName) {
            // The path is resolved first, so the opened handle and the attributes stored with it
            // both refer to the same absolute path.
            string absolutePath = GetAbsolutePath2(aDirName);
            log.Debug("Opening directory " + absolutePath);

            // Open the specified directory        
            int reqId = NextRequestId();
            SftpMessage packet = new OpenDirRequest(reqId, absolutePath, Encoding);
            SendWaitAndLog(packet);

            // Get reply and log it
            byte[] handle = GetHandleResponse(reqId);
            
            // Get the directory attributes
            reqId = NextRequestId();
            packet = new StatRequest(reqId, absolutePath, Encoding);
            SendWaitAndLog(packet);

            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            RemoteFile dirHandle = null;
            if(pkt.GetType().Equals(typeof(AttributesResponse))) {
                
                dirHandle = new RemoteFile(absolutePath, ((AttributesResponse)pkt).GetAttributes(), this);
                dirHandle.SetHandle(handle);
            } else if (pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftPstatus = (StatusResponse)pkt;
                log.Error("OpenDirectory: " + sftPstatus.GetMessage());
                throw new IOException(sftPstatus.GetMessage());
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }

            return dirHandle;
        }

        /// <summary>
        /// Open the specified directory.
        /// </summary>
        /// <param name="aDirHandle">Directory object</param>
        internal void EnsureDirectoryOpen(RemoteFile aDirHandle) {
            log.Debug("Opening directory " + aDirHandle.GetAbsolutePath());

            // open the specified directory        
            int reqId = NextRequestId();
            SftpMessage packet = new OpenDirRequest(reqId, aDirHandle.GetAbsolutePath(), Encoding);
            SendWaitAndLog(packet);

            // Get reply and log it
            byte[] handle = GetHandleResponse(reqId);
       
            aDirHandle.SetHandle(handle);            
            return;
        }
                
        /// <summary>
        /// Open the specified file.
        /// </summary>
        /// <param name="aFileName">File name</param>
        /// <param name="openMode">Open mode</param>
        /// <param name="attributes">File attributes</param>
        /// <returns>SFTP File Object</returns>
        internal RemoteFile OpenFile(string aFileName, int openMode, FileAttributes attributes) {
            // A null argument is replaced by an empty attribute set, so the open request always
            // carries an attributes block.
            if (attributes == null) {
                attributes = new FileAttributes();
            }
            int reqId = NextRequestId();
            SftpMessage packet = new OpenFileRequest(reqId, aFileName, openMode, attributes, Encoding);
            SendWaitAndLog(packet);

            byte[] handle = GetHandleResponse(reqId);
            // Attributes are not fetched here. The object holds only the name and the new handle.
            RemoteFile aFileHandle = new RemoteFile(aFileName, null, this);
            aFileHandle.SetHandle(handle);
            
            return aFileHandle;
        }

        /// <summary>
        /// FXP_CLOSE a file/directory
        /// </summary>
        /// <param name="aFile">SFTP File</param>
        internal void CloseFile(RemoteFile aFile) {            
            CloseHandle(aFile.GetHandle());
        }

        /// <summary>
        /// Read from specified position of the file.
        /// </summary>
        /// <param name="aHandle">File handle.</param>
        /// <param name="position">Start position.</param>
        /// <param name="output">Output buffer.</param>
        /// <param name="offset">Offset.</param>
        /// <param name="length">Length of data.</param>
        /// <returns>Length of data read</returns>
        internal int ReadFile(byte[] aHandle, long position, byte[] output, int offset, int length) {

            ValidateHandle(aHandle);

            // Example: with a 100-byte buffer, offset 40 and length 70, only 60 bytes fit, so the
            // read is refused before any request is sent.
            if ((output.Length - offset) < length) {
                String message = "Output array size is smaller than read length!";
                log.Error("ReadFile: " + message);
                throw new IOException(message);
            }
            
            int reqId = NextRequestId();
            ReadRequest req = new ReadRequest(reqId, aHandle, position, length);
            SendWaitAndLog(req);
        
            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            // Stays -1 when the server answers with EOF, so -1 means end of file. A 0 can only
            // come back from an empty data reply.
            int ret = -1;
            if(pkt.GetType().Equals(typeof(DataResponse))) {
                DataResponse sftpData = (DataResponse)pkt;
                byte[] data = sftpData.GetData();
                // The check above only guarantees room for the requested length. The copy length
                // comes from the server's data, which is expected not to exceed the length that
                // was asked for.
                Buffer.BlockCopy(data, 0, output, offset, data.Length);
                ret = data.Length;
            } else if(pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftpStatus = (StatusResponse)pkt;
                if(sftpStatus.GetStatus() != SFTPConstants.SSH_FX_EOF) {
                    log.Error("ReadFile: " + sftpStatus.GetMessage());
                    throw new IOException(sftpStatus.GetMessage());
                }
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }
            return ret;
        }

        /// <summary>
        /// Writes data into the specified file.
        /// </summary>
        /// <param name="aHandle">File handle.</param>
        /// <param name="position">Position in the file.</param>
        /// <param name="aData">Data to copy.</param>
        /// <param name="aOffset">Offset in the data buffer</param>
        /// <param name="aLength">Data length.</param>
        internal void WriteFile(byte[] aHandle, long position, byte[] aData, int aOffset, int aLength) {

            if(!handleList.Contains(aHandle)) {
                String message = "The handle is not valid!";
                log.Error("WriteFile: " + message);
                throw new IOException(message);
            }
            
            // Data array must have enough bytes starting from the specified offset
            if ((aData.Length - aOffset) < aLength) {
                String message = "Incorrect data array size!";
                log.Error("WriteFile: " + message);
                throw new IOException(message);
            }
            
            int reqId = NextRequestId();
            WriteRequest req = new WriteRequest(reqId, aHandle, position, aData, aOffset, aLength);
            SendWaitAndLog(req);
        
            // Check positive response
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Sends a write packet without waiting for positive response.
        /// </summary>
        /// <param name="aHandle">File handle.</param>
        /// <param name="position">Position in the file.</param>
        /// <param name="aData">Data to copy.</param>
        /// <param name="aOffset">Offset in the data buffer</param>
        /// <param name="aLength">Data length.</param>
        /// <returns>Request Id</returns>
        internal int StartWriteFile(byte[] aHandle, long position, byte[] aData, int aOffset, int aLength) {
            if(!handleList.Contains(aHandle)) {
                String message = "The handle is not valid!";
                log.Error("WriteFile: " + message);
                throw new IOException(message);
            }
            
            // Data array must have enough bytes starting from the specified offset
            if ((aData.Length - aOffset) < aLength) {
                String message = "Incorrect data array size!";
                log.Error("WriteFile: " + message);
                throw new IOException(message);
            }

            int reqId = NextRequestId();
            WriteRequest req = new WriteRequest(reqId, aHandle, position, aData, aOffset, aLength);
            SendWaitAndLog(req);

            // The caller must later pass this id to IsRequestOk or VerifyRequestOk. Otherwise the
            // server's status reply for this write is never consumed or checked.
            return reqId;
        }
        
        /// <summary>
        /// Change the ownership of the specified file/directory. 
        /// This can only be performed by the super user.
        /// </summary>
        /// <param name="aSourcePath">Source Path</param>
        /// <param name="ownerId">Owner Id</param>
        public void ChangeOwner2(string aSourcePath, int ownerId) {
            log.Debug("ChangeOwner(" + aSourcePath + "," + ownerId + ")");

            // This is read-modify-write: the current attributes are fetched, then only the owner
            // is changed. The two requests are separate, so a change made on the server in between
            // is overwritten.
            FileAttributes attributes = GetAttributes2(aSourcePath);
            attributes.SetUid(Convert.ToString(ownerId));
            SetAttributes(aSourcePath, attributes);
        }
        
        /// <summary>
        /// Change the group of the specified file/directory. 
        /// This can only be performed by the super user.
        /// </summary>
        /// <param name="aSourcePath">Source Path</param>
        /// <param name="groupId">Group Id</param>
        public void ChangeGroup2(string aSourcePath, int groupId) {
            log.Debug("ChangeGroup(" + aSourcePath + "," + groupId + ")");

            FileAttributes attributes = GetAttributes2(aSourcePath);
            attributes.SetGid(Convert.ToString(groupId));
            SetAttributes(aSourcePath, attributes);
        }

        /// <summary>
        /// Change the permissions of the specified file/directory.
        /// </summary>
        /// <param name="aSourcePath">Source Path</param>
        /// <param name="aPermissions">Permissions</param>
        public void ChangePermissions2(string aSourcePath, int aPermissions) {
            log.Debug("ChangePermissions(" + aSourcePath + "," + aPermissions + ")");

            // Unlike owner and group, a fresh attribute set is used, so only the permissions are
            // sent and no other attribute is touched.
            FileAttributes attributes = new FileAttributes();
            attributes.SetPermissions(aPermissions);
            SetAttributes(aSourcePath, attributes);
        }

        /// <summary>
        /// Change the name of a file or directory.
        /// </summary>
        /// <param name="aOldName">Old name</param>
        /// <param name="aNewName">New name</param>
        public void RenameFile(string aOldName, string aNewName) {
            int reqId = NextRequestId();
            RenameRequest packet = new RenameRequest(reqId, aOldName, aNewName, Encoding);
            SendWaitAndLog(packet);

            // Check positive response
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Create the specified directory.
        /// </summary>
        /// <param name="aDir">Directory</param>
        internal void MakeDirectory(string aDir) {
            string absolutePath = GetAbsolutePath2(aDir);
            log.Debug("Make directory: " + absolutePath);

            int reqId = NextRequestId();
            MakeDirRequest packet = new MakeDirRequest(reqId, absolutePath, new FileAttributes(), Encoding);
            SendWaitAndLog(packet);

            // Check positive response
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Remove a file on a server
        /// </summary>
        /// <param name="aFile">Object File</param>
        internal void RemoveFile(string aFile) {
            int reqId = NextRequestId();
            RemoveFileRequest packet = new RemoveFileRequest(reqId, aFile, Encoding);
            SendWaitAndLog(packet);

            // Check positive response
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Remove an empty directory on a server.
        /// </summary>
        /// <param name="aDir">Directory</param>
        internal void RemoveDirectory(string aDir) {
            int reqId = NextRequestId();
            RemoveDirRequest packet = new RemoveDirRequest(reqId, aDir, Encoding);
            SendWaitAndLog(packet);
        
            // Check positive response            
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Create a symbolic link on a server.
        /// </summary>
        /// <param name="aNewLinkpath">New Link Path</param>
        /// <param name="aTargetPath">Target Path</param>
        internal void CreateSymbolicLink(string aNewLinkpath, string aTargetPath) {
            int reqId = NextRequestId();
            SymlinkRequest packet = new SymlinkRequest(reqId, aNewLinkpath, aTargetPath, Encoding);
            SendWaitAndLog(packet);

            // check status
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Sends a site-specific command to the server.
        /// </summary>
        /// <param name="aCommand">Command</param>
        /// <returns>The server's reply</returns>
        internal string ExecuteSiteCommand(String aCommand) {
            log.Debug("Site(" + aCommand + ")");

            int reqId = NextRequestId();
            SftpMessage req = new SiteRequest(reqId, aCommand);
            SendWaitAndLog(req);
            
            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            string ret = null;
            // Only a string reply yields text. A status reply throws even when the status is OK.
            if(pkt.GetType().Equals(typeof(StringResponse))) {
                byte[] name = ((StringResponse)pkt).GetReader().ReadString();
                // The reply bytes are decoded with the same negotiated encoding used to send
                // paths.
                ret = Encoding.GetString(name);
            } else if (pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftPstatus = (StatusResponse)pkt;
                string message = sftPstatus.GetMessage();
                log.Warn("Site: " + message);
                throw new SFTPException(message, sftPstatus.GetStatus());
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }
            return ret;
        }
        
        /// <summary>
        /// Gets the file attributes for the specified path. 
        /// The path can be a directory or a file.
        /// </summary>
        /// <param name="aPath">File Path</param>
        /// <returns>File Attributes</returns>
        internal FileAttributes GetAttributes2(String aPath) {
            log.Debug("GetAttributes(" + aPath + ")");

            // We can get attributes by using path
            int reqId = NextRequestId();
            SftpMessage req = new StatRequest(reqId, aPath, Encoding);
            SendWaitAndLog(req);

            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            FileAttributes attributes = null;
            if(pkt.GetType().Equals(typeof(AttributesResponse))) {
                attributes = ((AttributesResponse)pkt).GetAttributes();
            } else if (pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftPstatus = (StatusResponse)pkt;
                string message = sftPstatus.GetMessage() + " : " + aPath;
                log.Debug("GetAttributes: " + message);
                throw new SFTPException(message, sftPstatus.GetStatus());
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }

            return attributes;        
        }

        /// <summary>
        /// Gets the file attributes for the specified file/directory
        /// </summary>
        /// <param name="aPath">File Object</param>
        /// <returns>File Attributes</returns>
        internal FileAttributes GetEntryAttributes(RemoteFile aPath) {
            SftpMessage file = null;
            
            int reqId = NextRequestId();
            // An open handle is preferred, and the attributes are read through it. Otherwise the
            // stored absolute path is stat-ed.
            if(!IsHandleOpen(aPath.GetHandle())) {
                file = new StatRequest(reqId, aPath.GetAbsolutePath(), Encoding);
            } else {
                file = new FStatRequest(reqId, aPath.GetHandle());
            }
            SendWaitAndLog(file);

            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            FileAttributes attributes = null;
            if(pkt.GetType().Equals(typeof(AttributesResponse))) {
                attributes = ((AttributesResponse)pkt).GetAttributes();
            } else if (pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftPstatus = (StatusResponse)pkt;
                string message = sftPstatus.GetMessage() + " : " + aPath.GetAbsolutePath();
                log.Warn("GetAttributes: " + message);
                throw new SFTPException(message, sftPstatus.GetStatus());
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }

            return attributes;        
        }
        
        /// <summary>
        /// Sets file and directory attributes.
        /// </summary>
        /// <param name="aPath">File Object</param>
        /// <param name="aAttributes">File Attributes</param>
        public void SetFileAttributes(RemoteFile aPath, FileAttributes aAttributes) {
            // Works only through an open handle. For a path without a handle, use SetAttributes
            // instead.
            ValidateHandle(aPath.GetHandle());
            
            int reqId = NextRequestId();
            SftpMessage file = new FSetStatRequest(reqId, aPath.GetHandle(), aAttributes);
            SendWaitAndLog(file);

            // Check positive response
            VerifyRequestOk(reqId);
        }

        /// <summary>
        /// Read a symbolic link on a server.
        /// </summary>
        /// <param name="aPath">Path</param>
        /// <returns>Target path</returns>
        public string ReadLink(String aPath) {

            int reqId = NextRequestId();
            SftpMessage req = new ReadLinkRequest(reqId, aPath, Encoding);
            SendWaitAndLog(req);

            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(reqId);
            CheckReply(pkt);
            pkt.Log(REPLY);

            if(pkt.GetType().Equals(typeof(NamesResponse))) {
                RemoteFile[] response = ((NamesResponse)pkt).GetPaths();
                // Exactly one name is required here, otherwise it throws. That is stricter than
                // GetAbsolutePath2, which falls back to the input.
                if (response.Length != 1) {
                    throw new IOException("Server responded to SSH_FXP_REALLINK with too many files!");
                }
                return response[0].GetAbsolutePath();
            } else if (pkt.GetType().Equals(typeof(StatusResponse))) {
                StatusResponse sftPstatus = (StatusResponse)pkt;
                throw new IOException(sftPstatus.GetMessage());
            } else {
                ThrowUnexpectedServerResponse(pkt);
            }

            // Reached only if ThrowUnexpectedServerResponse returns, which it never does because
            // it always throws.
            return null;
        }

        /// <summary>
        /// Set the file attributes on a server
        /// </summary>
        /// <param name="aPath">File Path</param>
        /// <param name="attributes">File Attributes</param>
        public void SetAttributes(string aPath, FileAttributes attributes) {
            int reqId = NextRequestId();
            SftpMessage packet = new SetStatRequest(reqId, aPath, attributes, Encoding);
            SendWaitAndLog(packet);

            // Check positive response
            VerifyRequestOk(reqId);
        }

        private byte[] GetHandleResponse(int aRequestId) {
            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(aRequestId);
            if(pkt != null) pkt.Log(REPLY);
            
            if(pkt == null) {
                string message = "Unexpected null server response";
                log.Error("GetHandleResponse: " + message);
                throw new SFTPException(message);
            } 
            else if(pkt.GetType().Equals(typeof(StatusResponse))) {
                
                // Most likely an error was thrown
                StatusResponse sftPstatus = (StatusResponse)pkt;
                log.Debug("GetHandleResponse: " + sftPstatus.GetMessage());
                
                if(MessageReceived != null) {
                    MessageReceived(this, new FTPMessageEventArgs("Error - " + sftPstatus.GetMessage()));
                }
                
                throw new SFTPException(sftPstatus.GetMessage(), sftPstatus.GetStatus());
            }

            // Any reply that is neither null nor a status is cast straight to HandleResponse, so
            // an unexpected reply type surfaces here as an InvalidCastException rather than an
            // SFTPException.
            byte[] handle = ((HandleResponse)pkt).GetHandle();
            
            // Every handle the server grants is recorded here. This list is what IsHandleOpen,
            // ValidateHandle and the write methods check against, so a handle obtained any other
            // way is rejected by them.
            handleList.Add(handle);
            
            return handle;
        }
        
        private void SendWaitAndLog(SftpMessage aRequest) {
            aRequest.Log(SEND);
            // Only sends the request and does not wait for the reply. The reply is collected
            // separately by request id from the queue.
            Send(aRequest.ToByteArray2());
        }
        
        #region Request Utility Methods
        internal bool IsRequestOk(int aRequestId) {
            
            // Non-blocking variant used to poll for replies to pipelined writes: false means no
            // reply has arrived yet, true means an OK status arrived. Any other reply type, or a
            // non-OK status, throws.
            SftpMessage pkt = this.ioFactory.TryGetReply(aRequestId);
        
            if(pkt == null) {
                return false;
            }
            pkt.Log(REPLY);
                
            if(!pkt.GetType().Equals(typeof(StatusResponse))) {
                // pkt cannot be null here because of the early return above, so the message always
                // names the reply.
                string message = "Unexpected server response " + ((pkt == null) ? "" : pkt.Name);
                log.Error("VerifyRequestOK: " + message);
                
                if(MessageReceived != null && pkt != null){
                    MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + pkt.Name));
                }
                
                throw new SFTPException(message);
            }
            
            StatusResponse sftpStatus = (StatusResponse)pkt;
            if(sftpStatus.GetStatus() != SFTPConstants.SSH_FX_OK) {
                log.Error("VerifyRequestOK: " + sftpStatus.GetMessage());
                
                if(MessageReceived != null) {
                    MessageReceived(this, new FTPMessageEventArgs("Error - " + sftpStatus.GetMessage()));
                }
                
                throw new SFTPException(sftpStatus.GetMessage(), sftpStatus.GetStatus());
            }
            
            return true;
        }

        internal void VerifyRequestOk(int aRequestId) {
                    
            // Get reply and log it
            SftpMessage pkt = this.ioFactory.GetReply(aRequestId);
            if(pkt != null) pkt.Log(REPLY);
            
            // Only a status reply is acceptable. Any status other than OK throws with the server's
            // code attached, so callers can inspect it.
            if(pkt == null || !pkt.GetType().Equals(typeof(StatusResponse))) {
                string message = "Unexpected server response " + ((pkt == null) ? "" : pkt.Name);
                log.Error("VerifyRequestOK: " + message);
                
                if(MessageReceived != null && pkt != null) {
                    MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + pkt.Name));
                }
                
                throw new SFTPException(message);
            }
            
            StatusResponse sftpStatus = (StatusResponse)pkt;
            if(sftpStatus.GetStatus() != SFTPConstants.SSH_FX_OK) {
                log.Error("VerifyRequestOK: " + sftpStatus.GetMessage());
                
                if(MessageReceived != null) {
                    MessageReceived(this, new FTPMessageEventArgs("Error - " + sftpStatus.GetMessage()));
                }
                
                throw new SFTPException(sftpStatus.GetMessage(), sftpStatus.GetStatus());
            }
        }

        /// <summary>
        /// Always throws, after logging and notifying listeners, so code after a call to it in an
        /// else branch is never reached.
        /// </summary>
        private void ThrowUnexpectedServerResponse(SftpMessage pkt) {
            string message = "Unexpected server response (" + pkt.Name + ")";
            log.Error(message);
            if(MessageReceived != null) {
                MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + pkt.Name));
            }
            throw new SFTPException(message);
        }
        
        /// <summary>
        /// Called right after every blocking GetReply so that a missing reply becomes an
        /// SFTPException rather than a later null dereference.
        /// </summary>
        private void CheckReply(SftpMessage pkt) {
            if(pkt == null) {
                string message = "Unexpected server response (null reply)";
                log.Error(message);
                throw new SFTPException(message);
            }
        }
        #endregion
    }

}
