/*
 * Runs the SFTP protocol over one SSH subsystem channel. Each operation takes a fresh request id
 * from NextRequestId and serializes a request through SendMessage. It then blocks on the session's
 * GetReply for that id and branches on the reply's runtime type: status, handle, name list,
 * attributes, data or extended reply. Handles returned by opens are kept in openHandles; reads,
 * writes, closes and handle-based attribute calls check that list first, and CloseFile drops the
 * entry. SetChannel must supply the session before any call that waits for a reply, and
 * Initialize2 does the version handshake. Failures are logged, some are also raised on
 * ErrorMessage, and all are thrown as SFTPException or IOException.
 */
using System;
using System.IO;
using System.Collections;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp.Ssh;

namespace SftpClient {

internal class SftpSubsystem : SshChannel {

    internal const int	DefaultTimeout	= 60;

    private const string	SEND_PREFIX  = "Send ";
    private const string	REPLY_PREFIX  = "Reply ";

    /// <summary>
    /// Protocol version announced to the server in the InitRequest built by Initialize2.
    /// </summary>
    private const int		CLIENT_VERSION = 3;
    private static Logger log = Logger.GetLogger("SFTPSubsystem");

    private int serverVersion;
    /// <summary>
    /// Starts at 1, and NextRequestId wraps it back to 0 before it can overflow; replies are
    /// matched to requests by this value.
    /// </summary>
    private int nextRequestId = 1;
    private SftpSession session;
    /// <summary>
    /// Holds the exact byte[] instances returned by GetHandleResponse. ArrayList.Contains falls
    /// back to array Equals, which is reference equality, so a copy with the same bytes is not
    /// recognised as open.
    /// </summary>
    private ArrayList openHandles = new ArrayList();

    private FTPMessageHandler messageHandler;
    /// <summary>
    /// Add and remove are synchronized on the instance. Subscribers are called before the matching
    /// exception is thrown in Initialize2, GetHandleResponse, IsRequestOk, VerifyRequestOk and
    /// ThrowUnexpectedResponse.
    /// </summary>
    public event FTPMessageHandler ErrorMessage {
        [System.Runtime.CompilerServices.MethodImpl(
	     System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
	    add {
	        messageHandler += value;
	    }
	    [System.Runtime.CompilerServices.MethodImpl(
	     System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
	    remove {
	        messageHandler -= value;
	    }
    }

    public SftpSubsystem(SshConnection con, int local_id) 
    : base(con, 
	SshChannelType.Subsystem, 
	local_id) {}

    /// <summary>
    /// Every reply wait goes through this session, so it must be set before Initialize2 or any
    /// other request.
    /// </summary>
    internal void SetChannel(SftpSession sftpSession) {
	session = sftpSession;	
    }

    /// <summary>
    /// The lock keeps concurrent callers from receiving the same id. Trace: when MaxValue-1 is
    /// returned the field becomes MaxValue; the next call resets it to 0 and returns 0, so MaxValue
    /// itself is never issued.
    /// </summary>
    internal int NextRequestId() {
        lock (this) {
	    if (nextRequestId == int.MaxValue) {
                nextRequestId = 0;
	    }
	    return nextRequestId++;
	}
    }

    /// <summary>
    /// Handshake: the reply is fetched by the InitRequest's own id. Only a VersionResponse is
    /// accepted, and its version is stored in serverVersion; any other reply raises ErrorMessage
    /// and throws SFTPException.
    /// </summary>
    internal void Initialize2() {
    	log.Info ("Initialize(): client version: {0}", CLIENT_VERSION);
    	InitRequest initMsg = new InitRequest(CLIENT_VERSION);
    	SendMessage(initMsg);
    	SftpMessage reply = 
	    session.GetReply(initMsg.GetRequestId());
    	VerifyResponseNotNull(reply);
    
    	reply.Log(REPLY_PREFIX);
    
    	if (reply.GetType().Equals(
		typeof(
VersionResponse))) {
    	    serverVersion = ((
VersionResponse)reply).GetVersion();

    	    log.Info ("Server SFTP version: {0}", 
		serverVersion);
    	} else {
    	    string errmsg = 
		"SFTP subsystem failed to initialize";
    
    	    log.Error (errmsg);
    
    	    if (messageHandler != null) {
    	    	messageHandler(this, new FTPMessageEventArgs(
		        "Error - unexpected response " 
			+ reply.Name));
    	    }
    	    throw new SFTPException(errmsg);
    	} // if
    
    	log.Debug ("SFTP subsystem started");
    } // startup_sftp
    
    /// <summary>
    /// Closes this channel through the base class and then shuts down the session, so pending and
    /// later reply waits go through a stopped session.
    /// </summary>
    internal override void Close() {
	base.Close();
	session.Shutdown();
    }

    /// <summary>
    /// Closes the whole SSH connection rather than just this channel, then shuts down the session.
    /// </summary>
    internal void CloseChannel() {
    	Connection.Close();
    	session.Shutdown();
    }

    /// <summary>
    /// Each call sends a single READDIR, so one call returns one batch of entries. The result is
    /// the batch size from the name list, or -1 when the server answers with status 1 (SSH_FX_EOF)
    /// to mark the end of the listing. Any other status throws IOException. The directory is opened
    /// first if its handle is not tracked.
    /// </summary>
    internal int ListChildren(
	    RemoteFile dir,
	    ArrayList attr_list) {
    // SEND SSH_FXP_OPENDIR
    // RECEIVE SSH_FXP_HANDLE or SSH_FXP_STATUS
    // SEND SSH_FXP_READDIR
    // RECEIVE SSH_FXP_NAME or SSH_FXP_STATUS

    	RemoteFile[] thesefiles = null;
    
    	if (!IsOpenHandle(dir.GetHandle())) {
    	    OpenRemoteDirectory(dir);
    	    // OpenRemoteDirectory throws on a status reply, so this second check only trips if the
    	    // handle did not end up tracked under the same array instance.
    	    if (!IsOpenHandle(dir.GetHandle())) {
    	    	string msg = "Failed to open directory: " 
		    + dir.GetPath();
	    	    log.Error ("ListChildren: " + msg);
    	    	throw new IOException(msg);
    	    }
    	} // if
    
    	int req_id = NextRequestId();
    	SftpMessage readdir_req = 
	    new ReadDirectoryRequest(req_id, dir.GetHandle());
    	SendMessage(readdir_req);
    
    	SftpMessage reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(reply);
    
    	reply.Log(REPLY_PREFIX);
    
    	int nmatch = 0;
    	if (reply.GetType().Equals(
		typeof(NameListResponse))) {
    	    NameListResponse names_reply =
		(NameListResponse) reply;
    	    thesefiles = names_reply.GetFiles();
    	    for (int j = 0; j < thesefiles.Length; ++j) {
    	    	// Child paths are built by joining the directory path and the entry name with "/".
    	    	// For example, "/home/u" and "a.txt" give "/home/u/a.txt".
    	    	RemoteFile fattrs = 
		 new RemoteFile(dir.GetPath() + "/" + thesefiles[j].GetName(),
    	    	            thesefiles[j].GetAttributes(), this);
    	    	attr_list.Add(fattrs);
    	    } // for
	    nmatch = names_reply.Length;
    	} else if (reply.GetType().Equals(
		    typeof(StatusResponse))) {
    	    StatusResponse status = 
		(StatusResponse) reply;
    
    	    // Status 1 is the end-of-listing case and is not an error; it falls through to the -1
    	    // return.
    	    if (status.GetStatus() != 1) {
    	    	log.Error ("ListChildren: " 
		    + status.GetMessage());
    	    	throw new IOException(status.GetMessage());
    	    }
	    nmatch = -1;
    	} else {
    	    ThrowUnexpectedResponse(reply);
    	} // if
    
    	return nmatch;
    } // fxp_readdir

    internal void MakeDirectory(string path) {
	// The path is canonicalised through REALPATH first. If the server answers that with a status,
	// GetAbsolutePath2 hands the input back unchanged, which still lets MKDIR run on a path that
	// does not exist yet.
	string abspath = GetAbsolutePath2(path);
	log.Debug ("Make directory: " + abspath);
    
    	int req_id = NextRequestId();
    	SftpMessage msg = 
	    new MakeDirectoryRequest(req_id, 
		abspath,
    		new FileAttributes());
    	SendMessage(msg);

    	VerifyRequestOk (req_id);
    }

    internal string GetCurrentDirectory() {
	return GetAbsolutePath2(".");
    }

    /// <summary>
    /// Sends REALPATH and returns the single path in the name-list reply. When the name list has
    /// any count other than one, or the server replies with a status, the input path is returned
    /// unchanged instead of throwing. Only an unexpected reply type throws.
    /// </summary>
    internal string GetAbsolutePath2(string path) {
    	int req_id = NextRequestId();
    	SftpMessage realpath = 
	    new RealPathRequest(req_id, path);
    	SendMessage(realpath);
    
    	SftpMessage reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(reply);
    
    	reply.Log(REPLY_PREFIX);
    
    	string canon_path = null;
    
    	if (reply.GetType().Equals(
		typeof(NameListResponse))) {
    	    // reply should be a SSH_FXP_NAME
    	    NameListResponse realpath_reply =
		(NameListResponse) reply;
    
    	    RemoteFile[] f = 
		realpath_reply.GetFiles();
    
    	    if (f.Length != 1) {
    	    	string errmsg = "Server responded to SSH_FXP_REALPATH with too many files";
    	    	log.Warn ("GetAbsolutePath: " + errmsg);
    	    	return path;
    	    }
    
    	    canon_path = f[0].GetPath();
    	} else if (reply.GetType().Equals(
		    typeof(StatusResponse))) {
    	    StatusResponse status = 
		(StatusResponse) reply;
    
    	    log.Debug ("GetAbsolutePath({0}): {1}", path, 
		status.GetMessage());
    
    	    return path;
    	} else {
    	    ThrowUnexpectedResponse(reply);
    	} // if
    
    	return canon_path;
    }

    internal void CloseFile (byte[] handle) {
	ValidateHandle(handle);

	// The handle is removed before CLOSE is sent, so it is no longer tracked even if the server
	// then reports an error.
	openHandles.Remove(handle);

    	int req_id = NextRequestId();
    	SftpMessage msg = 
	    new CloseHandleRequest(req_id, handle);
    	SendMessage(msg);

    	VerifyRequestOk (req_id);
    } // fxp_close

    internal bool IsOpenHandle(byte[] handle) {
	return openHandles.Contains(handle);
    } // file_exists

    internal void ValidateHandle(byte[] handle) {
    	if (!IsOpenHandle(handle)) {
    	    string errmsg = "Invalid file handle!";
    	    log.Error (errmsg);
    	    throw new IOException(errmsg);
    	}
    } // ensure_file_exists

    /// <summary>
    /// Does three round trips: REALPATH, then OPENDIR (whose handle becomes tracked), then STAT on
    /// the canonical path. The result carries both the attributes and the open handle.
    /// </summary>
    internal RemoteFile OpenDirectory(string dirpath) {
    	string abspathname = GetAbsolutePath2(dirpath);
    
    	log.Debug ("Opening directory " + abspathname);
    
    	// SEND SSH_FXP_OPENDIR
    	int req_id = NextRequestId();
    	SftpMessage diropen_req = 
	    new OpenDirectoryRequest(req_id, 
		abspathname);
    
    	SendMessage(diropen_req);
    
    	// RECEIVE SSH_FXP_HANDLE or SSH_FXP_STATUS
    	byte[] handle = GetHandleResponse(req_id);
    
    	// SEND SSH_FXP_STAT with the directory path
    	req_id = NextRequestId();
    	SftpMessage stat_req = 
	    new StatRequest(req_id, 
		abspathname);
    
    	SendMessage(stat_req);
    
    	// RECEIVE SSH_FXP_ATTRS or SSH_FXP_STATUS
    	SftpMessage attr_repl = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(attr_repl);
    
    	attr_repl.Log(REPLY_PREFIX);
    
    	RemoteFile attr = null;
    
    	if (attr_repl.GetType().Equals(
		typeof(
AttributesResponse))) {
    	    // Reply should be SSH_FXP_ATTRS
    	    attr = new 
RemoteFile(abspathname,
    	        ((
AttributesResponse) attr_repl)
			    .GetAttributes(), this);
    	    attr.SetHandle (handle);
    	} else if (attr_repl.GetType().Equals(
		    typeof(StatusResponse))) {
    	    // Reply should be SSH_FXP_STATUS
    	    StatusResponse stat = 
	    	(StatusResponse) attr_repl;
    	    log.Error ("OpenDirectory: " + stat.GetMessage());
    
    	    throw new IOException(stat.GetMessage());
	} else {
    	    ThrowUnexpectedResponse(attr_repl);
    	} // if
    
    	return attr;
    } // fxp_opendir

    /// <summary>
    /// Unlike OpenDirectory, the path is sent exactly as the RemoteFile holds it, and no STAT is
    /// made; only the handle is set on the given object.
    /// </summary>
    internal void OpenRemoteDirectory(RemoteFile attr) {
    	log.Debug("Opening directory " + attr.GetPath());
    
    	// SEND SSH_FXP_OPENDIR
    	int req_id = NextRequestId();
    	SftpMessage diropen_req = 
	    new OpenDirectoryRequest(req_id, attr.GetPath());
    	SendMessage(diropen_req);
    
    	// RECEIVE SSH_FXP_HANDLE or SSH_FXP_STATUS
    	byte[] handle = GetHandleResponse(req_id);
    	attr.SetHandle (handle);
    } // fxp_opendir

    // fxp_open
    internal RemoteFile CreateFile(
    	    	string abspath,
    	    	int fxp_open_pflags,
    	    	FileAttributes p_attrs) {

    	// A null attribute argument becomes an empty set, because the open request always carries
    	// an attribute block.
    	if (p_attrs == null) {
    	    p_attrs = new FileAttributes();
    	}
    
    	int req_id = NextRequestId();
    	SftpMessage openfile_req = 
	    new OpenFileRequest(req_id, 
		abspath, fxp_open_pflags, p_attrs);
    	SendMessage(openfile_req);
    
    	// RECEIVE SSH_FXP_HANDLE or SSH_FXP_STATUS
    	byte[] handle = GetHandleResponse(req_id);
    	// The returned RemoteFile has no attributes, only the path and the open handle.
    	RemoteFile file_attr = 
	    new RemoteFile(abspath, null, this);
    	file_attr.SetHandle (handle);
    
    	return file_attr;
    } // fxp_open

    internal void CloseDirectory (RemoteFile attr) {
	CloseFile (attr.GetHandle());
    }

    internal int ReadFile(
    	    	byte[] handle,
    	    	long file_offset,
    	    	byte[] out_data,
    	    	int out_data_index,
    	    	int desired_length) {
    // SEND SSH_FXP_READ with handle and also file offset
    	ValidateHandle(handle);
    
    	// Requires room for the full requested length after out_data_index. For example, an
    	// 8192-byte buffer at index 4096 accepts 4096 but rejects 4097.
    	if (out_data.Length - out_data_index < 
		desired_length) {
    	    string errmsg = 
		"Output array size is smaller than read length!";
    
    	    log.Error ("ReadFile: " + errmsg);
    	    throw new IOException(errmsg);
    	}
    
    	int req_id = NextRequestId();
    	SftpMessage read_req = 
	    new ReadFileRequest(req_id, 
		handle, file_offset, 
		desired_length);
    
    	SendMessage(read_req);
    
    	SftpMessage reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(reply);
    
    	reply.Log(REPLY_PREFIX);
    
    	int nread = 0;
    
    	if (reply.GetType().Equals(
		typeof(DataResponse))) {
    	    // Reply should be SSH_FXP_DATA with data
    	    byte[] data = ((DataResponse) reply).GetData();
    	    // The server may return fewer bytes than requested, so only data.Length bytes are
    	    // copied and reported.
    	    System.Buffer.BlockCopy (data, 0, out_data, out_data_index,
    	    	    data.Length);
    	    nread = data.Length;
    	} else if (reply.GetType().Equals(
		    typeof(StatusResponse))) {
    	    StatusResponse status = 
		(StatusResponse) reply;
    
    	    // Status 1 (SSH_FX_EOF) is accepted and yields 0 bytes read; any other status throws.
    	    if (status.GetStatus() != 1) {
    	    	log.Error ("ReadFile: " 
		    + status.GetMessage());
    	    	throw new IOException(status.GetMessage());
    	    }
    	} else {
    	    ThrowUnexpectedResponse(reply);
    	} // endif
    
    	return nread;
    } // fxp_read

    internal void WriteFile(
    	    	byte[] handle,
    	    	long file_offset,
    	    	byte[] data,
    	    	int data_offset,
    	    	int data_length) {
    // SEND SSH_FXP_WRITE with handle and file offset and data to write
    	if (!openHandles.Contains(handle)) {
    	    string errmsg = 
		"The handle is not valid!";
    
    	    log.Error ("WriteFile: " + errmsg);
    	    throw new IOException(errmsg);
    	}
    
    	// Same bounds rule as ReadFile: data_length bytes must exist from data_offset onward.
    	if (data.Length - data_offset < data_length) {
    	    string errmsg = "Incorrect data array size!";
    
    	    log.Error ("WriteFile: " + errmsg);
    	    throw new IOException(errmsg);
    	}
    
    	int req_id = NextRequestId();
    	SftpMessage write_req = 
	    new WriteFileRequest(req_id, 
		handle, file_offset, 
		data, data_offset, data_length);
    
    	SendMessage(write_req);

    	// Blocks until the server acknowledges this write with status 0.
    	VerifyRequestOk(req_id);
    } // fxp_write

    /// <summary>
    /// Same checks and WRITE request as WriteFile, but returns without waiting for the reply. The
    /// returned id has to be checked later with IsRequestOk or VerifyRequestOk, which lets several
    /// writes be in flight at once.
    /// </summary>
    internal int BeginWriteFile(
    	    	byte[] handle,
    	    	long file_offset,
    	    	byte[] data,
    	    	int data_offset,
    	    	int data_length) {
    // SEND SSH_FXP_WRITE with handle and file offset and data to write
    	if (!openHandles.Contains(handle)) {
    	    string errmsg = 
		"The handle is not valid!";
    
    	    log.Error ("WriteFile: " + errmsg);
    	    throw new IOException(errmsg);
    	}
    
    	if (data.Length - data_offset < data_length) {
    	    string errmsg = "Incorrect data array size!";
    
    	    log.Error ("WriteFile: " + errmsg);
    	    throw new IOException(errmsg);
    	}
    
    	int req_id = NextRequestId();
    	SftpMessage write_req = 
	    new WriteFileRequest(req_id, 
		handle, file_offset, 
		data, data_offset, data_length);
    
    	SendMessage(write_req);

	return req_id;
    } // fxp_write

    public void ChangeOwner2(string path, int uid) {
    	log.Debug("ChangeOwner(" + path + "," + uid + ")");
    
    	// Reads the current attributes and changes only the uid (as a string), then writes the
    	// whole set back with SETSTAT. That makes two round trips.
    	FileAttributes attrs = GetAttributes2(path);
    	attrs.SetUid(uid.ToString());
    
    	SetPathAttributes(path, attrs);
    }

    public void ChangeGroup2(string path, int gid) {
    	log.Debug("ChangeGroup(" + path + "," + gid + ")");
    
    	// Same read-modify-write as ChangeOwner2, with only the gid replaced.
    	FileAttributes attrs = GetAttributes2(path);
    	attrs.SetGid(gid.ToString());
    
    	SetPathAttributes(path, attrs);
    }

    public void ChangePermissions2(string path, int permissions) {
    	log.Debug("ChangePermissions(" + path 
		+ "," + permissions + ")");
    
    	// Unlike the owner and group changes, this starts from an empty attribute set, so SETSTAT
    	// carries only the permission bits.
    	FileAttributes attrs = new FileAttributes();
    	attrs.SetPermissions(permissions);
    
    	SetPathAttributes(path, attrs);
    }

    internal void RemoveDirectory(string path) {
    	// Paths for remove and rename are sent as given, without REALPATH canonicalisation.
    	int req_id = NextRequestId();
    	SftpMessage rmdir_msg = 
	    new RemoveDirectoryRequest(req_id, path);
    	SendMessage(rmdir_msg);

    	VerifyRequestOk (req_id);
    }

    internal void RemoveFile(string path) {
    	int req_id = NextRequestId();
    	SftpMessage remove_msg = 
	    new RemoveFileRequest(req_id, path);
    	SendMessage(remove_msg);

    	VerifyRequestOk (req_id);
    }

    internal void RenameFile(string oldpath, string newpath) {
    	int req_id = NextRequestId();
    	SftpMessage rename_msg = 
	    new RenameFileRequest(req_id,
		oldpath, newpath);
    	SendMessage(rename_msg);

    	VerifyRequestOk (req_id);
    }

    internal string GetSite(string message) {
    	log.Debug("Site(" + message + ")");
    
    	int req_id = NextRequestId();
    	SftpMessage extended_msg = 
	    new SiteRequest(req_id, message);
    	SendMessage(extended_msg);
    
    	SftpMessage reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(reply);
    
    	reply.Log(REPLY_PREFIX);
    
    	string reply_string = null;
    
    	if (reply.GetType().Equals(
		typeof(
	   	    SiteResponse))) {
    	    // Reply should be SSH_FXP_EXTENDED_REPLY
    	    byte[] reply_string_bytes = 
		((
SiteResponse) reply).GetData().ReadString();
    	    reply_string = System.Text.Encoding.UTF8.GetString(reply_string_bytes);
    	} else if (reply.GetType().Equals(
    		    typeof(StatusResponse))) {
    	    // Reply should be SSH_FXP_STATUS
    	    StatusResponse stat =
		(StatusResponse) reply;
    
    	    string errmsg = stat.GetMessage();
    	    log.Warn ("Site: " + errmsg);
    	    // The server's status code goes into the exception so callers can tell failure kinds
    	    // apart.
    	    throw new SFTPException(errmsg, stat.GetStatus());
    	} else {
    	    ThrowUnexpectedResponse(reply);
    	} // endif
    
    	return reply_string;
    }

    internal FileAttributes GetAttributes2(string path) {
    	log.Debug("GetAttributes(" + path + ")");
    
    	// SEND SSH_FXP_STAT with remote path
    	int req_id = NextRequestId();
    	SftpMessage stat_req_msg = 
	    new StatRequest(req_id, path);
    	SendMessage(stat_req_msg);
    
    	// RECEIVE SSH_FXP_ATTRS or SSH_FXP_STATUS
    	SftpMessage attr_reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(attr_reply);
    
    	attr_reply.Log(REPLY_PREFIX);
    
    	FileAttributes metadata = null;
    
    	if (attr_reply.GetType().Equals(
		typeof(
AttributesResponse))) {
    	    // Reply should be SSH_FXP_ATTRS
    	    metadata = ((
AttributesResponse) attr_reply).GetAttributes();
    	} else if (attr_reply.GetType().Equals(
    		    typeof(StatusResponse))) {
    	    // Reply should be SSH_FXP_STATUS
    	    StatusResponse stat = 
		(StatusResponse) attr_reply;
    
    	    // The path is added to the server message so the log and the exception show which path
    	    // failed.
    	    string errmsg = stat.GetMessage() + " : " + path;
    	    log.Warn ("GetAttributes: " + errmsg);
    	    throw new SFTPException(errmsg, stat.GetStatus());
    	} else {
    	    ThrowUnexpectedResponse(attr_reply);
    	} // endif
    
    	return metadata;
    }

    internal FileAttributes GetFileAttributes(RemoteFile attr) {
    	// SEND SSH_FXP_STAT with the path (if not an open file) or a
    	// request with the handle (if an open file - handle set in the attribute)
    	SftpMessage stat_req_msg = null;
    	int req_id = NextRequestId();
    
    	// The request type depends on whether the RemoteFile's handle is tracked: a StatRequest by
    	// path when it is not, an LStatRequest built from the handle when it is.
    	if (!IsOpenHandle(attr.GetHandle())) {
    	    stat_req_msg = new 
StatRequest(req_id, attr.GetPath());
    	} else {
     	    stat_req_msg = new  
LStatRequest(req_id, attr.GetHandle());
    	} // if
    
    	SendMessage(stat_req_msg);
    
    	// RECEIVE SSH_FXP_ATTRS or SSH_FXP_STATUS
    	SftpMessage attr_reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(attr_reply);
    
    	attr_reply.Log(REPLY_PREFIX);
    
    	FileAttributes metadata = null;
    
    	if (attr_reply.GetType().Equals(
		typeof(
AttributesResponse))) {
    	    // Reply should be SSH_FXP_ATTRS
    	    metadata = ((
AttributesResponse) attr_reply).GetAttributes();
    	} else if (attr_reply.GetType().Equals(
    		    typeof(StatusResponse))) {
    	    // Reply should be SSH_FXP_STATUS
    	    StatusResponse stat = 
		(StatusResponse) attr_reply;
    
    	    string errmsg = stat.GetMessage() + " : " + attr.GetPath();
    	    log.Warn ("GetAttributes: " + errmsg);
    	    throw new SFTPException(errmsg, stat.GetStatus());
    	} else {
    	    ThrowUnexpectedResponse(attr_reply);
    	} // endif
    
    	return metadata;
    } // fxp_fstat

    public void SetFileAttributes(RemoteFile attr, 
                              FileAttributes metadata) {
    	// Attributes are set by handle here, so the RemoteFile must hold a handle that is still
    	// tracked.
    	ValidateHandle(attr.GetHandle());

    	int req_id = NextRequestId();
    	SftpMessage set_stat_msg = 
	    new SetFileAttributesRequest(req_id, 
		    attr.GetHandle(), metadata);
    	SendMessage(set_stat_msg);
    
    	VerifyRequestOk(req_id);
    }

    public string ReadLink(string path) {
    	int req_id = NextRequestId();
    	SftpMessage readlink_req = 
	    new ReadLinkRequest(req_id, path);
    	SendMessage(readlink_req);
    
    	SftpMessage reply = 
	    session.GetReply(req_id);
    	VerifyResponseNotNull(reply);
    
    	reply.Log(REPLY_PREFIX);
    
    	if (reply.GetType().Equals(
		typeof(NameListResponse))) {
    	    NameListResponse readlink_reply =
		(NameListResponse) reply;
    
    	    RemoteFile[] f = 
		readlink_reply.GetFiles();
    
    	    // Any count other than exactly one entry is rejected with IOException.
    	    if (f.Length != 1) {
    	    	throw new IOException 
	    	    ("Server responded to SSH_FXP_REALLINK with too many files!");
    	    }
    	    return f[0].GetPath();
    	} else if (reply.GetType().Equals(
		    typeof(StatusResponse))) {
                StatusResponse stat = 
		    (StatusResponse) reply;
    	    throw new IOException(stat.GetMessage());
    	} else {
    	    ThrowUnexpectedResponse(reply);
    	} // endif
    
    	// ThrowUnexpectedResponse always throws, so this return is reached by no branch.
    	return null; // should never get here
    } // fxp_readlink

    /// <summary>
    /// Sets attributes by path with SETSTAT; success requires status 0, checked by VerifyRequestOk.
    /// </summary>
    public void SetPathAttributes(string path, FileAttributes attrs) {
    	// SEND SSH_FXP_SETSTAT
    	int req_id = NextRequestId();
    	SftpMessage set_stat_req_msg = 
	    new SetPathAttributesRequest(req_id, path, attrs);
    	SendMessage(set_stat_req_msg);
    
    	// RECEIVE SSH_FXP_STATUS
    	VerifyRequestOk (req_id);
    }

    // fxp_open result: SSH_FXP_HANDLE or SSH_FXP_STATUS
    private byte[] GetHandleResponse(int req_id) {
    	SftpMessage reply = 
	    session.GetReply(req_id);
    	reply.Log(REPLY_PREFIX);
    
    	if (reply == null) {
    	    string errmsg = "Unexpected null server response";
    	    log.Error ("GetHandleResponse: " 
		+ errmsg);
    	    throw new SFTPException(errmsg);
    	}
    
    	if (reply.GetType().Equals(
		typeof(StatusResponse))) {
    	    // Reply should be SSH_FXP_STATUS
    	    StatusResponse stat = 
		(StatusResponse) reply;
    	    log.Error ("GetHandleResponse: " + stat.GetMessage());
    
    	    if (messageHandler != null) {
    	    	messageHandler(this, new FTPMessageEventArgs(
		        "Error - " + stat.GetMessage()));
    	    }
    
    	    throw new SFTPException(stat.GetMessage(), stat.GetStatus());
    	} else {
    	    // Reply should be SSH_FXP_HANDLE
       	    byte[] handle  = ((
FileHandleResponse) reply).GetHandle();
    	    openHandles.Add(handle);
    
    	    return handle;
    	} // if
    } // read_file_handle_or_status_msg

    // Send SSH requests
    private void SendMessage(SftpMessage msg) {
    	msg.Log(SEND_PREFIX);
    	// The message is logged before being serialized and written to the channel.
    	SendData(msg.ToBytes());
    }

    /// <summary>
    /// Non-blocking counterpart of VerifyRequestOk, used for ids returned by BeginWriteFile. No
    /// reply yet from TryGetReply gives false. A reply other than a status throws, a nonzero status
    /// throws with its code, and status 0 gives true.
    /// </summary>
    internal bool IsRequestOk (int req_id) {
    	SftpMessage reply = 
	    session.TryGetReply(req_id);
    	if (reply == null) {
    	    return false;
    	}
    
    	reply.Log(REPLY_PREFIX);
    
    	if (!reply.GetType().Equals(typeof(StatusResponse))) {
    	    string errmsg = "Unexpected server response " 
		+ ((reply == null) ? "" : reply.Name);
    
    	    log.Error ("VerifyRequestOK: " + errmsg);
    
    	    if (messageHandler != null && reply != null) {
    	    	messageHandler(this, new FTPMessageEventArgs("Error - unexpected response " 
    	    	    + reply.Name));
    	    }
    
    	    throw new SFTPException(errmsg);
    	} // if
    
    	StatusResponse status = (StatusResponse) reply;
    	if (status.GetStatus() 
		!= 0) { // SSH_FX_OK
    	    log.Error ("VerifyRequestOK: " + status.GetMessage());
    
    	    if (messageHandler != null) {
    	    	messageHandler(this, new FTPMessageEventArgs(
		        "Error - " + status.GetMessage()));
    	    }
    
    	    throw new SFTPException(status.GetMessage(), status.GetStatus());
    	}

	return true;
    }

    /// <summary>
    /// Blocks for the reply to req_id and requires a status of 0 (SSH_FX_OK). A missing reply, a
    /// non-status reply or a nonzero status throws SFTPException; the last two also notify
    /// ErrorMessage subscribers first.
    /// </summary>
    internal void VerifyRequestOk(int req_id) {
        SftpMessage reply = 
	    session.GetReply(req_id);
    	reply.Log(REPLY_PREFIX);
    
    	if (reply == null || !reply.GetType().Equals(typeof(StatusResponse))) {
    	    string errmsg = "Unexpected server response " + ((reply == null) ? "" : reply.Name);
    
    	    log.Error ("VerifyRequestOK: " + errmsg);
    
    	    if (messageHandler != null && reply != null) {
    	    	messageHandler(this, new FTPMessageEventArgs("Error - unexpected response " + reply.Name));
    	    }
    
    	    throw new SFTPException(errmsg);
    	} // if
    
    	StatusResponse status = (StatusResponse) reply;
    	if (status.GetStatus() != 0) { // SSH_FX_OK
    	    log.Error ("VerifyRequestOK: " + status.GetMessage());
    
    	    if (messageHandler != null) {
    	    	messageHandler(this, new FTPMessageEventArgs("Error - " +
    	    	    status.GetMessage()));
    	    }
    
    	    throw new SFTPException(status.GetMessage(), status.GetStatus());
    	}
    }

    /// <summary>
    /// Always throws, after logging and notifying subscribers with the reply's name, so callers may
    /// treat it as ending their method.
    /// </summary>
    private void ThrowUnexpectedResponse(SftpMessage reply) {
    	string errmsg = "Unexpected server response (" + reply.Name + ")";
    
    	log.Error (errmsg);
    
    	if (messageHandler != null) {
    	    messageHandler(this, new FTPMessageEventArgs(
		"Error - unexpected response " + reply.Name));
    	}
    
    	throw new SFTPException(errmsg);
    }

    /// <summary>
    /// A null reply from GetReply becomes an SFTPException before any cast on the reply is tried.
    /// </summary>
    private void VerifyResponseNotNull(SftpMessage reply) {
    	if (reply == null) {
    	    string errmsg = "Unexpected server response (null reply)";
    	    log.Error (errmsg);
    	    throw new SFTPException(errmsg);
    	} // if
    } // verify_response_not_null

}

} // end of namespace
