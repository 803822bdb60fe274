namespace SftpClient
{
	using System;
	using System.Text;
	using System.Collections.Generic;
	using System.IO;
	using System.Collections;
	using System.Diagnostics;

	using EnterpriseDT.Util.Debug;
	using EnterpriseDT.Net.Ftp;
	using EnterpriseDT.Net.Ftp.Ssh;

	using FileAttributes = global::FileAttributes;

	/// <summary>
	/// SFTP subsystem.
	/// </summary>
	internal class SftpSubsystem : ChannelBase
	{
		#region Constructs
		internal const int DefaultTimeoutSeconds = 30;

        const string SendPrefix = "Send ";
		const string ReplyPrefix = "Reply ";

		/// <summary>
		/// Sent in SSH_FXP_INIT. The version the server reports back is stored in serverVersion and
		/// decides the file name encoding.
		/// </summary>
		const int ClientVersion = 3; // from SSH spec

		/// <summary>
		/// The boundary for FileNameEncoding: servers below this version get the configurable
		/// encoding, and this version and above get UTF-8.
		/// </summary>
		const int FirstUtf8Version = 4; // first spec version to use utf8-encoding for file names
		#endregion

		#region Static fields

		private static EnterpriseDT.Util.Debug.Logger log = 
			EnterpriseDT.Util.Debug.Logger.GetLogger("SFTPSubsystem");

		#endregion

		#region Fields
		private int nextId;
		private int serverVersion; //remote sftp version

        private IResponseReader responseReader; 

		private Encoding encoding = Encoding.UTF8;

		private ArrayList openHandles = new ArrayList();
		#endregion

		#region Events

		/// <summary>
		/// Notification of FTP response or error messages received 
		/// from the server. Added v1.3
		/// </summary>
		/// <remarks>
		/// Notification of FTP response or error messages received from the server. FTP responses are 
		/// sent in reply to commands. Error messages are sent in response to timeouts and unexpected disconnections.
		/// Use this event to capture FTP responses and errors. Add the handler before calling connect, login or any other method, 
		/// to ensure that all FTP responses and errors are captured.
		/// </remarks>
		public event FTPMessageHandler MessageReceived;

		#endregion

		#region Constructors

		/// <summary>
		/// Instantiate a new SFTP subsystem backed by the given SSH session.
		/// </summary>
		/// <param name="parent">The SSH session.</param>
		/// <param name="timeout">The IO timeout.</param>
		public SftpSubsystem(SessionContext parent, int timeout)
			: base(parent, EnterpriseDT.Net.Ssh.Tallelio.SSHCV2.ChannelType.SFTP, timeout)
		{
			// Ids start at 1 so the INIT exchange of each new subsystem uses request id 1.
			nextId = 1; // first request is reqId 1 

			// UTF-8 is the default until SetEncoding replaces it, and it only takes effect for
			// servers below version 4.
			encoding = Encoding.UTF8;
            
		}

		#endregion

        #region Properties

        /// <summary>
        /// File names use the encoding set through SetEncoding only while the negotiated version is
        /// below 4; from version 4 on they are always UTF-8. The session runs at the lower of the
        /// server's version and ClientVersion, so a version 6 server also gets the configured
        /// encoding.
        /// </summary>
        internal Encoding FileNameEncoding
        {
            get
            {
                if (serverVersion < FirstUtf8Version)
                    return encoding;
                else
                    return Encoding.UTF8;
            }
        }

		internal void SetEncoding(Encoding encoding)
		{
			this.encoding = encoding;
		}

        internal IResponseReader ResponseReader
        {
            set
            {
                responseReader = value;
            }
        }
        #endregion

        #region Methods - internal
       
        /// <summary>
        /// Get a unique request id.
        /// </summary>
        /// <returns>Unique request id.</returns>
        internal int NextRequestId()
		{
			int retVal;
			// The lock keeps two threads from ever getting the same id, because the read and the
			// increment happen as one step.
			lock(this)
			{
				// there is a small chance that we have already issued 
				// 2 billion+ messages and we are at risk of using 
				// an already-used id.
				// Assumption is that all outstanding requests are sufficiently  
				// completed to make this irrelevant.
				if(nextId == Int32.MaxValue)
				{
					// reset to the save-ish '0' instead of '1' because reqId 1 is
					// used for SSH_FXP_INIT every time a new subsystem is opened.
					nextId = 0;
				}
				retVal = nextId++;				
			}

			return retVal;
		}

		/// <summary>
		/// Send SSH_FXP_INIT and wait for SSH_FXP_VERSION.
		/// </summary>
		internal void Initialize2()
		{
			log.Debug("Initialize(): client version: {0}", ClientVersion);
			// First we send INIT
			SftpInit.SftpInitMessage initMsg = new SftpInit.SftpInitMessage(ClientVersion);
			_sendMessage(initMsg);
			// then wait for VERSION response
			SFTPMessage response = responseReader.GnuaBFLo164(initMsg.RequestId());
			checkNull(response);
			
			response.Log(ReplyPrefix);
			// Type checks here and below compare exact runtime types, so a subclass of the
			// expected reply type does not match and falls into the error branch.
			if(response.GetType().Equals(typeof(VersionResponse)))
			{
				// serverVersion stays 0 until this assignment runs, and FileNameEncoding reads it.
				// Names encoded before the version is known use the configured encoding. The
				// session runs at the lower of the server's version and the one offered.
				serverVersion = Math.Min((response as VersionResponse).Version, ClientVersion);
				log.Debug("Server SFTP version: {0}", serverVersion);
			}
			else
			{ 
				string msg = "SFTP subsystem failed to initialize";
				log.Error(msg);

				if(MessageReceived != null)
					MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + response.Name));

				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(msg);
			}
			log.Debug("SFTP subsystem started");
		}

		/// <summary>
		/// Close the subsystem and its response reader.
		/// </summary>
		internal override void Close()
		{
			// The channel is closed first, and then the response reader is shut down.
			base.Close();
			responseReader.Shutdown();
		}

		/// <summary>
		/// Immediately close connection without clean termination.
		/// </summary>
		internal void ShutdownSession()
		{
			// Unlike Close, this skips base.Close and shuts the underlying object and the reader
			// directly.
			Connection.Close();
			responseReader.Shutdown();
		}

		#endregion

		#region Methods - SFTP operations
        
        /// <summary>
		/// Returns a list of child file names of the given directory.
		/// </summary>
		/// <param name="dir">Directory remote handle</param>
		/// <param name="children">List to which to add new RemoteFile objects</param>
		/// <returns>Number of child names retrieved by this request, or -1
		/// when the end of the child list has been reached.
		/// </returns>
		internal int ListChildren(RemoteFile dir, ArrayList children)
		{
			// openHandles is an ArrayList of byte arrays, and byte arrays compare by reference. So
			// a handle only counts as open if the caller passes the same array instance that was
			// returned when it was opened; an equal copy is not found.
			if(!openHandles.Contains(dir.nKtadgVkeuY()))
			{
				// automatically try to open directory if it isn't already open
				OpenDirectoryForListing(dir);
				// make sure we got a valid handle
				if(!openHandles.Contains(dir.nKtadgVkeuY()))
				{
					string reason1 = "Failed to open directory: " + dir.GetPath();
					log.Error("ListChildren: "+ reason1);
					throw new IOException(reason1);
				}

			}
			
			// Tell the server to send us NAME responses 
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new SftpReadDir.SftpReadDirMessage(reqId, dir.nKtadgVkeuY());
			_sendMessage(msg); 
			
			// Get the first NAME response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);

			checkNull(response);

			response.Log(ReplyPrefix);

			int count = 0;
			// count is the number of names in this reply. Callers repeat the request until -1 is
			// returned, which marks end of list. For example, two replies of 100 and 37 names
			// followed by EOF give 100, 37, then -1.
			if (response.GetType().Equals(typeof(NameListResponse)))
			{
				NameListResponse nameResponse = response as NameListResponse;
				RemoteFile[] files = nameResponse.GetFiles();

				for(int i=0; i<files.Length; i++)
				{
					// The child path is the parent path joined with "/" and the entry name. For
					// example, "/home" and "a.txt" become "/home/a.txt".
					RemoteFile attrs = new RemoteFile(dir.GetPath() + "/" + files[i].Name, files[i].HZZadDHCdyp(), files[i].uZqadYTiKYq(), this);
					children.Add(attrs);
				}
				count = nameResponse.Length;
				
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				// A status of EOF is the normal end of the listing and gives -1. Any other status
				// code throws an IOException.
				if (status.McgaehOSuEo() 
					!= (int)EnterpriseDT.Net.Ftp.Ssh.SFTPConstants.StatusCode.EOF)
				{
					log.Error("ListChildren: "+status.SnqaeLvdvCH());
                    throw new IOException(status.SnqaeLvdvCH());
				}
				else //if EOF we'll handle it quietly b/c it isn't really an error
				{
				    //represents the end of the child list
					count = -1;
				}
			}
			else
			{
				_unexpectedRsp(response);
			}
			return count;
		}
		
		/// <summary>
		/// Create a directory.
		/// </summary>
		/// <param name="path">The name of the directory to be created.</param>
		internal void MakeDirectory(string path)
		{
			string absPath = GetAbsolutePath2(path);
			
			log.Debug("Make directory: "+ absPath);
			// Send the MKDIR request
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new MakeDirectoryRequest(reqId, absPath,
				new FileAttributes(), FileNameEncoding);
			_sendMessage(msg); 

			VerifyRequestOK(reqId);
		}
		
        /// <summary>
		/// Return the current working directory.
		/// </summary>
		/// <returns>The current working directory.</returns>
		internal string GetWorkingDirectory()
		{
			return GetAbsolutePath2(".");
		}
		
		/// <summary>
		/// Find out real path of e.g. ".." , resolving all symlinks.
		/// </summary>
		/// <param name="path">Directory to lookup.</param>
		/// <returns>The real path of e.g. ".." , rsolving all symlinks.</returns>
		internal string GetAbsolutePath2(string path)
		{
			// Send the REALPATH request
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new SftpRealPath.SftpRealPathMessage(reqId, path, FileNameEncoding);
			_sendMessage(msg);
			
			// Expect NAME from server
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);
            
			checkNull(response);

			response.Log(ReplyPrefix);
			
			string absPath = null;
			if (response.GetType().Equals(typeof(NameListResponse)))
			{
				RemoteFile[] dirs = (response as NameListResponse).GetFiles();
				// When the server returns zero names or more than one, the requested path is
				// returned unchanged instead of failing.
				if (dirs.Length != 1)
				{
					string reason = "Server responded to SSH_FXP_REALPATH with too many files";
					log.Warn("GetAbsolutePath: "+ reason);
					return path;
				}
				absPath = dirs[0].GetPath();
				
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				//just throw back the requested path if it doesn't exist 
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				log.Debug("GetAbsolutePath({0}): {1}", path, status.SnqaeLvdvCH());
				return path;
			}
			else
			{
				_unexpectedRsp(response);
			}
			
			return absPath;
		}

		/// <summary>
		/// Close the file hanlde referred by given hande
		/// </summary>
		/// <param name="handle">File reference</param>
		internal void CloseHandle(byte[] handle)
		{
			ValidateHandle(handle);
			// The handle is dropped from openHandles before the CLOSE request is sent. If the
			// server then rejects the close, the handle is already unusable locally.
			openHandles.Remove(handle);
			
			// Send the CLOSE request
			int reqId = NextRequestId();
			CloseHandleRequest msg = new CloseHandleRequest(reqId, handle);
			_sendMessage(msg); 

			VerifyRequestOK(reqId);
		}

		internal bool IsHandleOpen(byte[] handle)
		{
			return openHandles.Contains(handle);
		}

		internal void ValidateHandle(byte[] handle)
		{
			if(!openHandles.Contains(handle))
			{
				string reason = "Invalid file handle!";
				log.Error(reason);
				throw new IOException(reason);
			}
		}
		
        internal RemoteFile OpenDirectory(string path)
		{
			string absPath = GetAbsolutePath2(path);
			log.Debug("Opening directory " + absPath);
			
			// Send the OPENDIR request
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new OpenDirectoryRequest(reqId, absPath, FileNameEncoding);
			_sendMessage(msg); 
			
			// Get the Handle or StatusResponse
			byte[] handle = GetHandleResponse(reqId); 

			// Now get the attributes
			reqId = NextRequestId();
			msg = new StatRequest(reqId, absPath, FileNameEncoding);
			_sendMessage(msg); 
			
			// Expect an ATTRS from the server
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);

			checkNull(response);

			response.Log(ReplyPrefix);

			RemoteFile file = null;
			// If the STAT fails, the directory handle stays recorded in openHandles and is not
			// closed here.
			if (response.GetType().Equals(typeof(AttributesResponse)))
			{
				AttributesResponse attrsResp = response as AttributesResponse;
				FileAttributes attrs = attrsResp.P0TaPSpqbok();
				file = new RemoteFile(absPath, attrs, this);

				file.w4WadbdGWlr(handle);
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{

				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				log.Error("OpenDirectory: "+ status.SnqaeLvdvCH());
                throw new IOException(status.SnqaeLvdvCH());
			}
			else
			{
				_unexpectedRsp(response);
			}
			
			return file;
		}
		
		/// <summary>
		/// Open a given directory.
		/// </summary>
		/// <param name="dir">The directory object to open.</param>
		internal void OpenDirectoryForListing(RemoteFile dir)
		{
			log.Debug("Opening directory " + dir.GetPath());
			
			// Send the OPENDIR request
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new OpenDirectoryRequest(reqId, dir.GetPath(), FileNameEncoding);
			_sendMessage(msg); 
			// Get the Handle or StatusResponse
			byte[] handle = GetHandleResponse(reqId); 
			dir.w4WadbdGWlr(handle);
		}
		
		/// <summary>
		/// Open a file.
		/// </summary>
		/// <param name="filePath">The path of the file</param>
		/// <param name="flags">The open flags.</param>
		/// <param name="attr">The initial attributes to set.</param>
		/// <returns>A file transfer object.</returns>
		internal RemoteFile OpenFile(string filePath, int flags, FileAttributes attr)
		{	
			// A null attribute set becomes an empty one, so the OPEN request always carries
			// attributes.
			if(attr == null)
				attr = new FileAttributes();
			// Send OPENFILE
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new OpenFileRequest(reqId, filePath, flags, attr, FileNameEncoding);
			_sendMessage(msg); 

			// Get the Handle or StatusResponse
			byte[] handle = GetHandleResponse(reqId); 

			// Set the file handle
			RemoteFile file = new RemoteFile(filePath, null, this);

			file.w4WadbdGWlr(handle);

            return file;
		}

		/// <summary>
		/// Close a given file or directory.
		/// </summary>
		/// <param name="dir">The file or directory to be closed.</param>
		internal void CloseFile(RemoteFile dir)
		{
			CloseHandle(dir.nKtadgVkeuY());
		}

		/// <summary>
		/// Read a portion of data form the remote file.
		/// </summary>
		/// <param name="handle">The remote file handle.</param>
		/// <param name="offset">Offset in the remote file.</param>
		/// <param name="data">Data to be read into.</param>
		/// <param name="startPos">The start offset in the data array.</param>
		/// <param name="len">Length to be read.</param>
		internal int ReadFile(byte[] handle, long offset, byte[] data, int startPos, int len)
		{
			ValidateHandle(handle);
			
			// Rejects reads that would overflow the buffer. For example, a 100-byte array with
			// startPos 40 has room for 60 bytes, so len 70 throws.
			if(data.Length - startPos < len)
			{
				string s = "Output array size is smaller than read length!";
				log.Error("ReadFile: "+ s);
				throw new IOException(s);
			}
			
			// Send the READ request
			int reqId = SendReadRequest(handle, offset, len);

			return ReceiveReadResponse(data, startPos, reqId);   
		}

		/// <summary>
		/// Send the READ request
		/// </summary>
		/// <param name="handle">The remote file handle.</param>
		/// <param name="offset">Offset in the remote file.</param>
		/// <param name="len">Length to be read.</param>
		/// <returns>The request id of the READ request.</returns>
		internal int SendReadRequest(byte[] handle, long offset, int len)
		{			
			ReadFileRequest m = CreateReadRequest(handle, offset, len);

			_sendMessage(m);

			return m.RequestId();
		}

		/// <summary>
		/// Create message to the READ request
		/// </summary>
		/// <param name="handle">The remote file handle.</param>
		/// <param name="offset">Offset in the remote file.</param>
		/// <param name="len">Length to be read.</param>
		/// <returns>The READ request message.</returns>
		internal ReadFileRequest CreateReadRequest(byte[] handle, long offset, int len)
		{
			int reqId = NextRequestId();

			ReadFileRequest m = new ReadFileRequest(reqId, handle, offset, len);

			return m;
		}

		internal int ReceiveReadResponse(byte[] data, int pos, int reqId)
		{
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);
            
			checkNull(response);

			response.Log(ReplyPrefix);
            
			// Stays -1 when the server answers with an EOF status; any other status code throws.
			int count = -1;

			// Now expect DATA or StatusResponse with EOF!
			if (response.GetType().Equals(typeof(DataResponse)))
			{
				byte[] returnedData = (response as DataResponse).YslaPiRZirn();
				int ntuplets = (response as DataResponse).ukAaPfchhuG();
				// Copies only the byte count the server reported, which can be smaller than the
				// length that was asked for.
				Buffer.BlockCopy(returnedData, 0, data, pos, ntuplets);
				count = ntuplets;
			} 
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				if (status.McgaehOSuEo() != (int)EnterpriseDT.Net.Ftp.Ssh.SFTPConstants.StatusCode.EOF)
				{
					log.Error("ReadFile: "+ status.SnqaeLvdvCH());
					throw new IOException(status.SnqaeLvdvCH());
				}	
				// else EOF will return -1
			}
			else
			{
				_unexpectedRsp(response);
			}

			return count;
		}

        /// <summary>
        /// Write a portion of data to the remote file.
        /// </summary>
        /// <param name="handle">The remote file handle.</param>
        /// <param name="offset">The offset in the remote file.</param>
        /// <param name="data">The data to be written.</param>
        /// <param name="startPos">The offset in the data array.</param>
        /// <param name="len">Length to be written.</param>
        internal void WriteFile(byte[] handle, long offset, byte[] data, int startPos, int len)
		{
			if (!openHandles.Contains(handle))
			{
				string reason = "The handle is not valid!";
				log.Error("WriteFile: "+ reason);
				throw new IOException(reason);
			}

			// Same bounds rule as ReadFile: the data from startPos on must hold at least len
			// bytes.
			if(data.Length - startPos < len)
			{
				string reason = "Incorrect data array size!";
				log.Error("WriteFile: "+ reason);
				throw new IOException(reason);
			}

			// Send the WRITE request
			int reqId = NextRequestId();
			SftpWrite.SftpWriteMessage msg = new SftpWrite.SftpWriteMessage(reqId, handle, offset, data, startPos, len);
			_sendMessage(msg);

			// Verify the response
			VerifyRequestOK(reqId);
		}

		/// <summary>
		/// Initiate a write a portion of data to the remote file.
		/// This version returns before the data has been acknowledged by the remote sftp server.
		/// </summary>
		/// <param name="handle">The remote file handle.</param>
		/// <param name="offset">The offset in the remote file.</param>
		/// <param name="data">The data to be written.</param>
		/// <param name="startPos">The offset in the data array.</param>
		/// <param name="len">Length to be written.</param>
		internal int BeginWriteFile(byte[] handle, long offset, byte[] data, int startPos, int len)
		{
			if (!openHandles.Contains(handle))
			{
				string reason = "The handle is not valid!";
				log.Error("WriteFile: "+ reason);
				throw new IOException(reason);
			}

			if(data.Length - startPos < len)
			{
				string reason = "Incorrect data array size!";
				log.Error("WriteFile: "+ reason);
				throw new IOException(reason);
			}

			// Send the WRITE request
			int reqId = NextRequestId();
			SftpWrite.SftpWriteMessage msg = new SftpWrite.SftpWriteMessage(reqId, handle, offset, data, startPos, len);
			_sendMessage(msg);

			return reqId;
		}

		#region Methods - Version 3

        /// <summary>
		/// Set the owner attribute of a file/directory.
		/// </summary>
		/// <param name="path">The path of file/directory to be set.</param>
		/// <param name="owner">The requeste downer id.</param>
		public void ChangeOwner2(string path, int owner)
		{
			log.Debug("ChangeOwner("+ path +","+ owner +")");
			// Owner and group changes read the current attributes first and send the whole set
			// back with one field replaced.
			FileAttributes attrs = GetAttributes(path);
			attrs.YsYawnf7r2B(owner.ToString());
			SetPathAttributes(path, attrs);	
		}

		/// <summary>
		/// Set the group attribute of a file/directory.
		/// </summary>
		/// <param name="path">The path of file/directory to be set.</param>
		/// <param name="group">The requested group id.</param>
		public void ChangeGroup(string path, int group)
		{
			log.Debug("ChangeGroup("+ path +","+ group +")");
			FileAttributes attrs = GetAttributes(path);
			attrs.lEdawEXsiY6(group.ToString());
			SetPathAttributes(path, attrs);	
		}

		/// <summary>
		/// Set the permissions attribute of a file/directory.
		/// </summary>
		/// <param name="path">The path of file/directory to be set.</param>
		/// <param name="permissions">The new permissions value.</param>
		public void ChangePermissions2(string path, int permissions)
		{
			log.Debug("ChangePermissions("+ path +","+ permissions +")");
			// Starts from an empty attribute set, so only the permissions are sent and other
			// attributes are left as they are.
			FileAttributes attrs = new FileAttributes();
			attrs.lIXawpybPBm(permissions);
			SetPathAttributes(path, attrs);	
		}

		/// <summary>
		/// A file operation to rename a file on the remote SFTP server.
		/// </summary>
		/// <param name="fromPath">The current path.</param>
		/// <param name="toPath">The new path.</param>
		public void Rename(string fromPath, string toPath)
		{
			// Send the RENAME request
			int reqId = NextRequestId();
			RenameRequest msg = new RenameRequest(reqId, fromPath, toPath, FileNameEncoding);
			_sendMessage(msg); 
			VerifyRequestOK(reqId);		
		}

		#endregion

		#region Methods - Version 4

		/// <summary>
		/// A file operation to remove a directory on the remote SFTP server.
		/// </summary>
		/// <param name="path"></param>
		internal void RemoveDirectory(string path)
		{
			// Send the RMDIR request
			int reqId = NextRequestId();
			RemoveDirectoryRequest msg = new RemoveDirectoryRequest(reqId, path, FileNameEncoding);
			_sendMessage(msg); 
			VerifyRequestOK(reqId);	
		}

		/// <summary>
		/// A file operation to remove a file on the remote SFTP server.
		/// </summary>
		/// <param name="path"></param>
		internal void RemoveFile(string path)
		{
			// Send the REMOVE request
			int reqId = NextRequestId();
			RemoveFileRequest msg = new RemoveFileRequest(reqId, path, FileNameEncoding);
			_sendMessage(msg); 
			VerifyRequestOK(reqId);	
		}

		/// <summary>
		/// A file operation to create a symbolic link on the remote SFTP server.
		/// </summary>
		/// <param name="pathSource"></param>
		/// <param name="pathDest"></param>
		internal void CreateSymbolicLink(string pathSource, string pathDest)
		{
			// Send the SYMLINK request
			int reqId = NextRequestId();
			SftpPathPairMessages.SftpSymlinkMessage msg = new SftpPathPairMessages.SftpSymlinkMessage(reqId, pathSource, pathDest, FileNameEncoding);
			_sendMessage(msg); 
			VerifyRequestOK(reqId);	
		}

		internal uint ComputeFileCrc(string fileName, long offset, int len)
		{
			log.Debug("GetCrc("+ fileName +","+ offset +","+ len + ")");
			
			// Send the check-file request
			int reqId = NextRequestId();

			FileChecksum.CheckFileRequest msg = new FileChecksum.CheckFileRequest(reqId, fileName, offset, len);

			_sendMessage(msg);
			
			// Verify the response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);

			checkNull(response);

			response.Log(ReplyPrefix);

			if (response.GetType().Equals(typeof(ExtendedReplyMessage)))
			{
				ExtendedReplyMessage extended = response as ExtendedReplyMessage;
				// The checksum is taken as the first unsigned 32-bit value in the extended reply
				// payload.
				return extended.oa1aJBq7Mh5().ReadUInt32();
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				string reason = status.SnqaeLvdvCH();
				log.Warn("Site: "+ reason);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason, status.McgaehOSuEo());
			}
			else
			{
				_unexpectedRsp(response);
			}
			// Reached only if the reply is neither an extended reply nor a status, and
			// _unexpectedRsp always throws before this point.
			return (uint)0;
		}

		/// <summary>
		/// Sends the client identity information to the server and returns
		/// the identity the server replies with.
		/// </summary>
		/// <param name="info">The client identity.</param>
		internal EnterpriseDT.Net.Ftp.Ssh.SoftwareIdentity SendIdentity(EnterpriseDT.Net.Ftp.Ssh.SoftwareIdentity info)
		{
			log.Debug("Identity("+info.SoftwareName + ", " + info.SoftwareVersion + ", " + info.SoftwareEdition + ", " + info.APIVersion + ", " + info.InstanceID + ")" );

			// Send the identity request
			int reqId = NextRequestId();
			
			IdentityRequest msg = new IdentityRequest(reqId, info);

			_sendMessage(msg);
			
			// Verify the response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);
			
			checkNull(response);

			response.Log(ReplyPrefix);

			if (response.GetType().Equals(typeof(ExtendedReplyMessage)))
			{
				ExtendedReplyMessage extended = response as ExtendedReplyMessage;
				return new EnterpriseDT.Net.Ftp.Ssh.SoftwareIdentity(extended.oa1aJBq7Mh5());
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				string reason = status.SnqaeLvdvCH();
				log.Warn("Site: "+ reason);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason, status.McgaehOSuEo());
			}
			else
			{
				_unexpectedRsp(response);
			}
			return null;
		}

		/// <summary>
		/// Sends a SITE command to the server and returns the text of its reply.
		/// </summary>
		internal string GetSiteInfo(string commandString)
		{
			log.Debug("Site("+commandString + ")");
			
			// Send the SITE request
			int reqId = NextRequestId();
            
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new SshExec.ExecRequest(reqId, commandString);
			_sendMessage(msg);
			
			// Verify the response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);
			
			checkNull(response);

			response.Log(ReplyPrefix);

			string site_response = null;

			if (response.GetType().Equals(typeof(ExtendedReplyMessage)))
			{
				ExtendedReplyMessage extended = response as ExtendedReplyMessage;
				byte[] response_text = extended.oa1aJBq7Mh5().ReadString();
				// The reply text is decoded with the same encoding rule used for file names.
				site_response = FileNameEncoding.GetString(response_text);
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				string reason = status.SnqaeLvdvCH();
				log.Warn("Site: "+ reason);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason, status.McgaehOSuEo());
			}
			else
			{
				_unexpectedRsp(response);
			}
			return site_response;
		}

		#endregion
		
		#region Methods - Version 1-3

		/// <summary>
		/// Get file attributes of the named file.
		/// </summary>
		/// <param name="filePath">Path of the file</param>
		/// <returns>The file attributes.</returns>
		internal FileAttributes GetAttributes(string filePath)
		{
			log.Debug("GetAttributes(" + filePath + ")");

			// Send the GETATTR request
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new StatRequest(reqId, filePath, FileNameEncoding);
			_sendMessage(msg); 
			
			// Verify the response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);

			checkNull(response);

			response.Log(ReplyPrefix);
			
			FileAttributes file = null;
			if (response.GetType().Equals(typeof(AttributesResponse)))
			{
				file = (response as AttributesResponse).P0TaPSpqbok();
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				string reason = status.SnqaeLvdvCH() + " : " + filePath;
				log.Debug("GetAttributes: " + reason);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason, status.McgaehOSuEo());
			}
			else
			{
				_unexpectedRsp(response);
			}
			
			return file;
		}

		/// <summary>
		/// Get file attributes of the named file.
		/// </summary>
		/// <param name="handle">A valid handle reference to the object.</param>
		/// <returns>The file attributes.</returns>
		internal FileAttributes GetFileAttributes(RemoteFile handle)
		{
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = null;

			// Send the GETATTR request
			int reqId = NextRequestId();

			// if no handle is open, read attributes by path, else by handle
			if (!openHandles.Contains(handle.nKtadgVkeuY()))
			{
				msg = new StatRequest(reqId, handle.GetPath(), FileNameEncoding);
			}
			else
			{
				msg = new StatHandleRequest(reqId, handle.nKtadgVkeuY());
			}
			
			_sendMessage(msg); 
			
			// Verify the response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);

			checkNull(response);

			response.Log(ReplyPrefix);
			
			FileAttributes file = null;
			if (response.GetType().Equals(typeof(AttributesResponse)))
			{
				file = (response as AttributesResponse).P0TaPSpqbok();
			}
			else if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				string reason = status.SnqaeLvdvCH() + " : " + handle.GetPath();
				log.Warn("GetAttributes: " + reason);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason,status.McgaehOSuEo());
			}
			else
			{
				_unexpectedRsp(response);
			}
			
			return file;
		}

        /// <summary>
		/// Set the file attributes.
		/// </summary>
		/// <param name="handle">A valid handle reference to the object.</param>
		/// <param name="attr">Attributes to set.</param>
		public void SetFileAttributes(RemoteFile handle, FileAttributes attr)
		{
			// Setting attributes through a handle requires that handle to be recorded as open, or
			// an IOException is thrown.
			ValidateHandle(handle.nKtadgVkeuY());
			
			// send the SETSTAT
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new SetFileAttributesRequest(reqId, handle.nKtadgVkeuY(), attr);
			_sendMessage(msg); 

			// verify response
			VerifyRequestOK(reqId);
		}

		/// <summary>
		/// Returns the target of the given symbolic link.
		/// </summary>
		/// <param name="pathName"></param>
		/// <returns></returns>
		public string ReadLink(string pathName)
		{
			// Send SSH_FXP_READLINK pathName 
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new ReadLinkRequest(reqId, pathName, FileNameEncoding);
			_sendMessage(msg);
			
			// Verify the response
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);

			checkNull(response);

			response.Log(ReplyPrefix);
			
			// should be a NAME response
			if(response.GetType().Equals(typeof(NameListResponse)))
			{
				RemoteFile[] resp = (response as NameListResponse).GetFiles();
				// A READLINK reply must hold exactly one name; any other count throws here, unlike
				// REALPATH, which falls back to the input path.
				if(resp.Length != 1)
					throw new IOException("Server responded to SSH_FXP_REALLINK with too many files!");
				return resp[0].GetPath();
			}
			else if(response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				// Any status reply, including EOF, is a failure for READLINK.
				throw new IOException(status.SnqaeLvdvCH());
			}
			else
			{
				_unexpectedRsp(response);
			}
			return null;
		}

		/// <summary>
		/// Set the file attributes.
		/// </summary>
		/// <param name="path">The file path.</param>
		/// <param name="attr">Attributes to set.</param>
		public void SetPathAttributes(string path, FileAttributes attr)
		{
			// send the SETSTAT
			int reqId = NextRequestId();
			EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg = new SetPathAttributesRequest(reqId, path, attr, FileNameEncoding);
			_sendMessage(msg); 

			// verify response
			VerifyRequestOK(reqId);
		}
		#endregion

		/// <summary>
		/// Get handle for the ovject.
		/// </summary>
		/// <param name="reqId">The unique request id.</param>
		/// <returns>The handle for the file/diectory just opened.</returns>
		private byte[] GetHandleResponse(int reqId)
		{
			SFTPMessage response = responseReader.GnuaBFLo164(reqId);
		
			response.Log(ReplyPrefix);
            
			// A null reply throws an SFTPException before the type test.
			if (response == null)
			{
				string reason = "Unexpected null server response";
				log.Error("GetHandleResponse: "+ reason);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason);
			}
			
			// A status reply here always means the open failed. It is reported to MessageReceived
			// and thrown with the server's status code.
			if (response.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (response as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
				log.Debug("GetHandleResponse: "+ status.SnqaeLvdvCH());

				if(MessageReceived != null)
					MessageReceived(this, new FTPMessageEventArgs("Error - " + status.SnqaeLvdvCH()));

				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(status.SnqaeLvdvCH(), status.McgaehOSuEo());
			}

			// Any reply that is not a status is treated as a handle reply. The handle is recorded
			// in openHandles, and every later handle check depends on that record.
			byte[] handle = (response as HandleReply).f2saJ1U1VZ0();
			openHandles.Add(handle);
			return handle;
		}
		
		/// <summary>
		/// Log and send a message.
		/// </summary>
		/// <param name="msg">The message sent.</param>
		private void _sendMessage(EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg)
		{
			msg.Log(SendPrefix);

			SendData(msg.Encode());
		}

		/// <summary>
		/// Log several messages and send them in a single write.
		/// </summary>
		/// <param name="msgs">The messages to send.</param>
		internal void SendMessages(IEnumerable<SFTPMessage> msgs)
		{
			// Assign a memory stream for global messages per session
			MemoryStream memSSH = new MemoryStream();

			// Every message is logged and encoded in order, and the frames are joined into one
			// buffer. The whole batch then goes out in a single send, in the order the enumeration
			// gives.
			foreach (SFTPMessage msg in msgs)
			{
				msg.Log(SendPrefix);

				byte[] _frame = msg.Encode();

				memSSH.Write(_frame, 0, _frame.Length);
			}

			SendData(memSSH.ToArray());
		}

		/// <summary>
		/// CHeck the response message is not null and succeeded.
		/// </summary>
		/// <param name="reqId">The unique request id.</param>
		/// <returns>Result boolean to indicate if the message id okay or not.</returns>
		internal bool IsRequestSucceeded(int reqId)
		{
			// Unlike VerifyRequestOK, a null reply here gives false instead of an exception. A
			// non-status reply or a non-OK status still throws.
			SFTPMessage msg = responseReader.aEQaBxfd24C(reqId);
			if (msg == null)
				return false;

			msg.Log(ReplyPrefix);

			if (!msg.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				string reason = "Unexpected server response " + (msg == null ? "" : msg.Name);
				log.Error("VerifyRequestOK: "+ reason);

				if(MessageReceived != null && msg != null)
					MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + msg.Name));

				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason);
			}
			EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (msg as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
			// Any status code other than OK, including EOF, counts as a failure here.
			if (status.McgaehOSuEo() != (int)EnterpriseDT.Net.Ftp.Ssh.SFTPConstants.StatusCode.OK)
			{
				log.Error("VerifyRequestOK: "+ status.SnqaeLvdvCH());

				if(MessageReceived != null)
					MessageReceived(this, new FTPMessageEventArgs("Error - " + status.SnqaeLvdvCH()));

				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(status.SnqaeLvdvCH(), status.McgaehOSuEo());
			}

			return true;
		}

		/// <summary>
		/// CHeck the response message is not null and succeeded.
		/// </summary>
		/// <param name="reqId">The unique request id.</param>
		internal void VerifyRequestOK(int reqId)
		{
			SFTPMessage msg = responseReader.GnuaBFLo164(reqId);

			msg.Log(ReplyPrefix);

			// Only an exact SshFxpStatus with code OK passes. Any other reply type, or a status
			// with a non-OK code, is reported to MessageReceived and thrown as an SFTPException.
			if (msg == null || !msg.GetType().Equals(typeof(EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus)))
			{
				string reason = "Unexpected server response " + (msg == null ? "" : msg.Name);
				log.Error("VerifyRequestOK: "+ reason);

				if(MessageReceived != null && msg != null)
					MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + msg.Name));

				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason);
			}
			EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus status = (msg as EnterpriseDT.Net.Ftp.Ssh.SshFxpStatus);
			if (status.McgaehOSuEo() != (int)EnterpriseDT.Net.Ftp.Ssh.SFTPConstants.StatusCode.OK)
			{
				log.Error("VerifyRequestOK: "+ status.SnqaeLvdvCH());

				if(MessageReceived != null)
					MessageReceived(this, new FTPMessageEventArgs("Error - " + status.SnqaeLvdvCH()));

				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(status.SnqaeLvdvCH(), status.McgaehOSuEo());
			}
			
		}

		/// <summary>
		/// Tell the user we didn't understand the response.
		/// </summary>
		private void _unexpectedRsp(EnterpriseDT.Net.Ftp.Ssh.SFTPMessage msg)
		{
			// Used as the catch-all branch after the expected reply types; it notifies listeners
			// and then throws.
			string reason = "Unexpected server response (" + msg.Name + ")";
				
			log.Error(reason);

			if(MessageReceived != null)
				MessageReceived(this, new FTPMessageEventArgs("Error - unexpected response " + msg.Name));

			throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(reason);
		}

		private void checkNull(SFTPMessage msg)
		{
			// Shared guard: a missing reply is always turned into an SFTPException.
			if (msg == null)
			{
				string str = "Unexpected server response (null reply)";
				log.Error(str);
				throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(str);
			}
		}
		#endregion

	}
}
