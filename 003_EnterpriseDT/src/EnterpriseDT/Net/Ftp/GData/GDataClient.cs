using System;
using System.IO;
using System.Collections;
using System.Text;
using System.Diagnostics;
using System.Threading;

using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Http;
using EnterpriseDT.Google.GData.Documents;
using EnterpriseDT.Google.GData.Spreadsheets;
using EnterpriseDT.Google.GData.Client;
using EnterpriseDT.Google.GData.Client.ResumableUpload;
using GDataRequests;

namespace EnterpriseDT.Net.Ftp.GData
{

	/// <summary>
	/// Presents an online document store through the FTP-style client interface. Paths are virtual:
	/// "/" lists folders plus a synthetic "All items" folder, "/All items" lists every document,
	/// and any other path is resolved by its last component's title or taken as a resource URI.
	/// Uploads run asynchronously but each Put blocks until completion, so one instance handles one
	/// upload at a time.
	/// </summary>
	public class GDataClient : HttpClient
	{

		/// <summary>
		/// The name of the Google Docs folder containing every document on the account.
		/// </summary>
		public string ALL_ITEMS = "All items";

		/// <summary>
		/// GoogleDocs.Application - required by Google to report what application is accessing the API.
		/// </summary>
		private static string GOOGLE_APP_NAME = "EnterpriseDT-melbeTra-1";
		/// <summary>
		/// Base URI - used as a default when requesting all documents.
		/// </summary>
		private static string DOCS_BASE_URI = 
			"https://docs.google.com/feeds/default/private/full";
		/// <summary>
		/// Upload session base URI to use when uploading and converting documents to Google format.
		/// </summary>
		private static string UPLOAD_SESSION_BASE_URI = 
			"https://docs.google.com/feeds/upload/create-session/default/private/full";

		/// <summary>
		/// Logger.
		/// </summary>
		private Logger logger = Logger.GetLogger("GDataClient");

		/// <summary>
		/// Service for interacting with Google Documents.
		/// </summary>
		private EnterpriseDT.Google.GData.Documents.DocumentsService docsSvc;

		/// <summary>
		/// Service for interacting with Google Spreadsheets.
		/// </summary>
		private EnterpriseDT.Google.GData.Spreadsheets.SpreadsheetsService sheetsSvc;

		/// <summary>
		/// Uri indicating the default Google document collection to operate on.
		/// </summary>
		private Uri defaultUri;

		/// <summary>
		/// Created in Connect; the resumable uploader uses it, so uploads before Connect have no
		/// authenticator.
		/// </summary>
		private ClientLoginAuthenticator clientLogin;

		private RequestSettings settings;

		/// <summary>
		/// Created in Connect and used only to move an uploaded document into its target folder.
		/// </summary>
		private DocumentsRequest docsReq;

		/// <summary>
		/// The upload class sending Async requests.
		/// </summary>
		private ResumableUploader uploader;
		/// <summary>
		/// Holds only the absolute path of the default feed URI; listing and lookup use
		/// currentDirectory and defaultUri instead.
		/// </summary>
		private string path;
		// The mutex is signalled when an upload completes
		private AutoResetEvent mutex = new AutoResetEvent(false);

		// Remote file being transferred - a bit hacky but needed to work around
		// the fact the the async progress events don't provide the URI being 
		// transferred.
		private string remoteTransferFile;

		// Hold upload error
		private Exception uploadException;

		// Throw away trailing extension
		private bool uploadWithExtension;

		// Convert on upload
		private bool convertOnUpload = true;

		// Bytes counted since the last progress notification
		private long bytesSinceNotification;

		/// <summary>
		/// Constructor
		/// </summary>
		public GDataClient() : base()
		{
			// Both services send the same application name; spreadsheets have their own service so
			// exports of spreadsheets carry that service's credentials.
			docsSvc = new DocumentsService(GOOGLE_APP_NAME);
			sheetsSvc = new SpreadsheetsService(GOOGLE_APP_NAME);
			defaultUri = new Uri(DocumentsListQuery.documentsBaseUri);

			// Completion of each InsertAsync sets the mutex field, which DoUpload waits on.
			uploader = new ResumableUploader(1);

			uploader.AsyncOperationProgress += 
				new AsyncOperationProgressEventHandler(uploader_AsyncOperationProgress);

			uploader.AsyncOperationCompleted += 
				new AsyncOperationCompletedEventHandler(uploader_AsyncOperationCompleted);

			// Must run after defaultUri is built, since the path is taken from it.
			this.path = defaultUri.AbsolutePath;

			docsSvc.RequestFactory.UseGZip = true;

			((GDataRequestFactory)docsSvc.RequestFactory).KeepAlive = false;

			// Starts at the root, where only folders and the "All items" entry are listed.
			currentDirectory = "/";
		}

		/// <summary>
		/// The remote web host.
		/// </summary>
		public override string RemoteHost 
		{
			get { 
				return "docs.google.com";
			}
			set { 
				throw new ArgumentException("Cannot be set for Google Docs protocol");
			}
		}

		/// <summary>
		/// Convert Google documents on upload to latest Google Docs document format
		/// e.g. Microsoft Word to Google Docs.
		/// </summary>
		public bool ConvertOnUpload
		{
			get { return convertOnUpload; }
			set { convertOnUpload = value; }
		}

		/// <summary>
		/// Transfer uploaded files as their full original filename including trailing
		/// extension.  Default behaviour is to discard trailing extension.
		/// </summary>
		public bool UploadWithExtension
		{
			get { return uploadWithExtension; }
			set { uploadWithExtension = value; }
		}

		/// <summary>
		/// Return a DocumentsService in order to communicate with the Google Docs servers
		/// </summary>
		/// <returns>DocumentsService</returns>
		private DocumentsService GetDocsService()
		{
			// Credentials are attached lazily on first use so UserName and Password can be set
			// after construction; once set they are not replaced even if the properties change
			// later.
			if (docsSvc.Credentials == null && UserName != null && Password != null)
			{
				docsSvc.Credentials = new GDataCredentials(UserName, Password);
			}
			return docsSvc;
		}

		/// <summary>
		/// Return a SpreadsheetsService in order to communicate with the Google Spreadsheets servers
		/// </summary>
		/// <returns>SpreadsheetsService</returns>
		private SpreadsheetsService GetSheetsService()
		{
			if (sheetsSvc.Credentials == null && UserName != null && Password != null)
			{
				sheetsSvc.Credentials = new GDataCredentials(UserName, Password);
			}
			return sheetsSvc;
		}

		/// <summary>
		/// Connect to the remote host.
		/// </summary>
		public override void Connect()
		{
			// The one-document query forces authentication, so bad credentials fail here before
			// connected is set.
			base.CheckLicense();
			DocumentsListQuery query = new DocumentsListQuery();
			query.NumberToRetrieve = 1;
			// Authenticate with the Documents Service and see if we get back an error.
			GetDocsService().Query(query);
			connected = true;
			// These are built only after the query succeeds, so a failed login leaves them unset.
			clientLogin = new ClientLoginAuthenticator(GOOGLE_APP_NAME,ServiceNames.Documents,UserName,Password);

			// Setup the request settings. Its the object that acts on behalf of the 
			// user. Provide documents with user's the information. Name of the 
			// application (GOOGLE_APP_NAME) and users credentials.
			settings = new RequestSettings(GOOGLE_APP_NAME, UserName, Password);

			// Instantiate the DocumentsRequest object passing in the settings. docsReq 
			// is for creating, getting, updating and deleting documents and folders.
			docsReq = new DocumentsRequest(settings);
		}

		/// <summary>
		/// Download a file to the local drive.
		/// </summary>
		/// <param name="localPath">The local path of the file, or directory of the file.</param>
		/// <param name="remoteFile">The remote file name OR document ID.</param>
		public override void Get(string localPath, string remoteFile)
		{
			// When the target is a directory the file name comes from the remote title, or from
			// the fetched entry's title when a resource URI is given, with characters Windows
			// forbids replaced.
			if (Directory.Exists(localPath))
			{
				string entryTitle;
				if (Uri.IsWellFormedUriString(remoteFile, UriKind.Absolute))
				{
					entryTitle = MassageTitle(GetDocsService().Get(remoteFile).Title.Text);
				} 
				else
				{
					entryTitle = MassageTitle(PathUtil.GetFileName(remoteFile));
				}
				// localPath is a dir - append default file name
				localPath = Path.Combine(localPath, entryTitle);
			}

			// Invoke get!
			base.Get(localPath, remoteFile);
		}

		/// <summary>
		/// Upload a file
		/// </summary>
		/// <param name="localPath">Local file to upload.</param>
		/// <param name="remoteFile">The remote file to store the data as.</param>
		/// <param name="append">Whether to append.  Not supported.</param>
		/// <remarks>If remoteFile contains a folder path then the file
		/// will be uploaded to that folder.</remarks>
		public override void Put(string localPath, string remoteFile, bool append)
		{
			// cannot support APPEND
			if (append)
			{
				throw new ArgumentException("Append not supported.");
			}

			// The stream is disposed before the completion event fires.
			using (Stream input = File.OpenRead(localPath))
			{
				TransferEventArgs e = new TransferEventArgs(localPath,remoteFile,TransferDirection.UPLOAD,transferType);
				OnTransferStartedEx(e);
				// A TransferStarted handler may redirect the local path, so content type detection
				// and the completion event use the updated value.
				localPath = e.LocalFilePath;
				// Detection uses the local name here; the stream overload passes null so DoUpload
				// detects from the remote name.
				String uploadContentType = DetectDocumentContentType(localPath);
				// Note: lastBytesTransferred is set to 0 in DoUpload
				DoUpload(input,remoteFile,uploadContentType);
			}
			OnTransferCompleteEx( new TransferEventArgs(localPath,remoteFile,TransferDirection.UPLOAD,transferType) );
		}

		/// <summary>
		/// Detect the appropriate upload content type from the local file name.
		/// </summary>
		/// <param name="localPath">Name of local file.</param>
		/// <returns>Upload content type to use.</returns>
		private string DetectDocumentContentType(string localPath)
		{
			// Detect a special convert mime type from the file extension
			string uploadContentType = null;
			// A name such as "report.docx" yields "DOCX" as the lookup key; no extension or an
			// unknown one yields null.
			string extension = Path.GetExtension(localPath);
			if (extension != "")
			{
				extension = extension.Substring(1).ToUpper();
				if (DocumentsService.DocumentTypes.ContainsKey(extension))
				{
					uploadContentType = (string)DocumentsService.DocumentTypes[extension];
				}
			}
			return uploadContentType;
		}

		/// <summary>
		/// Upload a file (byte array)
		/// </summary>
		/// <param name="bytes">The data to store on the remote host.</param>
		/// <param name="remoteFile">The remote file to store the data as.</param>
		/// <param name="append">Whether to append. Not supported.</param>
		public override void Put(byte[] bytes, string remoteFile, bool append)
		{
			// The MemoryStream is closed only when CloseStreamsAfterTransfer is set.
			Put(new MemoryStream(bytes), remoteFile, append);
		}

		/// <summary>
		/// Upload a file (Stream).
		/// </summary>
		/// <param name="srcStream">The data to store on the remote host.</param>
		/// <param name="remoteFile">The remote file to store the data as.</param>
		/// <param name="append">Whether to append. Not supported.</param>
		/// <returns>The number of bytes transferred.</returns>
		public override long Put(Stream srcStream, string remoteFile, bool append)
		{
			TransferEventArgs e = new TransferEventArgs(srcStream,remoteFile,TransferDirection.UPLOAD,transferType);
			OnTransferStartedEx(e);

			long bytes = DoUpload(srcStream,remoteFile,null);

			OnTransferCompleteEx( new TransferEventArgs(srcStream,remoteFile,TransferDirection.UPLOAD,transferType) );
			// The caller's stream stays open unless CloseStreamsAfterTransfer is set.
			if (CloseStreamsAfterTransfer) 
			{
				srcStream.Close();
			}
			return bytes;
		}

		/// <summary>
		/// Changes the remote working directory.
		/// </summary>
		/// <param name="dir">The directory to change to. Must be an absolute path.</param>
		public override void ChDir(string dir)
		{
			// No validation: the path is stored as given and only resolved when listing or
			// uploading.
			currentDirectory = dir;
		}

		/// <summary>
		/// Rename a file.
		/// </summary>
		/// <param name="from">Name of remote file.</param>
		/// <param name="to">New name for remote file.</param>
		public override void Rename(string from, string to)
		{
			// Titles are matched exactly and the first match wins, so with duplicate titles only
			// one is renamed.
			DocumentEntry entry = FindEntry(from);
			entry.Title.Text = to;
			entry.Update();
		}

		/// <summary>
		/// Delete a file.
		/// </summary>
		/// <param name="remoteFile">Name of file to delete.</param>
		public override void Delete(string remoteFile)
		{
			FindEntry(remoteFile).Delete();
		}

		/// <summary>
		/// Gets the file size.
		/// </summary>
		/// <param name="remoteFile">File to query.</param>
		/// <returns>File size in bytes.</returns>
		public override long Size(string remoteFile)
		{
			// Size is the length of the export response, so it reflects the default export format
			// rather than any stored size; the body is discarded unread.
			FtpRequests.FtpRequest request = CreateRequest(remoteFile);
			FtpResponses.FtpResponse response = request.GetResponse();
			Stream responseStream = response.GetResponseStream();
			responseStream.Close();
			return response.ContentLength;
		}

		/// <summary>
		/// Gets the modification time for a file.
		/// </summary>
		/// <param name="remoteFile">File to query.</param>
		/// <returns>File modification time.</returns>
		public override DateTime ModTime(string remoteFile)
		{
			return FindEntry(remoteFile).Updated;
		}

		/// <summary>
		/// Cancel the current transfer.
		/// </summary>
		public override void CancelTransfer()
		{
			base.CancelTransfer();
			// remoteTransferFile is the token passed to InsertAsync, so this targets the current
			// upload.
			uploader.CancelAsync(remoteTransferFile);
		}

		/// <summary>
		/// Gets directory contents, calling the callback as each file is found.
		/// </summary>
		/// <param name="dirPath">The remote directory to list; use null or the empty string
		/// to indicate the current remote working directory.</param>
		/// <param name="dirListCallback">A delegate that will be called for each file in the
		/// directory listing, as each file is read.</param>
		/// <returns>The directory contents.</returns>
		public override FTPFile[] DirDetails(string dirPath, FTPFileCallback dirListCallback)
		{
			try 
			{
				 // The flag suppresses throttling and, unless transferNotifyListings is set,
				 // progress notifications while listing.
				 currentlyListing = true;
				 ArrayList files = new ArrayList();
				 if (dirPath == null || dirPath == "") 
					dirPath = currentDirectory;

				bool listDocuments, listFolders;
				String contentUri;

				// Root shows folders only, plus the synthetic "All items" folder first.
				if (dirPath == "/")
				{
					listFolders = true;
					listDocuments = false;
					contentUri = defaultUri.AbsoluteUri;
					files.Add(new FTPFile(ALL_ITEMS, 0, true, DateTime.MinValue));
				} 
				else if (dirPath == "/" + ALL_ITEMS) 
				{
					listFolders = false;
					listDocuments = true;
					contentUri = defaultUri.AbsoluteUri;
				}
				else
				{
					if (Uri.IsWellFormedUriString(dirPath,UriKind.Absolute))
					{
						// This is a resource ID
						listDocuments = true;
						listFolders = true;
						contentUri = dirPath;
					}
					else 
					{
						listDocuments = true;
						listFolders = true;
						DocumentEntry entry = null;
						// Only the last path component is looked up, so nested paths resolve by
						// leaf title alone and the first exact title match is used.
						entry = FindEntry(PathUtil.GetFileName(dirPath));
						contentUri = entry.Content.AbsoluteUri;
					}
				}

				DocumentsListQuery query = new DocumentsListQuery(contentUri);
				query.ShowFolders = listFolders;
				query.ShowDeleted = false;
				DocumentsFeed feed = GetDocsService().Query(query);
				foreach (DocumentEntry entry in feed.Entries)
				{
					// The feed may contain both kinds even when ShowFolders is false, so entries
					// are filtered again here.
					if (entry.IsFolder && listFolders
							|| !entry.IsFolder && listDocuments)
					{
						string entryTitle = entry.Title.Text;
						string ext = GetPreferredExtension(entry);
						// The export extension is appended so names like "Report" list as
						// "Report.doc"; the same name passed back to FindEntry would need the bare
						// title.
						if (ext != null && !entryTitle.EndsWith("." + ext))
						{
							entryTitle = entryTitle + "." + ext;
						}
						// Size -1 marks it as unknown, since listings carry no byte count.
						FTPFile thisFile = new FTPFile(entryTitle, -1, entry.IsFolder, entry.Updated);
						// The self URI lets callers address the entry directly instead of by
						// title.
						thisFile.Identifier = entry.SelfUri.ToString();
						files.Add(thisFile);
						if (dirListCallback != null)
						{
							dirListCallback(thisFile);
						}
					}
				}
				return (FTPFile [])files.ToArray(typeof(FTPFile));
			}
			finally 
			{
				currentlyListing = false;
			}
		}

		/// <summary>
		/// Gets the contents of a directory.
		/// </summary>
		/// <param name="dirPath">Directory path.</param>
		/// <returns>Directory contents.</returns>
		public override FTPFile[] DirDetails(string dirPath)
		{
			return DirDetails(dirPath, null);
		}

		/// <summary>
		/// Upload data to a remote file, waiting for the async upload to complete and
		/// moving the new document into its folder if needed.
		/// </summary>
		/// <param name="sourceStream">The data to upload.</param>
		/// <param name="remoteFile">Path of the remote file.</param>
		/// <param name="contentType">Upload content type, or null to detect it.</param>
		/// <returns>The number of bytes transferred.</returns>
		private long DoUpload(Stream sourceStream, string remoteFile, string contentType)
		{
			// Counters are reset per upload because progress events report absolute positions.
			lastBytesTransferred = 0;
			bytesSinceNotification = 0;
			if (throttler != null)
				throttler.Reset();

			string folderPath = PathUtil.GetFolderPath(remoteFile);
			// GetFolderPath returns the input unchanged when there is no folder part.
			bool uploadToFolder = folderPath != remoteFile;
			// With no folder in the name, uploading from a real folder directory targets that
			// folder; the root and "All items" mean no move.
			if (!uploadToFolder && currentDirectory != "/" + ALL_ITEMS
					&& currentDirectory != "/")
			{
				folderPath = currentDirectory;
				uploadToFolder = true;
			}

			// The default is to convert on upload
			// and push to the correct format, so if
			// it's a Word Doc, then it will be converted
			// to that on upload.
			bool toConvert = convertOnUpload;
			if (contentType == null)
			{
				// Detection uses the remote name; an unknown extension falls back by transfer
				// mode.
				contentType = DetectDocumentContentType(remoteFile);
				// If still null, then don't set contentType and set DocumentEntry.Convert to false.
				// ALSO check we're doing a binary transfer.  If not, convert to 'txt' to maintain 
				// backwards compatability, as only txt and html are supported conversions with ASCII
				// transfer mode, whereas ALL are supported with binary conversions.
				if (contentType == null)
				{
					if (TransferType == FTPTransferType.ASCII)
					{
						contentType = (string)DocumentsService.DocumentTypes["TXT"];
					} 
					else
					{
						contentType = "binary/octet-stream";
						toConvert = false;
						logger.Debug("No conversion for unknown binary uploads");
					}
				}
				else if (contentType == (string)DocumentsService.DocumentTypes["PDF"])
				{
					toConvert = false;
					logger.Debug("No conversion for PDF uploads");
				}
			}

			// Must be set before InsertAsync so a CancelTransfer during the wait uses it.
			remoteTransferFile = remoteFile;

			// Only grab the file title, not the directory components
			string fileTitle = null;
			if (uploadWithExtension) 
			{
				fileTitle = PathUtil.GetFileName(remoteFile);
			} 
			else 
			{
				// With extension stripping, "notes.txt" is titled "notes"; FindEntry later
				// searches by this same title.
				fileTitle = PathUtil.GetFileNameWithoutExtension(remoteFile);
			}

			// Cleared before starting so an error from a previous upload is not reported again.
			uploadException = null;

			Document newDocument = new Document();
			newDocument.Title = fileTitle; 
			newDocument.MediaSource = new MediaFileSource(sourceStream,fileTitle,contentType);

			string resumableCreateMediaUri = UPLOAD_SESSION_BASE_URI;
			if (!toConvert)
			{
				// Documents that are not converted are stored as uploaded files rather than native
				// documents.
				resumableCreateMediaUri = resumableCreateMediaUri + "/?convert=false";
			}
			Uri postUri = new Uri(resumableCreateMediaUri);
			AtomLink link = new AtomLink(postUri.AbsoluteUri);
			link.Rel = ResumableUploader.CreateMediaRelation;
			newDocument.DocumentEntry.Links.Add(link);
			uploader.InsertAsync(clientLogin, newDocument.DocumentEntry, remoteFile);

			// Blocks until the completion handler sets the event; if it never fires, this call
			// never returns.
			mutex.WaitOne();

			// Check the upload exception for any problems.  THe async exception handler
			// ensures only one of: Entry, Feed or Exception are provided.
			if (uploadException != null) {
				string message = uploadException.Message; 
				if (uploadException is GDataRequestException) {
					message = ((GDataRequestException)uploadException).ResponseString;
					logger.Debug("Upload failed {0}",message); 
				}
				throw new FTPException(message);
			}

			DocumentEntry folderEntry = null;
			if (uploadToFolder) {
				// Only the leaf folder name is looked up, so the first exact title match receives
				// the file.
				folderEntry = FindEntry(PathUtil.GetFileName(folderPath));
			}

			// Find the newly uploaded document now we know its name.
			DocumentEntry uploadedFileEntry = FindEntry(fileTitle);

			// Move it to the correct place if uploading to a folder
			if (folderEntry != null) {
				// Entries are fetched again through docsReq because the move needs its own
				// Document type.
				Document entry1 = docsReq.Retrieve<Document>(new Uri(docsReq.BaseUri + "/" + uploadedFileEntry.ResourceId));
				Document entry2 = docsReq.Retrieve<Document>(new Uri(docsReq.BaseUri + "/" + folderEntry.ResourceId));
				docsReq.MoveDocumentTo(entry2, entry1);
			}

			logger.Debug("Transferred " + lastBytesTransferred + " bytes to remote host");

			return lastBytesTransferred;
		}

		/// <summary>
		/// Replace any characters that are not permitted in a GDocs file name.
		/// </summary>
		/// <param name="title">Current file title.</param>
		/// <returns>Permitted title.</returns>
		private string MassageTitle(string title) {

			// Replaces characters forbidden in Windows file names, e.g. "a/b:c" becomes "a-b-c".
			StringBuilder titleBuf = new StringBuilder( title );
			char [] NOT_ALLOWED = { '<', '>', ':', '"', '/', '\\', '|', '?', '*'  };
			foreach (char notAllowed in NOT_ALLOWED) {
				titleBuf.Replace( notAllowed, '-' );
			}
			return titleBuf.ToString();
		}

		/// <summary>
		/// Create and return a request.
		/// </summary>
		/// <param name="remoteFile">The remote file being transferred.</param>
		/// <returns>A request instance.</returns>
		internal override FtpRequests.FtpRequest CreateRequest(string remoteFile)
		{
			return CreateRequest(null, remoteFile);
		}

		/// <summary>
		/// Create and return a request.
		/// </summary>
		/// <param name="localFile">The local file being transferred to/from.</param>
		/// <param name="remoteFile">The remote file being transferred.</param>
		/// <returns>A request instance.</returns>
		internal override FtpRequests.FtpRequest CreateRequest(string localFile, string remoteFile)
		{
			CheckLicense();
			DocumentEntry entry = FindEntry(remoteFile);
			string urlString = entry.Content.AbsoluteUri;

			string outputFormat = null;
			string localExt;
			// A local name "out.pdf" gives "pdf"; a name without an extension leaves the default
			// of the document type.
			if (localFile != null) {
				localExt = PathUtil.GetExtension(localFile);
				if (localExt.Length > 1)
					outputFormat = localExt.Substring(1);
			}

			// * key is the type of document being downloaded.
			// * value is an Array of possible formats for that particular type of 
			//   document. 
			// * The first item in the Array is the default format which will be used
			//     when no valid output format is specified in the URL.

			if (entry.IsFolder) 
			{
				throw new FTPException("Cannot download folder: " + localFile);
			} 
			else if (entry.IsDocument) 
			{
				if (TransferType == FTPTransferType.ASCII)
				{
					if (outputFormat == null) 
					{
						outputFormat = "txt";
					} 
					else 
					{
						if (outputFormat != "txt" && outputFormat != "html") {
							throw new FTPException("Invalid local file extension for ASCII download of document: " + localFile);
						}
					}
				} 
				else // binary 
				{
					if (outputFormat == null) 
					{
						outputFormat = "doc";
					} 
					else 
					{
						if (outputFormat != "doc" && outputFormat != "docx" 
								&& outputFormat != "odt" && outputFormat != "pdf" 
								&& outputFormat != "png" && outputFormat != "rtf"
								&& outputFormat != "zip") 
						{
							throw new FTPException("Invalid local file extension for binary download of document: " + localFile);
						}
						// The export names "docx" as "doc"; likewise xlsx, pptx and pps map below.
						if (outputFormat == "docx")
							outputFormat = "doc";
					}
				}
			}
			else if (entry.IsSpreadsheet) 
			{
				if (TransferType == FTPTransferType.ASCII)
				{
					if (outputFormat == null) 
					{
						outputFormat = "csv";
					} 
					else 
					{
						if (outputFormat != "csv" && outputFormat != "tsv" 
								&& outputFormat != "html") 
						{
							throw new FTPException("Invalid local file extension for ASCII download of spreadsheet: " + localFile);
						}
					}
				} 
				else 
				{
					if (outputFormat == null) 
					{
						outputFormat = "xls";
					} 
					else 
					{
						if (outputFormat != "xls" && outputFormat != "xlsx" 
								&& outputFormat != "ods" && outputFormat != "pdf") 
						{
							throw new FTPException("Invalid local file extension for binary download of spreadsheet: " + localFile);
						}
						if (outputFormat == "xlsx")
							outputFormat = "xls";
					}
				}
			} 
			else if (entry.IsPresentation) 
			{
				if (TransferType == FTPTransferType.ASCII)
				{
					if (outputFormat == null) 
					{
						outputFormat = "txt";
					} 
					else 
					{
						if (outputFormat != "txt") 
						{
							throw new FTPException("Invalid local file extension for ASCII download of presentation: " + localFile);
						}
					}
				} 
				else 
				{
					if (outputFormat == null) 
					{
						outputFormat = "ppt";
					} 
					else 
					{
						if (outputFormat != "ppt" && outputFormat != "pptx" 
								&& outputFormat != "pps" && outputFormat != "png"
								&& outputFormat != "pdf") 
						{
							throw new FTPException("Invalid local file extension for binary download of presentation: " + localFile);
						}
						if (outputFormat == "pptx" || outputFormat == "pps")
							outputFormat = "ppt";
					}
				}
			} 
			else if (entry.IsDrawing) 
			{
				if (TransferType == FTPTransferType.ASCII)
				{
					if (outputFormat == null) 
					{
						outputFormat = "svg";
					} 
					else 
					{
						if (!outputFormat.Equals("svg")) 
						{
							throw new FTPException("Invalid local file extension for ASCII download of drawing: " + localFile);
						}
					}
				} 
				else 
				{
					if (outputFormat == null) 
					{
						outputFormat = "png";
					} 
					else 
					{
						if (outputFormat != "png" && outputFormat != "jpg" 
								&& outputFormat != "jpeg" && outputFormat != "pdf") 
						{
							throw new FTPException("Invalid local file extension for binary download of presentation: " + localFile);
						}
						// Drawings export as "jpeg", so "jpg" is renamed.
						if (outputFormat == "jpg")
							outputFormat = "jpeg";
					}
				}
			} 
			else if (entry.IsPDF) 
			{
				if (TransferType == FTPTransferType.ASCII)
				{
					throw new FTPException("Cannot download PDF files as ASCII");
				}
				else
				{
					if (outputFormat == null) 
					{
						outputFormat = "pdf";
					} 
					else 
					{
						if (outputFormat != "pdf") 
						{
							throw new FTPException("Invalid local file extension for binary download of PDF: " + localFile);
						}
					}
				}
			}
			else
			{
				// Other file types download as stored, with no export parameter.
				outputFormat = null;
			}

			// append any needed output format
			if (outputFormat != null) 
			{
				// if the URL already contains a query string
				if (urlString.Contains("?")) 
				{
					urlString += "&";
				} 
				else 
				{
					urlString += "?";
				}
				urlString += "exportFormat=" + outputFormat;
			}

			IGDataRequest docsReq, sheetsReq;

			// This is an ugly way of doing it, but it works.
			if (entry.IsSpreadsheet)
			{
				sheetsReq = GetSheetsService().RequestFactory.CreateRequest(GDataRequestType.Query, new Uri(urlString));
				sheetsReq.Credentials = GetSheetsService().Credentials;
				return new DocumentDownloadRequest(sheetsReq, entry);
			}
			else
			{
				docsReq = GetDocsService().RequestFactory.CreateRequest(GDataRequestType.Query, new Uri(urlString));
				docsReq.Credentials = GetDocsService().Credentials;
				return new DocumentDownloadRequest(docsReq, entry);
			}
		}

		/// <summary>
		/// Returns the preferred extension for a document entry.
		/// </summary>
		/// <param name="entry">The document entry.</param>
		/// <returns>A three character file extension, or null
		/// if one could not be determined from the content type.</returns>
		private static string GetPreferredExtension(DocumentEntry entry) 
		{
			if (entry.IsDocument) 
			{
				return "doc";
			}
			else if (entry.IsSpreadsheet) 
			{
				return "xls";
			}
			else if (entry.IsPresentation) 
			{
				return "ppt";
			}
			else if (entry.IsDrawing) 
			{
				return "png";
			}
			else if (entry.IsPDF) 
			{
				return "pdf";
			}
			return null;
		}

		/// <summary>
		/// Finds the entry in Google documents for the given file title or resource ID.
		/// </summary>
		/// <param name="localFile">the file title or resource ID.</param>
		/// <returns>the Google documents entry corresponding to the
		/// file; throws an FTPException if none is found.</returns>
		private DocumentEntry FindEntry(string localFile)
		{
			logger.Debug("FindEntry(" + localFile + ")");

			// localFile is either actually a file title, or a resource ID
			if (Uri.IsWellFormedUriString(localFile,UriKind.Absolute))
			{
				return (DocumentEntry) GetDocsService().Get(localFile);
			} 
			else {
				// we can use our custom serach query class
				DocumentsListQuery query = new DocumentsListQuery(defaultUri.AbsoluteUri);
				query.Title = localFile;
				query.TitleExact = true;
				query.ShowFolders = true;

				// call the API
				DocumentsFeed resultFeed = GetDocsService().Query(query);

				// interpret the search response
				if (resultFeed.Entries.Count == 0)
				{
					throw new FTPException("File not found: " + localFile);
				}
				return (DocumentEntry) resultFeed.Entries[0];
			}
		}

		/// <summary>
		/// UploadAsync has progressed.
		/// </summary>
		/// <param name="sender">Object sending event.</param>
		/// <param name="e">Event arguments.</param>
		private void uploader_AsyncOperationProgress(object sender, AsyncOperationProgressEventArgs e)
		{

			// Ignore initialization event
			if (e.Uri == null) {
				return;
			}

			// Note: e.Total is geven by the headers and is a very approximate content length
			// and can actully be smaller.  We separately calculate the content length so ignore.

			int SIZE = (int)(e.Position - lastBytesTransferred);
			lastBytesTransferred = e.Position;
			logger.Debug("lastBytesTransferred=" + lastBytesTransferred);

			bytesSinceNotification += SIZE;
			if (!currentlyListing && throttler != null) {
				// Throttling gets the running total, which DoUpload resets along with the
				// throttler.
				throttler.ThrottleTransfer(lastBytesTransferred);
			}

			if ( !currentlyListing || (currentlyListing && transferNotifyListings) ) {
				// Notifications are batched: a listener gets one per monitorInterval bytes, not
				// one per event.
				if (bytesSinceNotification >= monitorInterval) {
					OnBytesTransferred(new BytesTransferredEventArgs((string)e.UserState, lastBytesTransferred, 0));
					bytesSinceNotification = 0;
				}
			}
		}

		/// <summary>
		/// UploadAsync has completed.
		/// </summary>
		/// <param name="sender">Object sending event.</param>
		/// <param name="e">Event arguments.</param>
		private void uploader_AsyncOperationCompleted(object sender, AsyncOperationCompletedEventArgs e)
		{
			// Recorded before the mutex is set so DoUpload sees it once it resumes.
			uploadException = e.Error;
			
			// Can't set these in finalizer as to access e.Feed and e.Entry you need to wait
			// to be notified of operation completion.
			if (e.Error == null) {
				if (e.Entry != null) {
					lastFileTransferred = e.Entry.Title.Text;
				} else if (e.Feed != null) {
					// A feed with other than one entry leaves lastFileTransferred unchanged.
					if (e.Feed.Entries.Count != 1) {
						logger.Error("Returned feed should contain 1 entry.  It contains {0}.",null,e.Feed.Entries.Count);
					} else {
						lastFileTransferred = e.Feed.Entries[0].Title.Text;
					}
				}
			}
			// signal the upload is completed and continue transferring
			mutex.Set();
		}
	}
}
