using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Resources;
using System.Windows.Forms;
using EnterpriseDT.Util;

using EnterpriseDT.Util.Debug;

namespace EnterpriseDT.Net.Ftp.Forms {

	/// <summary>
	/// Extends <see cref="FTPFileList"/> to provide an added graphical user 
	/// interface for displaying the files on the FTP server of this FTP Connection.
	/// </summary>
#pragma warning disable CS0618 
	[DefaultProperty("Connection"), ToolboxBitmap(typeof(FTPRemoteFileList))]
	[System.Obsolete("This component is no longer supported.")]
	public class FTPRemoteFileList : EnterpriseDT.Net.Ftp.Forms.FTPFileList {
		private System.ComponentModel.IContainer components = null;
		private Logger LOG = Logger.GetLogger("FTPRemoteFileList");

		private Label directoryLabel;
		private TextBox directoryTextBox;
		string oldDirectory = null;
	    string clientDirectory = null;
		string creationDirectory = null;

	    bool formLoaded = false;
	    string directoryAfterLoading = null;
	    FTPFile[] listAfterLoading = null;

	    FTPFile parentDirectory = 
	        new FTPFile("..", 0, true, DateTime.Now);
	    Color saveRemoteFilesBackColor = Color.Empty;
		/// <summary>
		/// Creates an FTPRemoteFileList.
		/// </summary>
		public FTPRemoteFileList() : base() {
			InitializeComponent();

			// note we cannot upload from the remote server, so remove this feature from the context menu
			this.itemMenu.MenuItems.Remove(this.uploadMenuItem);
		}
		/// <summary>
		/// Dispose the UI components.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
				if (this.Connection != null) {
					this.Connection = null;
				}
			}
			base.Dispose(disposing);
		}
		#region Designer

		private void InitializeComponent() {
		    System.Resources.ResourceManager resources = 
		        new System.Resources.ResourceManager(typeof(FTPRemoteFileList));
		    this.directoryLabel = new System.Windows.Forms.Label();
			this.directoryTextBox = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// fileListView
			// 
			this.fileListView.AllowDrop = true;
			this.fileListView.Name = "fileListView";
			this.fileListView.DragDrop += new System.Windows.Forms.DragEventHandler(this.fileListView_DragDrop);
			this.fileListView.DragEnter += new System.Windows.Forms.DragEventHandler(this.fileListView_DragEnter);
			// 
			// DirectoryPanel
			// 
			this.dirPanel.Controls.Add(this.DirectoryTextBox);
			this.dirPanel.Controls.Add(this.DirectoryLabel);
			this.dirPanel.Location = new System.Drawing.Point(0, 0);
			this.dirPanel.Name = "DirectoryPanel";
			// 
			// DirectoryLabel
			// 
			this.DirectoryLabel.Dock = System.Windows.Forms.DockStyle.Left;
			this.DirectoryLabel.Location = new System.Drawing.Point(0, 0);
			this.DirectoryLabel.Name = "DirectoryLabel";
			this.DirectoryLabel.Size = new System.Drawing.Size(96, 20);
			this.DirectoryLabel.TabIndex = 0;
			this.DirectoryLabel.Text = "Remote Directory:";
			this.DirectoryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.DirectoryLabel.TextChanged += new System.EventHandler(this.DirectoryLabel_TextChanged);
			// 
			// DirectoryTextBox
			// 
			this.DirectoryTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.DirectoryTextBox.Location = new System.Drawing.Point(88, 0);
			this.DirectoryTextBox.Name = "DirectoryTextBox";
			this.DirectoryTextBox.Size = new System.Drawing.Size(177, 20);
			this.DirectoryTextBox.TabIndex = 2;
			this.DirectoryTextBox.Text = "";
			this.DirectoryTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.DirectoryTextBox_KeyPress);
			this.DirectoryTextBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.DirectoryTextBox_KeyUp);
			// 
			// FTPRemoteFileList
			// 
			this.Name = "FTPRemoteFileList";
			this.Load += new System.EventHandler(this.FTPRemoteFileList_Load);
			this.ResumeLayout(false);

		}
		#endregion

		#region Properties

		/// <summary>
		/// Indicates whether or not uploading of files is permitted.
		/// </summary>
		[Category("Behavior")]
		[Description("Indicates whether or not uploading of files is permitted.")]
		[DefaultValue(true)]
		[RefreshProperties(System.ComponentModel.RefreshProperties.All)]
		public override bool AllowUpload { 
			get {
				return base.AllowUpload; 
			} 
			set {
				base.AllowUpload = value; 
				this.AllowDrop = value; 
			}
		}

		/// <summary>
		/// Controls whether files can be renamed, deleted or uploaded.
		/// </summary>
		[Category("Behavior")]
		[Description("Controls whether files can be renamed, deleted or uploaded.")]
		[DefaultValue(false)]
		[RefreshProperties(System.ComponentModel.RefreshProperties.All)]
		public bool ReadOnly {
			get {
				return !(AllowDelete || AllowRename || AllowUpload || AllowDrop);
			}
			set {
				AllowDelete = AllowRename = AllowUpload = AllowDrop = !value;
			}
		}

		/// <summary>
		/// Gets or sets the [ExFTPConnection] attached to this control.
		/// </summary>
		[Category("Behavior")]
		public override ExFTPConnection Connection {
			get {
				return base.Connection;
			}
			set {
				if (Connection == value) {
					return;
				}
				else if (!DesignMode) {
					if (Connection != null) {
						RemoveEventHandlers();
					}
					if (value != null) {
						AddEventHandlers(value);
					}
				}
				base.Connection = value;
			}
		}

		/// <summary>
		/// Gets or sets the current directory displayed for this control.
		/// </summary>
		/// <remarks>
		/// This is the same as calling the <see cref="ChangeDirectory(string)"/> method.
		/// </remarks>
		[Browsable(false)]
		public string CurrentDirectory {
			get {
				return clientDirectory;
			}
			set {
				ChangeDirectory(value);
			}
		}

		/// <summary>
		/// Gets the <see cref="Panel"/> showing information about the current directory.
		/// </summary>
		[Category("Components")]
		[Description("Panel in which directory information is displayed.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Panel DirectoryPanel {
			get {
				return dirPanel;
			}
		}

		/// <summary>
		/// Gets the <see cref="Label"/> used to hold the 'Directory:' text
		/// in the <see cref="DirectoryPanel"/>
		/// </summary>
		[Category("Components")]
		[Description("Label of directory panel.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Label DirectoryLabel {
			get {
				return directoryLabel;
			}
		}

		/// <summary>
		/// Gets the <see cref="TextBox"/> used to display the current directory.
		/// </summary>
		[Category("Components")]
		[Description("TextBox showing directory.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public TextBox DirectoryTextBox {
			get {
				return directoryTextBox;
			}
		}
		#endregion
		#region Events

		/// <summary>
		/// Occurs when a drag-and-drop operation is completed (overrides default DragDrop behavior.
		/// </summary>
		[Category("Drag Drop"), Description("Occurs when a drag-and-drop operation is completed (overrides default DragDrop behavior.")]
		public new event System.Windows.Forms.DragEventHandler DragDrop;

		/// <summary>
		/// Occurs when the current directory has been changed or when an attempt has failed.
		/// </summary>
		[Category("FTP"), Description("Occurs when the current directory has been changed or when an attempt has failed.")]
		public event EnterpriseDT.Net.Ftp.Forms.FTPDirectoryEventHandler DirectoryChanged;

		#endregion
		#region Change Directory
		/// <summary>
		/// Changes display of FTP Server directory to that specified.
		/// Validates that the directory exists and is accessible.
		/// </summary>
		/// <param name="newDirectory">
		/// The directory to change to.
		/// </param>
		public void ChangeDirectory(string newDirectory) {
	        LOG.Debug("ChangeDirectory('" + newDirectory + "')");

            if (newDirectory == clientDirectory) {
    	        return;
    	    }
            oldDirectory = clientDirectory;
			Connection.BeginChangeWorkingDirectory(newDirectory, 
                new AsyncCallback(OnDirectoryChanged), null);
		}

		/// <summary>
		/// Called when directory has changed.
		/// Update display as appropriate.
		/// </summary>
		/// <param name="res">Result of the directory change.</param>
		private void OnDirectoryChanged(IAsyncResult res) {
	        LOG.Debug("OnDirectoryChanged");
			// refresh on the gui
	        try {
	            Connection.EndChangeWorkingDirectory(res);
	            string serverDir = clientDirectory = Connection.ServerDirectory;
	            RunGUI((FTPControl.Runner)
	                delegate { DirectoryTextBox.Text = serverDir; });
				if (Connection.IsListingInCache(clientDirectory)) {
					this.Connection.BeginGetFileInfos (clientDirectory, 
		                new AsyncCallback(OnFinishedListing), null);
				} else {
					this.Connection.BeginGetFileInfos (
		                new AsyncCallback(OnFinishedListing), null);
				}
			} catch (Exception ex) {
	            LOG.Error(ex);
	            RunGUI((FTPControl.Runner) delegate {
	                if (DirectoryChanged != null) {
	                    DirectoryChanged(this, new FTPDirectoryEventArgs(
	                        clientDirectory, clientDirectory, DateTime.MinValue, ex));
	                }
	                EnableControl(true, true);
	            });
			}
		}

		private void OnFinishedListing(IAsyncResult a) {
	        try {
				Connection.EndGetFileInfos(a);
			} catch (Exception ex) {
	            LOG.Error(ex);
			}
		}
		#endregion
		#region File List Operations

		/// <summary>
		/// Capture when the menu is about to be shown.
		/// </summary>
		/// <param name="point">Position of mouse cursor</param>
		protected override void OnShowMenu(Point point) {
			if (AllowContextMenu && Connection != null && Connection.IsConnected) {
				itemMenu.Show(fileListView, point);
			}
		}

		/// <summary>
		/// If the item selected was a directory, change directory.
		/// If it was a file then start the download that user desires.
		/// </summary>
		/// <param name="selectedItem">File item to select</param>
		/// <param name="forceTransfer">True if should transfer file regardless of AllowDownload property</param>
		protected override void OnSelectItem(FTPFileListItem selectedItem, bool forceTransfer) {
			if (!Connection.IsConnected) {
				return;
			}
			FTPFile file  = selectedItem.FileInfo;
			string localPath = Path.Combine(Connection.LocalDirectory, file.Name);
		    if (file.Dir || file.Link) {
				if (forceTransfer && AllowDownload) {
					Connection.BeginDownloadMultiple(localPath, file.Name, 
		                "*", true, null, null);
				} else {
		            EnableControl(false, true);
		            ChangeDirectory(file.Name);
				}
			} else if (AllowDownload) {
				Connection.BeginDownloadFile(localPath, 
                    file.Identifier != null ? file.Identifier : file.Name,
					null, null);
			}
		}

		/// <summary>
		/// Should only be called when label editing is completed, to validate
		/// the new file name.
		/// </summary>
		/// <param name="selectedItem">Item that is changing</param>
		/// <param name="newName">New name of item</param>
		/// <returns>
		/// True if rename was successful.
		/// </returns>
		protected override bool OnNameChange(FTPFileListItem selectedItem, string newName) {
			if (Connection.IsConnected) {
				try {
	                string oldFile = selectedItem.FileInfo.Identifier != null 
	                    ? selectedItem.FileInfo.Identifier 
	                    : selectedItem.FileInfo.Name;
	                Connection.RenameFile(oldFile, newName);
					return true;
				} catch {
				}
			}
			return false;			
		}

		/// <summary>
		/// Gets the data to be dragged for a set of file items.
		/// </summary>
		/// <param name="items">File items selected</param>
		/// <returns>Text data listing the dragged files, or null if downloading is not permitted.</returns>
		protected override System.Windows.Forms.IDataObject GetDragData(FTPFileListItem[] items) {
			if (!AllowDownload) {
				return null;
			}
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			foreach (FTPFileListItem fileItem in items) {
				if (sb.Length > 0) {
					sb.Append(";");
				}
				sb.Append(fileItem.FileInfo.Dir ? "D " : "F ");
                sb.Append(fileItem.FileInfo.Name);
			    if (fileItem.FileInfo.Identifier != null) {
			        sb.Append(":").Append(fileItem.FileInfo.Identifier);
			    }
			}
			return new DataObject(DataFormats.Text, sb.ToString());
		}		
		
		/// <summary>
		/// Called to delete the specified file or directory on the server.
		/// </summary>
		/// <param name="fileItem">File item to delete</param>
		protected override void OnDeleteItem(FTPFileListItem fileItem) {
			FTPTask task;
		    string file = fileItem.FileInfo.Identifier != null 
		        ? fileItem.FileInfo.Identifier 
		        : fileItem.FileInfo.Name;
			if (!fileItem.FileInfo.Dir) {
				task = (FTPTask) Connection.BeginDeleteFile(file, 
				    new AsyncCallback(OnFileDeleted), fileItem);
			} else {
				task = (FTPTask) Connection.BeginDeleteDirectoryTree(file, 
				    new AsyncCallback(OnDirectoryDeleted), fileItem);
			}
			Connection.PrioritizeTask(task);
		}		
		
		/// <summary>
		/// Called when need to create a directory.
		/// </summary>
		/// <param name="name">The name of directory to create.</param>
		protected override void OnCreateDirectory(string name) {
			creationDirectory = name;
			Connection.BeginCreateDirectory(name, null, null);
		}		
		
		/// <summary>
		/// Called when file is deleted.
		/// Update UI as appropriate.
		/// </summary>
		/// <param name="result">Result of the deletion, holding the deleted file item.</param>
		protected void OnFileDeleted(IAsyncResult result) {
			try {		
				if (Connection.EndDeleteFile(result)) {
					RunGUI((FTPControl.Runner) delegate {
						fileListView.Items.Remove((FTPFileListItem) result.AsyncState);	
					});
				}
			} catch (Exception ex) {
				LOG.Error("Could not delete file", ex);
			}
		}

		/// <summary>
		/// Called when directory deleted.
		/// Update UI as appropriate.
		/// </summary>
		/// <param name="result">Result of the deletion, holding the deleted directory item.</param>
		protected void OnDirectoryDeleted(IAsyncResult result) {
			try {		
				Connection.EndDeleteDirectoryTree(result);
				RunGUI((FTPControl.Runner) delegate {
					fileListView.Items.Remove((FTPFileListItem) result.AsyncState);	
				});
				
			} catch (Exception ex) {
				LOG.Error("Could not delete directory", ex);
			}
		}

		#endregion
		#region Event Handlers

		/// <summary>
		/// Called when the server directory has changed (by anyone). 
		/// If no directory is displayed yet, the server directory is shown
		/// and its listing is requested.
		/// </summary>
		/// <param name="sender">FTP connection which directory changed</param>
		/// <param name="e">
	    /// Data object FTPDirectoryEventArgs containing a boolean value.
	    /// </param>
		private void TheConnection_DirectoryChanged(object sender, FTPDirectoryEventArgs e) {
			if (e.Succeeded && clientDirectory == null) {
	            RunGUI((FTPControl.Runner) delegate {
	                DirectoryTextBox.Text = clientDirectory =
	     	             Connection.ServerDirectory;
	                Connection.BeginGetFileInfos(null, null);
				});
			}
		}

		/// <summary>
		/// Called when the connection has completed the put of a file.
		/// Update UI as appropriate.
		/// </summary>
		/// <param name="sender">FTP Connection</param>
	    /// <param name="e">File transfer event args</param>
		private void TheConnection_FileUploaded(object sender, FTPFileTransferEventArgs e) {
			if (e.Succeeded && e.RemoteDirectory == clientDirectory) {
				RunGUI((FTPControl.Runner) delegate {
					RefreshFileList();
				});
			}
		}

		/// <summary>
		/// Capture directory created events and refresh the file list if it affects this directory.
		/// </summary>
		/// <param name="sender">The connection sender</param>
	    /// <param name="e">The new directory event args</param>
		private void TheConnection_DirectoryCreated(object sender, FTPDirectoryEventArgs e) {
			if (e.Succeeded && Util.PathUtil.GetFolderPath(e.NewDirectoryPath) == clientDirectory) {
				RunGUI((FTPControl.Runner) delegate { 
					RefreshFileList();
				});
			}
		}

		/// <summary>
		/// Capture directory deleted events and refresh the file list if it affects this directory.
	    /// </summary>
	    /// <param name="sender">The connection sender</param>
	    /// <param name="e">The new directory event args</param>
		private void TheConnection_DirectoryDeleted(object sender, FTPDirectoryEventArgs e) {
			if (e.Succeeded && Util.PathUtil.GetFolderPath(e.NewDirectoryPath) == clientDirectory) {
				RunGUI((FTPControl.Runner) delegate {
					RefreshFileList();
				});
			}
		}

		/// <summary>
		/// Called when connection is closed.
		/// Clean up as appropriate.
		/// </summary>
		/// <param name="sender">The connection sender</param>
		/// <param name="e">Which connection just closed</param>
		private void TheConnection_Closed(object sender, FTPConnectionEventArgs e) {
			RunGUI((FTPControl.Runner) delegate {
				this.fileListView.Items.Clear();
				this.fileListView.BackColor = System.Drawing.SystemColors.ControlLight;
				DirectoryTextBox.Text = "";
				clientDirectory = null;
				EnableControl(false, false);
			});
		}

		/// <summary>
	    /// Called when a file has been renamed on the server so we can refresh.
	    /// </summary>
		/// <param name="sender">The connection sender</param>
		/// <param name="e">The rename event args</param>
		private void TheConnection_RenamedFile(object sender, FTPFileRenameEventArgs e) {
			if (e.Succeeded && e.OldDirectory == clientDirectory || e.NewDirectory == clientDirectory) {
				RunGUI((FTPControl.Runner) delegate {
					RefreshFileList();
				});
			}
		}

		/// <summary>
		/// Called when directory is being listed by the FTPConnection.
		/// The directory listing list is currently being built.
		/// Disables the control and shows a wait cursor.
		/// </summary>
		/// <param name="sender">The connection sender</param>
	    /// <param name="e">Which connection is carrying out this operation and directory being listed.</param>
	    private void TheConnection_ListingDirectory(object sender, FTPDirectoryListEventArgs e) {
			if (e.DirectoryPath == clientDirectory) {
				RunGUI((FTPControl.Runner) delegate {
	                EnableControl(false, true);
				});
			}
		}

		/// <summary>
		/// Called when directory has been listed by the FTPConnection 
		/// and file infos are available.
		/// 
		/// Update the display to match.
		/// </summary>
		/// <param name="sender">The connection sender</param>
		/// <param name="e">Notification of directory that was listed</param>
		private void TheConnection_DirectoryListed(object sender, FTPDirectoryListEventArgs e) {
			if (e.DirectoryPath == clientDirectory) {
				RunGUI((FTPControl.Runner) delegate {
				    if (e.Succeeded) {
						FillFileList(e.DirectoryPath, e.FileInfos);
						if (DirectoryChanged != null) {
							DirectoryChanged(this, new FTPDirectoryEventArgs(
							    oldDirectory, clientDirectory, DateTime.MinValue, null));
						}
					} else {
						DirectoryTextBox.Text = clientDirectory = oldDirectory;
						if (DirectoryChanged != null) {
							DirectoryChanged(this, new FTPDirectoryEventArgs(
							    clientDirectory, clientDirectory, DateTime.MinValue, e.Exception));
						}
					}
				    EnableControl(true, true);
				});
			}
		}

		/// <summary>
		/// Populates file list with the items in an FTPFile array.
		/// </summary>
		/// <param name="currentPath">Current directory</param>
		/// <param name="filesOnly">Array of FTPFile objects</param>
		private void FillFileList(string currentPath, FTPFile[] filesOnly) {	
			if (!formLoaded) {
				// form is not yet loaded 
				// store it so we will add after form loaded
				directoryAfterLoading = currentPath;
				listAfterLoading = filesOnly;
				return;
			}
			
		    ListViewItem itemToSelect = null;
		    IComparer previousComparer = this.ListViewItemSorter;

			try {
				this.fileListView.SuspendLayout();

		        this.fileListView.Items.Clear();
				if (ShowDirectories && showParentDir && 
				    !("/".Equals(currentPath))) {
					this.fileListView.Items.Add(CreateListViewItem(parentDirectory));
				}
			    LOG.Debug("Adding {0} items to list", filesOnly.Length);
			    ListViewItemSorter = null;
				if (filesOnly != null) {
					foreach (FTPFile file in filesOnly) {
						if (file.Name != "." && file.Name != ".." &&
						    ShowDirectories && file.Dir && ShowFile(file) ||
						    !file.Dir && ShowFile(file)) {
							ListViewItem item = CreateListViewItem(file);
							this.fileListView.Items.Add(item);
						    if (fileListView.Items.Count % 1000 == 0) {
						        LOG.Debug("Added {0} items to list so far",
						            fileListView.Items.Count);
						    }
							if (creationDirectory == file.Name) {
							    itemToSelect = item;
							    creationDirectory = null;
							}
						}
					}
				}
			    LOG.Debug("Finished adding {0} items to list", filesOnly.Length);
			} catch (Exception ex) {
                // refresh to mask errors - such as deletion of dir
                ChangeDirectory(oldDirectory);
			    LOG.Error("Error while filling FTPRemoteFileList", ex);
			} finally {
				this.fileListView.ResumeLayout();
			    fileListView.BackColor = saveRemoteFilesBackColor;

	            if (itemToSelect != null) {
	                itemToSelect.BeginEdit();
	            }

			    ListViewItemSorter = previousComparer;
			    LOG.Debug("Sorting list");
			    this.fileListView.Sort();
			}
		}
		#endregion

		/// <summary>
		/// Finished loading.
		/// Must fetch list of files and directories to populate view.
		/// </summary>
		/// <param name="sender">Not used</param>
		/// <param name="e">Not used</param>
		private void FTPRemoteFileList_Load(object sender, EventArgs e) {
		    if (!DesignMode) {
				formLoaded = true;
				saveRemoteFilesBackColor = this.fileListView.BackColor;
				this.fileListView.BackColor = System.Drawing.SystemColors.ControlLight;

				// maintain a disabled control if connection not connected
				// that is the statement below
				EnableControl(false, false);

				if (directoryAfterLoading != null && listAfterLoading != null) {
		            DirectoryTextBox.Text = clientDirectory = directoryAfterLoading;
					FillFileList(directoryAfterLoading, listAfterLoading);	
					EnableControl(true, true);
					directoryAfterLoading = null;
					listAfterLoading = null;	
				} else {
					if (Connection != null && Connection.IsConnected && clientDirectory == null) {
		                DirectoryTextBox.Text = clientDirectory = Connection.ServerDirectory;
						Connection.BeginGetFileInfos(null, null);
					}
				}
			}
	        AutoResizeLabel(this.DirectoryLabel);
		}
		
		/// <summary>
		/// Capture this event if the AllowUpload has 
		/// been set to true and a FileDrop object has 
		/// been detected on the control - we will assume the user
		/// wants to enqueue a file upload.
		/// 
		/// However if you register a DragDrop event handler on the FTPRemoteFileList itself
		/// ... then this code will not be executed.
		/// </summary>
		/// <param name="sender">Captures the destination ListView object</param>
		/// <param name="e">Drag Event Arguments for the action which occurred</param>
		private void fileListView_DragDrop(object sender, DragEventArgs e) {
			if (Connection == null) {
				LOG.Warn("Files dropped, but connection not set.");
				return;
			}

			// If the user has decided to upload by drag and drop...
			if (AllowUpload && e.Data.GetDataPresent(DataFormats.FileDrop)) {
				if (this.DragDrop != null) {
					this.DragDrop(sender, e);
				} else {
					// Handle FileDrop data.
					foreach (string file in (string[]) e.Data.GetData(DataFormats.FileDrop)) {
						if (File.Exists(file)) {
							Connection.BeginUploadFile(file, Path.GetFileName(file), null, null);
						} else if (Directory.Exists(file)) {
							Connection.BeginUploadMultiple(file, Path.GetFileName(file), "*", true, null, null);
						}
					}
				}
			}
		}

		/// <summary>
		/// Call back to capture if this control can accept the data being dragged.
		/// Dropping is only accepted for file-drop data.
		/// </summary>
		/// <param name="sender">Not used</param>
		/// <param name="e">Drag Event Arguments for the action which occurred</param>
		private void fileListView_DragEnter(object sender, DragEventArgs e) {
			if (e.Data.GetDataPresent(DataFormats.FileDrop)) {
				e.Effect = DragDropEffects.Copy;
			} else {
				e.Effect = DragDropEffects.None;
			}
		}

		/// <summary>
		/// Capture to detect when the user wishes to change to the directory
		/// entered in the current directory text box.
		/// Captured on a key press event on the current directory.
		/// </summary>
		/// <param name="sender">The text box</param>
		/// <param name="e">Captures key pressed</param>
		private void DirectoryTextBox_KeyPress(object sender, KeyPressEventArgs e) {
			if (e.KeyChar == '\r') {
				e.Handled = true;
				ChangeDirectory(this.DirectoryTextBox.Text);
			}
		}
		
		/// <summary>
		/// Captures shortcuts
		/// </summary>
		/// <param name="sender">The TextBox control</param>
		/// <param name="e">The event args</param> 
		private void DirectoryTextBox_KeyUp(object sender, KeyEventArgs e) {
			e.Handled = ProcessShortcuts(DirectoryTextBox, e);
		}
		
		/// <summary>
		/// Listen to changes in size of the label - and change the textbox to match.
		/// </summary>
		/// <param name="sender">Not used.</param>
		/// <param name="e">Not used.</param>
		private void DirectoryLabel_TextChanged(object sender, EventArgs e) {
		    AutoResizeLabel(this.DirectoryLabel);
		}		
		/// <summary>
		/// Adds event-handlers.
		/// </summary>
		/// <param name="conn">
		/// Connection to add the event handlers to.
		/// </param>
		private void AddEventHandlers(ExFTPConnection conn) {
			if (LOG.IsDebugEnabled) LOG.Debug("Adding event-handlers to " + (ParentForm != null ? ParentForm.Name : "?") + "." + Name + " for connection " + conn.GetHashCode());
			conn.ServerDirectoryChanged += new FTPDirectoryEventHandler(this.TheConnection_DirectoryChanged);
			conn.CreatedDirectory += new FTPDirectoryEventHandler(this.TheConnection_DirectoryCreated);
			conn.DeletedDirectory += new FTPDirectoryEventHandler(this.TheConnection_DirectoryDeleted);
			conn.Closed += new FTPConnectionEventHandler(this.TheConnection_Closed);
	
			conn.DirectoryListing += new FTPDirectoryListEventHandler(this.TheConnection_ListingDirectory);
			conn.DirectoryListed += new FTPDirectoryListEventHandler(this.TheConnection_DirectoryListed);
			conn.Uploaded += new FTPFileTransferEventHandler(this.TheConnection_FileUploaded);
	        conn.RenamedFile += new FTPFileRenameEventHandler(this.TheConnection_RenamedFile);
		}
		/// <summary>
		/// Removes event handlers
		/// </summary>
		private void RemoveEventHandlers() {
			if (LOG.IsDebugEnabled) LOG.Debug("Removing event-handlers from " + (ParentForm != null ? ParentForm.Name : "?") + "." + Name + " for connection " + Connection.GetHashCode());
			Connection.ServerDirectoryChanged -= new FTPDirectoryEventHandler(this.TheConnection_DirectoryChanged);
			Connection.CreatedDirectory -= new FTPDirectoryEventHandler(this.TheConnection_DirectoryCreated);
			Connection.DeletedDirectory -= new FTPDirectoryEventHandler(this.TheConnection_DirectoryDeleted);
			Connection.Closed -= new FTPConnectionEventHandler(this.TheConnection_Closed);
            Connection.DirectoryListing -= new FTPDirectoryListEventHandler(this.TheConnection_ListingDirectory);
			Connection.DirectoryListed -= new FTPDirectoryListEventHandler(this.TheConnection_DirectoryListed);
			Connection.Uploaded -= new FTPFileTransferEventHandler(this.TheConnection_FileUploaded);
	        Connection.RenamedFile -= new FTPFileRenameEventHandler(this.TheConnection_RenamedFile);
		}

		/// <summary>
		/// Called to refresh the filelist on the current directory.
		/// </summary>
		public override void RefreshFileList() {
	        LOG.Debug("RefreshFileList()");
			if(Connection.IsConnected) {
		        try {
		            Connection.BeginGetFileInfos(null, null);
		        } catch (Exception e) {
		            LOG.Error("Error while initiating refresh of FTPRemoteFileList", e);
		        }
			}				
		}

	    private void EnableControl(bool enable, bool modifyCursor) {
	        if (modifyCursor) {
                this.Cursor = enable ? Cursors.Default : Cursors.WaitCursor;       
	        }
	        this.Enabled = enable;
	    }
	}
}
