using System;
using System.ComponentModel;
using System.IO;
using System.Resources;
using System.Windows.Forms;
using System.Drawing;

using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp;

namespace EnterpriseDT.Net.Ftp.Forms

{
	/// <summary>
	/// Control that displays the contents of a local directory. The control
	/// permits basic file and directory management operations.
	/// </summary>
	[ToolboxBitmap(typeof(FTPLocalFileList))]
	[Obsolete("This component is no longer supported.")]
	[DefaultProperty("Connection")]
	public class FTPLocalFileList:FTPFileList
	{
		private static Logger log = Logger.GetLogger("FTPLocalFileList");
		private static Color ERROR_COLOR = Color.Red;
		private System.Windows.Forms.Label dirLabel;
		private System.Windows.Forms.Button dirButton;
		private System.Windows.Forms.TextBox dirTextBox;
		private System.Windows.Forms.FolderBrowserDialog	folderDlg;
		private FTPDirectoryEventHandler directoryChanged;
		private string dir;
		private Color oldBackColor = Color.Empty;
		private DirectoryInfo createDir;
		private System.IO.FileSystemWatcher watcher;
		private System.Windows.Forms.DragEventHandler dragDrop;
		private  IContainer components;

		/// <summary>
		/// Create a file list
		/// </summary>
		
		public FTPLocalFileList() : base()
		{
			
			//This call is required by the Win Form Designer.
			InitializeComponent();
			
			// The download entry from the base item menu is removed; this list offers upload
			// instead, and OnShowMenu enables or disables it.
			itemMenu.MenuItems.Remove(downloadMenuItem);
		}
			
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Destroy child components on object destruction
			if( disposing )
			{
				// Setting Connection to null goes through the overriding setter, which unhooks the
				// Connected and LocalDirectoryChanged handlers outside design mode.
				if(components != null) components.Dispose();
				if (Connection != null)
					Connection = null;
				// Raising is switched off before disposal so the watcher stops posting events to
				// this control through its SynchronizingObject.
				watcher.EnableRaisingEvents = false;
				watcher.Dispose();
			}
			base.Dispose(disposing);
		}
			
		#region Component Designer generated code
		/// <summary> 
		/// This method is required for Windows Forms designer support.
		/// Do not change the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FTPLocalFileList));
			this.dirLabel = new System.Windows.Forms.Label();
			this.dirButton = new System.Windows.Forms.Button();
			this.dirTextBox = new System.Windows.Forms.TextBox();
			this.folderDlg = new FolderBrowserDialog();
			this.watcher = new FileSystemWatcher();
			this.dirPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.watcher)).BeginInit();
			this.SuspendLayout();
			// 
			// fileListView
			// 
			this.fileListView.Location = new System.Drawing.Point(0, 20);
			this.fileListView.Name = "fileListView";
			this.fileListView.Size = new System.Drawing.Size(321, 80);
			this.fileListView.DragDrop += new System.Windows.Forms.DragEventHandler(this.FileListView_DragDrop);
			this.fileListView.DragEnter += new System.Windows.Forms.DragEventHandler(this.FileList_DragEnter);
			
			// DirectoryPanel
			this.dirPanel.Controls.Add(this.DirectoryTextBox);
			this.dirPanel.Controls.Add(this.DirectoryButton);
			this.dirPanel.Controls.Add(this.DirectoryLabel);
			this.dirPanel.Location = new System.Drawing.Point(0, 0);
			this.dirPanel.Name = "DirectoryPanel";
			// 
			// DirectoryLabel
			// 
			this.DirectoryLabel.Dock = System.Windows.Forms.DockStyle.Left;
			this.DirectoryLabel.Location = new System.Drawing.Point(0, 0);
			this.DirectoryLabel.Name = "DirectoryLabel";
			this.DirectoryLabel.Size = new System.Drawing.Size(88, 20);
			this.DirectoryLabel.TabIndex = 0;
			this.DirectoryLabel.Text = "Local Directory:";
			this.DirectoryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.DirectoryLabel.TextChanged +=
				new System.EventHandler(this.LabelTextChanged);
			// 
			// DirectoryButton
			// 
			this.DirectoryButton.Dock = System.Windows.Forms.DockStyle.Right;
			this.DirectoryButton.Location = new System.Drawing.Point(265, 0);
			this.DirectoryButton.Name = "DirectoryButton";
			this.DirectoryButton.Size = new System.Drawing.Size(56, 20);
			this.DirectoryButton.TabIndex = 1;
			this.DirectoryButton.Text = "Browse";
			this.DirectoryButton.Click += new System.EventHandler(this.BrowseClicked);
			// 
			// DirectoryTextBox
			// 
			this.DirectoryTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.DirectoryTextBox.Location = new System.Drawing.Point(88, 0);
			this.DirectoryTextBox.Name = "DirectoryTextBox";
			this.DirectoryTextBox.Size = new System.Drawing.Size(177, 20);
			this.DirectoryTextBox.TabIndex = 2;
			this.DirectoryTextBox.Text = "";
			this.DirectoryTextBox.KeyPress +=
				new System.Windows.Forms.KeyPressEventHandler(this.DirectoryKeyPress);
			this.DirectoryTextBox.KeyUp +=
				new System.Windows.Forms.KeyEventHandler(this.DirectoryKeyUp);
			// 
			// FileChangeWatcher
			// 
			this.watcher.NotifyFilter =
				 NotifyFilters.FileName
				| NotifyFilters.DirectoryName
				| NotifyFilters.Size
				| NotifyFilters.LastWrite;
			this.watcher.SynchronizingObject = this;
			this.watcher.Renamed +=
				new RenamedEventHandler(this.FileRenamed);
			this.watcher.Deleted +=
				new FileSystemEventHandler(this.FileDeleted);
			this.watcher.Created +=
				new FileSystemEventHandler(this.FileCreated);
			this.watcher.Changed +=
				new FileSystemEventHandler(this.FileChanged);
			// 
			// FTPLocalFileList
			// 
			this.Name = "FTPLocalFileList";
			this.ParentChanged +=
				new System.EventHandler(this.FormChanged);
			this.Load += new System.EventHandler(this.Control_Load);
			this.dirPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.watcher)).EndInit();
			this.ResumeLayout(false);
	}
	#endregion
		
		
		/// <summary>
		/// Sets background colour of control and sub-controls
		/// </summary>
		
		public override Color BackColor
		{
			set
			{
				// The button's colour is saved and restored so the new panel colour does not carry
				// over to it.
				Color btncol = DirectoryButton.BackColor;
				DirectoryPanel.BackColor = value;
				DirectoryLabel.BackColor = value;
				base.BackColor = value;
				DirectoryButton.BackColor = btncol;
			}
			
			get
			{
				return base.BackColor;
			}
		}
		
		
		/// <summary>
		/// Gets or sets whether or not downloading is permitted in the control.
		/// </summary>
		/// <value>  True if the control permits downloading, false if it does not.
		/// </value>
		[Description("Indicates whether or not downloading of files is permitted.")]
		[DefaultValue(true)]
		[RefreshProperties(RefreshProperties.All)]
		[Category("Behavior")]
		public override bool AllowDownload
		{
			set
			{
				base.AllowDownload = value;
				// Drops onto this list start downloads, so accepting drops follows AllowDownload.
				AllowDrop = value;
			}
			
			get
			{
				return base.AllowDownload;
			}
		}
		
		/// <summary>
		/// Gets or sets whether or not the file list is in read-only mode.
		/// <para>
		/// If this is set to true, the control will be unable to rename or delete
		/// files, but will still be permitted to download them.</para>
		/// <para>
		/// Setting this to false implies than rename and delete are
		/// permitted.</para></summary>
		/// <value>  True if the control's file list is read-only, false if not.
		/// </value>
		[Category("Behavior")]
		[Description("Controls whether files can be renamed, deleted or downloaded.")]
		[DefaultValue(false)]
		[RefreshProperties(RefreshProperties.All)]
		public bool ReadOnly
		{
			set
			{
				AllowRename = AllowDelete = AllowDownload = AllowDrop = !value;
			}
			
			get
			{
				// Reads true only when all four flags are off; any one flag left on makes it read
				// false.
				return !AllowDelete && !AllowRename && !AllowDownload && !AllowDrop;
			}
		}


		/// <summary>
		/// Returns local directory of associated connection or default value (that
		/// of this process) if connection is not set.
		/// </summary>
		/// <returns>  The connections local directory.
		/// </returns>
		private string LocalDirectory 
		{ 
			get
			{
				// With a connection the directory lives on the connection; the local field is used
				// only when there is none.
				if (Connection != null)
					return Connection.LocalDirectory;
				if (dir == null)
					dir = Directory.GetCurrentDirectory();
				return dir;
					
			}
			// "\\" is also accepted here and stands for the list of drives rather than a real
			// folder.
			set
			{
				if (Connection != null)
					Connection.LocalDirectory = value;
				else
				{
					string old = dir;
					dir = value;
					// Without a connection no LocalDirectoryChanged event arrives, so the handler
					// is called directly to update the text box, list and DirectoryChanged
					// subscribers.
					this.C_LocalDirectoryChanged(
						this, new FTPDirectoryEventArgs(old, dir, DateTime.MinValue, null));
				}
			}
		}

		/// <summary>
		/// Gets or sets the FTP connection associated with this control.
		/// </summary>
		/// <value> The connection.
		/// </value>
		[Category("Behavior")]
		public override ExFTPConnection Connection
		{
			set
			{
				// Returning early keeps the same connection from getting its handlers added twice.
				if (Connection == value)
					return;

				if (!DesignMode)
				{
					// Old handlers are removed before base.Connection changes, because
					// RemoveConnectionEventHandler reads the current Connection.
					if (Connection != null)
						RemoveConnectionEventHandler();
					if (value != null)
						AddConnectionEventHandler(value);
					
				}
				
				base.Connection = value;
			}
		
			
			get
			{
				return base.Connection;
			}
		}
		
		/// <summary>
		/// Gets or sets the local working directory
		/// </summary>
		/// <value>  Local working directory
		/// </value>
		/// <summary>  <i>Deprecated: </i> use FTPConnection.LocalDirectory instead
		///
		/// </summary>
		[Obsolete("Use FTPConnection.LocalDirectory")]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string LocalWorkingDirectory
		{
			set
			{
				LocalDirectory = value;
			}
				
			get
			{
				return LocalDirectory;
			}
		}

		/// <summary>
		/// Gets the directory information panel.
		/// </summary>
		/// <value>  The directory panel.
		/// </value>
		[Category("Components")]
		[Description("Panel in which directory information is displayed.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Panel DirectoryPanel
		{
			get
			{
				return dirPanel;
			}
		}
		/// <summary>
		/// Gets a reference to the directory panel label.
		/// </summary>
		/// <value>  The panels label.
		/// </value>
		[Category("Components")]
		[Description("Label of directory panel.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Label DirectoryLabel
		{
			
			get
			{
				return this.dirLabel;
			}
		}

		/// <summary>
		/// Gets a reference to the directory text box.
		/// </summary>
		/// <value>  The directory text box.
		/// </value>
		[Category("Components")]
		[Description("TextBox showing directory.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public TextBox DirectoryTextBox
		{
			get
			{
				return dirTextBox;
			}
		}

		/// <summary>
		/// Gets a reference to the directory browse button.
		/// </summary>
		/// <value>  The directory browse button.
		/// </value>
		[Category("Components")]
		[Description("Directory browse button.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Button DirectoryButton
		{
			get
			{
				return dirButton;
			}
		}

		/// <summary>
		/// Adds a <see cref="FTPDirectoryEventHandler"/> to those that will be 
		/// invoked if the working directory has been changed.
		/// </summary>
		/// <value> FTPDirectoryEventHandler to be invoked.
		/// </value>
		[Obsolete("Use FTPConnection.LocalDirectoryChanged.")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public virtual event FTPDirectoryEventHandler DirectoryChanged
		{
			add
			{
				directoryChanged += value;
			}
			remove
			{
				directoryChanged -= value;
			}
		}
		
		/// <summary>
		/// Occurs when a drag-drop operation is completed in the file list.
		/// Set DoDefault flag to <code>false</code> to abort default behaviour.
		/// </summary>
		[Category("Drag Drop")]
		[Description("Occurs when a drag-and-drop operation is completed (overrides default DragDrop behavior.")]
		public event System.Windows.Forms.DragEventHandler DragDrop
		{
			add
			{
				dragDrop += value;
			}
			remove
			{
				dragDrop -= value;
			}
		}

		/// <summary>
		/// Updates directory labels when control is resized.
		/// </summary>
		private void FormChanged(object sender, EventArgs e)
		{
			try
			{
				AutoResizeLabel(DirectoryLabel);
				if (this.ParentForm != null)
					DirectoryPanel.BackColor = ParentForm.BackColor;
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Sets up connection if necessary.
		/// </summary>
		private void Control_Load(object sender, EventArgs e)
		{
			if (DesignMode)
				return;
			
			try
			{
				// Only the kept-directory path refreshes here; a replaced directory is shown
				// through the LocalDirectoryChanged handler hooked to the connection.
				if (Connection != null && (Connection.LocalDirectory == null || !Directory.Exists(Connection.LocalDirectory)))
					Connection.LocalDirectory = Directory.GetCurrentDirectory();
				else
					RefreshFileList();
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Refreshes local directory if changed externally
		/// </summary>
		private void C_Connected(object sender, FTPConnectionEventArgs e)
		{
			try
			{
				RefreshFileList();
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Refreshes local directory if changed externally
		/// </summary>
		private void C_LocalDirectoryChanged(object o, FTPDirectoryEventArgs e)
		{
			try
			{
				DirectoryTextBox.Text = e.NewDirectory;
				RefreshFileList();
				if (directoryChanged != null)
					directoryChanged(this, e);
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Permits drag-drop operation of text objects.
		/// </summary>
		private void FileList_DragEnter(object sender, DragEventArgs e)
		{
			// Only text payloads are accepted, the format FileListView_DragDrop parses.
			if (e.Data.GetDataPresent(DataFormats.Text))
				e.Effect = DragDropEffects.Copy;
			else
				e.Effect = DragDropEffects.None;
			
		}
		
		/// <summary>
		/// Handles drop operation on file list view by downloading files
		/// </summary>
		private void FileListView_DragDrop(object sender, DragEventArgs e)
		{
			if (Connection == null)
			{
				log.Warn("Files dropped, but connection not set.");
				return;
			}
			
			try
			{
				if (!AllowDownload)
					return;
				
				if (!e.Data.GetDataPresent(DataFormats.Text))
					return;
					
				// A subscribed DragDrop handler replaces the default download entirely.
				if (dragDrop != null)
				{
					dragDrop(sender, e);
					return;
				}
				
				IDataObject obj = e.Data;
				obj.GetData(typeof(string));
				string z = (string) obj.GetData(typeof(string));
				
				if (z != null && z.Length > 0)
				{
					// Dropped text is a ';'-separated list whose entries carry a two-character
					// prefix. "F " marks a file and any other prefix a directory, so "F a.txt;D
					// logs" downloads file a.txt and directory logs. Entries under 3 characters
					// have no name and are skipped.
					foreach (string str in z.Split(new char[]{';'}))
					{
						if (str.Length < 3)
							continue;
						
						bool isFile = str.StartsWith("F ");
						string name = str.Substring(2);
						
						// The remote name is used unchanged as the local name inside
						// LocalDirectory.
						string lname = System.IO.Path.Combine(LocalDirectory, name);
						if (isFile)
							// download file
							Connection.BeginDownloadFile(lname, name, null, null);
						else
							// download directory
							Connection.BeginDownloadMultiple(lname, name, "*", true, null, null);
					}
				}
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Opens folder dialogue.
		/// </summary>
		private void BrowseClicked(object sender, EventArgs e)
		{
			try
			{
				folderDlg.SelectedPath = LocalDirectory;
				if (folderDlg.ShowDialog(this.ParentForm) == DialogResult.OK)
				{
					try
					{
						LocalDirectory = folderDlg.SelectedPath;
					}
					catch (Exception ex)
					{
						log.Error(ex);
					}
				}
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// When return clicked on directory text box, attempts to open specified
		/// directory.
		/// </summary>
		private void DirectoryKeyPress(object sender, KeyPressEventArgs e)
		{
			try
			{
				if (e.KeyChar == '\r')
				{
					// Marking the key handled keeps the Enter from being processed further by the
					// text box.
					e.Handled = true;
					// A bare drive such as "C:" means the current directory on that drive;
					// appending the backslash makes it the drive root.
					if (DirectoryTextBox.Text.Length == 2 && DirectoryTextBox.Text[1] == ':')
						DirectoryTextBox.Text += "\\";
					if (System.IO.Path.IsPathRooted(DirectoryTextBox.Text) 
					    && System.IO.Directory.Exists(DirectoryTextBox.Text))
						LocalDirectory = DirectoryTextBox.Text;
					else
					{
						// Save old text box colour
						oldBackColor = DirectoryTextBox.BackColor;
						// Red marks a path that is not rooted or does not exist; the next
						// keystroke restores the saved colour.
						DirectoryTextBox.BackColor = ERROR_COLOR;
					}
				}
				else
				{
					if (DirectoryTextBox.BackColor == ERROR_COLOR)
						DirectoryTextBox.BackColor = oldBackColor;
				}
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
			
		}

		
			
		/// <summary>
		/// Process shortcut keys
		/// </summary>
		private void DirectoryKeyUp(object sender, KeyEventArgs e)
		{
			e.Handled = this.ProcessShortcuts(DirectoryTextBox, e);
		}
		
		/// <summary>
		/// Invokes layout method to position the label
		/// </summary>
		private void LabelTextChanged(object sender, EventArgs e)
		{
			try
			{
				AutoResizeLabel(DirectoryLabel);
			}
			catch (Exception ex)
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Updates last modified time
		/// </summary>
		private void FileChanged(object o, FileSystemEventArgs a)
		{
			try
			{
				// The watcher is not set to include subdirectories, so the event name is the item
				// name within the listed folder.
				FTPFileListItem item = FindFileListItem(a.Name);
				if (item != null)
				{
					if (File.Exists(a.FullPath))
					{
						FileInfo fi = new FileInfo(a.FullPath);
						item.Size = fi.Length;
						item.ModifiedTime = fi.LastWriteTime;
					}
					else if (Directory.Exists(a.FullPath))
					{
						// Directories carry no size, so only their time is updated.
						DirectoryInfo fi = new DirectoryInfo(a.FullPath);
						item.ModifiedTime = fi.LastWriteTime;
					}
				}
			}
			catch (Exception ex) 
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Adds newly created file to list
		/// </summary>
		private void FileCreated(object o, FileSystemEventArgs a)
		{
			try 
			{
				if (File.Exists(a.FullPath))
				{
					FileInfo fi = new FileInfo(a.FullPath);
					fileListView.Items.Add(CreateListViewItem(fi.Name, false, fi.Length, fi.LastWriteTime));
				}
				else if (Directory.Exists(a.FullPath))
				{
					DirectoryInfo fi = new DirectoryInfo(a.FullPath);
					ListViewItem item = fileListView.Items.Add(CreateListViewItem(fi.Name, true, 0, fi.LastWriteTime));
					// A directory made through OnCreateDirectory is selected and put into label
					// edit so the user can name it at once.
					if (createDir != null && fi.FullName == createDir.FullName)
					{
						fileListView.SelectedItems.Clear();
						item.Selected = true;
						// Pending messages are processed so the selection takes effect before the
						// edit starts.
						Application.DoEvents();
						item.BeginEdit();
						// Cleared so that a later folder created elsewhere with the same path does
						// not trigger editing.
						createDir = null;
					}
				}
			} 
			catch (Exception ex) 
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Remove file from list
		/// </summary>
		private void FileDeleted(object o, FileSystemEventArgs a)
		{
			try 
			{
				FTPFileListItem item = FindFileListItem(a.Name);
				if (item != null)
					fileListView.Items.Remove(item);
			} 
			catch (Exception ex) 
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Updates name if renamed
		/// </summary>
		private void FileRenamed(object o, RenamedEventArgs a)
		{
			try 
			{
				// The item is looked up by its old name; only its name changes, the rest of its
				// data stays.
				FTPFileListItem item = FindFileListItem(a.OldName);
				if (item != null)
					item.FileName = a.Name;
			} 
			catch (Exception ex) 
			{
				log.Error(ex);
			}
		}
		
		/// <summary>
		/// Called when new name provided for current file
		/// </summary>
		protected override bool OnNameChange(FTPFileListItem selectedItem, string newName)
		{
			try
			{
				// The rename happens only on disk; the list item changes when the watcher reports
				// it.
				string oldN = System.IO.Path.Combine(LocalDirectory, selectedItem.FileInfo.Name);
				string newN = System.IO.Path.Combine(LocalDirectory, newName);
				if (!selectedItem.FileInfo.Dir)
					System.IO.File.Move(oldN, newN);
				else
					System.IO.Directory.Move(oldN, newN);
				// File watcher will propagate changes
				return true;

			}
			catch (Exception ex)
			{
				log.Error(ex);
				return false;
			}
		}
		
		/// <summary>
		/// Called to show popup menu for file list
		/// </summary>
		protected override void OnShowMenu(Point point)
		{
			if (AllowContextMenu)
			{
				// Upload needs a live connection, not just an assigned one.
				uploadMenuItem.Enabled = Connection != null && Connection.IsConnected;
				itemMenu.Show(fileListView, point);
			}
		}

		/// <summary>
		/// Updates file list to reflect that of current directory
		/// </summary>
		public override void RefreshFileList()
		{
			if (DesignMode)
				return;
			
			DirectoryTextBox.Text = LocalDirectory;
			
			DirectoryInfo dir;
			// "\\" is the pseudo-directory for the drive list; no DirectoryInfo is built for it.
			if (LocalDirectory != "\\")
				dir = new DirectoryInfo(LocalDirectory);
			else
				dir = null;
			fileListView.Items.Clear();
			
			if (dir != null)
			{
				if (dir.Exists)
				{
					// The saved sorter is put back in the finally block, followed by a single Sort
					// pass.
					System.Collections.IComparer old = ListViewItemSorter;
					try
					{
					
					// Prevent sorting while this method executes
					ListViewItemSorter = null;
					
					if(ShowDirectories) 
					{
						// list directories
						DirectoryInfo parent = dir.Parent;
						// ".." is listed even at a drive root, where there is no parent and the
						// time falls back to DateTime.MinValue.
						DateTime m = parent != null ? parent.LastWriteTime : DateTime.MinValue;
						fileListView.Items.Add(CreateListViewItem("..", true, 0, m));
						DirectoryInfo[] dirs = dir.GetDirectories();
						for(int i = 0; i < dirs.Length; i++) 
						{
							fileListView.Items.Add(CreateListViewItem(dirs[i].Name, true, 0, dirs[i].LastWriteTime));
						}
					}
					
					// list files
					FileInfo[] files = dir.GetFiles();
					for(int i = 0; i < files.Length; i++) 
					{
						// Files pass through ShowFile; directories are never filtered.
						if (ShowFile(files[i].Name, files[i].Length, files[i].LastWriteTime))
							fileListView.Items.Add(CreateListViewItem(files[i].Name, false, files[i].Length, files[i].LastWriteTime));
					}
					}
					finally
					{
						ListViewItemSorter = old;
						
						log.Debug("Sorting list");
						// Sort according to last sort criteria
						fileListView.Sort();
					}
				}
				else
				{
					// The callers shown here wrap this call in try/catch and log the error.
					throw new System.IO.IOException("No such directory: " + LocalDirectory);
				}
			}
			else // process roots
			{
				string[] roots = System.IO.Directory.GetLogicalDrives();
				
				for(int i = 0; i < roots.Length; i++) 
				{
					DirectoryInfo d = new DirectoryInfo(roots[i]);
					fileListView.Items.Add(CreateListViewItem(d.Name, true, 0, d.LastWriteTime));
				}
			}
			
			if (LocalDirectory != "\\")
			{
				// The watcher gets a real folder only after the listing; for the drive list it is
				// turned off.
				watcher.Path = LocalDirectory;
				watcher.EnableRaisingEvents = true;
			}
			else
				watcher.EnableRaisingEvents = false;
				
		}
		
	
		/// <summary>
		/// Called to selected file and optionally start download of a named file
		/// </summary>
		protected override void OnSelectItem(FTPFileListItem fileItem, bool forceTransfer)
		{
			FTPFile file = fileItem.FileInfo;
			string fileName = System.IO.Path.Combine(LocalDirectory, file.Name);

			// Directories navigate or, when forceTransfer is set and a connection exists, upload
			// recursively with "*"; files upload only if AllowUpload is set.
			if (file.Dir)
			{
				if (System.IO.Directory.Exists(fileName))
				{
					if (forceTransfer && Connection != null)
						Connection.BeginUploadMultiple(fileName, file.Name, "*", true, null, null);
					else if (LocalDirectory == System.IO.Path.GetPathRoot(fileName) && file.Name == "..")
						LocalDirectory = "\\";
					else
						LocalDirectory = new System.IO.DirectoryInfo(fileName).FullName;
				}
				else // virtual drive
					LocalDirectory = "\\";

			}
			else if (Connection != null && !file.Dir && System.IO.File.Exists(fileName) && AllowUpload)
				Connection.BeginUploadFile(fileName, System.IO.Path.GetFileName(fileName), null, null);
		}
		
		/// <summary>
		/// Called to actually delete the selected file item
		/// </summary>
		protected override void OnDeleteItem(FTPFileListItem fileItem)
		{
			if (!fileItem.FileInfo.Dir)
				System.IO.File.Delete(System.IO.Path.Combine(LocalDirectory, fileItem.FileInfo.Name));
			else
				System.IO.Directory.Delete(System.IO.Path.Combine(LocalDirectory, fileItem.FileInfo.Name), true);
			
			// File watcher should propagate changes, but this appears to be unreliable
			fileListView.Items.Remove(fileItem);
			
		}
		
		/// <summary>
		/// Called to create a named directory
		/// </summary>
		protected override void OnCreateDirectory(string name)
		{
			try
			{
				string newName = System.IO.Path.Combine(LocalDirectory, name);
				// Remembered so that FileCreated can start editing the new folder's name when the
				// watcher reports it.
				createDir = Directory.CreateDirectory(newName);
			}
			catch (Exception ex)
			{
				System.Windows.Forms.MessageBox.Show(this, ex.Message, "Cannot create folder", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// Calls to retrieve current drag-drop data for the files if any are
		/// applicable to this kind of file list. Otherwise, should return null.
		/// </summary>
		/// <param name="items">An array of selected items.
		/// </param>
		/// <returns>  Object containing drag-drop data, or null if not applicable to
		/// class of file list.
		/// </returns>
		protected override IDataObject GetDragData(FTPFileListItem[] items)
		{
			try
			{
				if (!AllowUpload)
					return null;
				
				// Get full path of files
				System.Collections.ArrayList objs = new System.Collections.ArrayList();
				
				foreach(FTPFileListItem item in items)
					objs.Add(System.IO.Path.Combine(LocalDirectory, item.FileInfo.Name));
				
				// FileDrop with full local paths, the form file-drop targets expect.
				return new DataObject(DataFormats.FileDrop, objs.ToArray(typeof(string)));
			}
			catch (Exception ex)
			{
				log.Error(ex);
				return null;
			}
		}
		
		private void AddConnectionEventHandler(ExFTPConnection newConnection)
		{
			// Arguments are the connection name, the parent form name or "?", and this control's
			// name.
			log.Debug("Adding event-handlers to {1}.{2} for connection {0}", newConnection.Name, ParentForm != null ? ParentForm.Name : "?", Name);
			newConnection.Connected += new FTPConnectionEventHandler(C_Connected);
			newConnection.LocalDirectoryChanged += new FTPDirectoryEventHandler(C_LocalDirectoryChanged);
		}
		
		private void RemoveConnectionEventHandler()
		{
			log.Debug("Removing event-handlers from {1}.{2} for connection {0}", Connection.Name, ParentForm != null ? ParentForm.Name : "?", Name);
			// Fresh delegates still unsubscribe, since delegates compare by target and method.
			Connection.Connected -= new FTPConnectionEventHandler(C_Connected);
			Connection.LocalDirectoryChanged -= new FTPDirectoryEventHandler(C_LocalDirectoryChanged);
		}
	}
}
