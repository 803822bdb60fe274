/*
 * Shows the current directory of a remote FTP server in a list view bound to a ProFTPConnection,
 * and turns user actions into asynchronous connection calls. Setting Connection at run time
 * subscribes to the connection's log-in, directory-change, close and rename events, and each of
 * these rebuilds the list through RefreshFileList. A rebuild starts BeginGetFileInfos and disables
 * the control until OnFileInfosReceived fills and sorts the items. That callback may then ask for
 * the working directory so that a '..' entry can be added. Opening, downloading, renaming,
 * deleting and uploading dropped files all go through Begin calls on the same connection.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using System.ComponentModel;
using EnterpriseDT.Net.Ftp;

using EnterpriseDT.Net.Ftp.Pro;
using EnterpriseDT.Net.Ftp.Pro.Design;
using EnterpriseDT.Util;

namespace FtpClientUi
{
    internal class FtpRemoteFileList : FileListViewBase
    {
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// A made-up '..' entry, put at the top of the list when the server listing has none and
        /// the directory is not the root.
        /// </summary>
        private FTPFile parentDirEntry;
        /// <summary>
        /// The four handler delegates are kept so that the same instances can be unsubscribed when
        /// the connection changes or the control is disposed.
        /// </summary>
        private EnterpriseDT.Net.Ftp.FTPLogInEventHandler loggedInHandler;
        private FTPDirectoryEventHandler directoryChangedHandler;
        private FTPConnectionEventHandler closedHandler;
        private FTPFileRenameEventHandler renamedHandler;

		public FtpRemoteFileList()
        {
			parentDirEntry = new FTPFile("..", 0, true, DateTime.Now);
            this.InitializeComponent();
        }

		protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                // The connection holds these delegates, so unsubscribing stops it from calling
                // back into a disposed control.
                if (loggedInHandler != null)
                {
                    connection.LoggedIn -= loggedInHandler;
                }
                if (directoryChangedHandler != null)
                {
                    connection.ServerDirectoryChanged -= directoryChangedHandler;
                }
                if (closedHandler != null)
                {
                    connection.Closed -= closedHandler;
                }
                if (renamedHandler != null)
                {
                    connection.RenamedFile -= renamedHandler;
                }
            }
            base.Dispose(disposing);
        }

		private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FtpRemoteFileList));
            this.SuspendLayout();
            // 
            // fileIconList
            // 
            FileIconResources.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("fileIconList.ImageStream")));
            // 
            // fileListView
            // 
            fileListView.AllowDrop = true;
            this.fileListView.Name = "fileListView";
            this.fileListView.DragDrop += new System.Windows.Forms.DragEventHandler(this.fileListView_DragDrop);
            this.fileListView.DragEnter += new System.Windows.Forms.DragEventHandler(this.fileListView_DragEnter);
            // 
            // FTPRemoteFileList
            // 
            this.Name = "FTPRemoteFileList";
            this.ResumeLayout(false);
        }

        [Category("FTP")]
        [EditorAttribute(typeof(ProFTPConnectionPropertyEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public override EnterpriseDT.Net.Ftp.Pro.ProFTPConnection Connection
        {
			get
            {
                return base.Connection;
            }
			set
            {
                // Assigning the same connection again does nothing, so the handlers are never
                // subscribed twice.
                if (connection != value)
                {
                    // Handlers are attached only at run time with a non-null connection; in design
                    // mode only the base value is set, and when cleared the old handlers are removed.
                    if (value != null && !this.DesignMode)
                    {
                        // Remove event handlers if a connection is currently bound
                        if (loggedInHandler != null)
                        {
                            connection.LoggedIn -= loggedInHandler;
                        }
                        if (directoryChangedHandler != null)
                        {
                            connection.ServerDirectoryChanged -= directoryChangedHandler;
                        }
                        if (closedHandler != null)
                        {
                            connection.Closed -= closedHandler;
                        }
                        if (renamedHandler != null)
                        {
                            connection.RenamedFile -= renamedHandler;
                        }
                        
                        // set the new connection
                        base.Connection = value;

                        // set and add new event handlers
                        loggedInHandler = new FTPLogInEventHandler(OnLoggedIn);
                        directoryChangedHandler = new FTPDirectoryEventHandler(OnServerDirectoryChanged);
                        closedHandler = new FTPConnectionEventHandler(OnConnectionClosed);
                        renamedHandler = new FTPFileRenameEventHandler(OnFileRenamed);

                        connection.LoggedIn += loggedInHandler;
                        connection.ServerDirectoryChanged += directoryChangedHandler;
                        connection.Closed += closedHandler;
                        connection.RenamedFile += renamedHandler;
                    }
                    else
                    {
                        // The setter creates all four handlers together, so a non-null
                        // loggedInHandler means all four are attached.
                        if (loggedInHandler != null)
                        {
                            connection.LoggedIn -= loggedInHandler;
                            connection.ServerDirectoryChanged -= directoryChangedHandler;
                            connection.Closed -= closedHandler;
                            connection.RenamedFile -= renamedHandler;
                            loggedInHandler = null;
                            directoryChangedHandler = null;
                            closedHandler = null;
                            renamedHandler = null;
                        }
                        base.Connection = value;
                    }
                }
            }
        }

		protected override void OnSelectItem(ListViewItem item)
        {
            // Nothing happens while the connection is not connected.
            if (!connection.IsConnected)
            {
                return;
            }
            try
            {
                this.Cursor = Cursors.WaitCursor;

                FTPFile file = (FTPFile) item.Tag;
                // A directory is opened on the server. A file is downloaded to a local path made
                // from its bare name, which resolves against the process's current directory.
                if (file.Dir)
                {
                    connection.BeginChangeWorkingDirectory(file.Name, null, null);
                }
                else
                {
                    connection.BeginDownloadFile(Path.GetFileName(file.Name), file.Name, null, null);
                }
            }
            finally
            {
                // Begin calls return once the operation has started, so the wait cursor lasts only
                // that long.
                this.Cursor = Cursors.Default;
            }
        }

		protected override bool OnNameChange(ListViewItem item, string newName)
        {                                                              
            if (connection.IsConnected)
            {
                FTPFile file = (FTPFile)item.Tag;
                connection.BeginRenameFile(file.Name, newName, null, null);
            }
            // Returns true in every case, even when disconnected and no rename is sent. The
            // RenamedFile handler rebuilds the list when that event is raised.
            return true;
        }

		protected override IDataObject GetDragData(ListViewItem[] items)
        {
            // create semicolon separated list of selected item's names
            StringBuilder sb = new StringBuilder();
            // Names come from the list's current selection, and directories add no name.
            foreach(ListViewItem item in fileListView.SelectedItems)
            {
                if (sb.Length > 0)
                {
                    sb.Append(";");
                }
                FTPFile file = (FTPFile)item.Tag;
                if (!file.Dir)
                {
                    sb.Append(file.Name);
                }
            }
            return new DataObject(DataFormats.Text, sb.ToString());
        }

		protected override void OnDeleteItem(ListViewItem item)
        {
            FTPFile file = (FTPFile)item.Tag;
            // The list item is passed as the async state so the callback knows which row to
            // remove.
            connection.BeginDeleteFile(file.Name, new AsyncCallback(OnDeleteCompleted), item);
        }

		protected void OnDeleteCompleted(IAsyncResult ar)
        {
            // The row is removed only when EndDeleteFile reports success; otherwise the list is
            // left as it was.
            if (connection.EndDeleteFile(ar))
            {
                fileListView.Items.Remove((ListViewItem)ar.AsyncState);
            }
        }

		private void OnLoggedIn(object sender, FTPLogInEventArgs e)
        {
            RefreshFileList();
        }

		private void OnServerDirectoryChanged(object sender, FTPDirectoryEventArgs e)
        {
            RefreshFileList();
        }

		private void OnConnectionClosed(object sender, FTPConnectionEventArgs e)
        {
            RefreshFileList();
        }

		private void OnFileRenamed(object sender, FTPFileRenameEventArgs e)
        {
            RefreshFileList();
        }

		private void fileListView_DragDrop(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                string[] paths = (string[]) e.Data.GetData(DataFormats.FileDrop);
                // Only existing local files are uploaded, each under its bare name in the server's
                // current directory. Dropped folders are skipped because File.Exists is false for
                // them.
                foreach (string path in paths)
                {
                    if (path != null && File.Exists(path))
                    {
                        connection.BeginUploadFile(path, Path.GetFileName(path), null, null);
                    }
                }
                // The refresh is requested whenever the drop held any path, even if nothing was
                // uploaded.
                if (paths.Length > 0)
                {
                    // update the file list display with a quick dir refresh
                    connection.BeginChangeWorkingDirectory(".", null, null);
                }
            }
        }

		private void fileListView_DragEnter(object sender, DragEventArgs e)
        {
            // Only drags that carry a file-drop list are accepted, and they are shown as a copy.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

		public override void RefreshFileList()
        {
            // When disconnected the call does nothing, so the old entries stay on screen.
            if (connection.IsConnected)
            {
                this.Cursor = Cursors.WaitCursor;
                this.Enabled = false;

                try
                {
                    // If starting the listing throws, no callback will come, so the control is
                    // enabled again here.
                    connection.BeginGetFileInfos(new AsyncCallback(OnFileInfosReceived), this);       
                }
                catch (Exception)
                {
                    this.Cursor = Cursors.Default;
                    this.Enabled = true;
                }
            }
        }

		private void OnFileInfosReceived(IAsyncResult ar)
        {
            try
            {
                // Items are cleared before EndGetFileInfos is called, so if that call throws the
                // list stays empty. The exception is caught here and the finally block enables the
                // control again.
                fileListView.Items.Clear();

                bool hasLinkToParent = false;

                FTPFile[] files = connection.EndGetFileInfos(ar);
                foreach(FTPFile file in files)
                {
                    if (file.Name == "..")
                    {
                        hasLinkToParent = true; // no "cd .." required
                    }
                    ListViewItem item =  CreateListViewItem(file);
                    fileListView.Items.Add(item);           
                }
                // The '..' entry is added in a second asynchronous step, only when showParentDir
                // is set and the server did not list one.
                if (showParentDir && !hasLinkToParent)
                {
                    connection.BeginGetWorkingDirectory(new AsyncCallback(OnWorkingDirectoryReceived), null);
                }

                fileListView.ListViewItemSorter = new ListItemSorter();
                fileListView.Sort();
            }
            catch (Exception)
            {
            }
            finally
            {
                this.Cursor = Cursors.Default;
                this.Enabled = true;
            }
        }

		protected void OnWorkingDirectoryReceived(IAsyncResult ar)
        {
            string wd = connection.EndGetWorkingDirectory(ar);
            // The root is taken to be an empty path or '/'. Any other path, for example '/pub',
            // gets the '..' row at index 0, ahead of the sorted items.
            bool isAtRoot = (wd == "" || wd == "/");
            if (!isAtRoot)
            {
                ListViewItem item = CreateListViewItem(parentDirEntry);
                fileListView.Items.Insert(0, item);                    
            }
        }

		protected override ListViewItem CreateListViewItem(FTPFile file)
        {
            ListViewItem item =  new ListViewItem();

            // Subitems are added only for enabled columns, size before date. With showSize off,
            // for example, the date becomes the first subitem.
            if (showIcons)
            {
                // Image 0 marks a directory and image 1 a file.
                item.ImageIndex = file.Dir ? 0 : 1;
            }
            if (showName)
            {
                item.Text = file.Name;
            }
            if (showSize)
            {
                // Directories show an empty size.
                item.SubItems.Add(file.Dir? "": ByteSizeFormatter.Format(file.Size));
            }
            if (showDate)
            {
                // The 'g' pattern gives the short date and short time of the current culture.
                item.SubItems.Add(file.LastModified.ToString("g"));
            }
            item.Tag = file;

            return item;
        }
    }
}
