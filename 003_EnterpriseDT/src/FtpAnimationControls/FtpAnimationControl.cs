/*
 * A Windows Forms control that shows one of four images while an FTP connection connects, changes
 * directory, downloads, uploads or deletes, and hides them when that step finishes or fails. At
 * runtime, assigning Connection unsubscribes the handlers from the old connection and subscribes
 * them to the new one. In the designer it only toggles a warning label. Each start event shows its
 * image directly. Each end or error event queues HideAllPictures through BeginInvoke, but only
 * once the window handle exists. The images shown and hidden are those in the pictureBoxes list,
 * which the constructor fills after InitializeComponent.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Resources;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Forms;
using EnterpriseDT.Util.Debug;

namespace FtpAnimationControls
{
	[Obsolete(@"This component is no longer supported.")]
	[DefaultProperty("Connection")]
	internal class FtpAnimationControl : FTPControl
	{
		#region Form Designer generated code

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components=null;
		private PictureBox deletePictureBox;
		private PictureBox uploadPictureBox;
		private PictureBox findPictureBox;
		private PictureBox downloadPictureBox;
		internal FtpAnimationControl()
			: base()
		{
			// This call is required by the Designer.
			this.InitializeComponent();

			// The boxes are only created inside InitializeComponent, so the list has to be filled
			// afterwards. A box left out of the list would never be shown or hidden by
			// ShowPicture.
			pictureBoxes.Add(uploadPictureBox);
			pictureBoxes.Add(downloadPictureBox);
			pictureBoxes.Add(findPictureBox);
			pictureBoxes.Add(deletePictureBox);

			// Add any initialization after the InitializeComponent() call.
			HideAllPictures();
		}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null)
					components.Dispose();
				// Setting Connection to null goes through the setter, which at runtime detaches
				// this control's handlers from the current connection.
				Connection = null;
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			ResourceManager resources = new ResourceManager(typeof(FtpAnimationControl));
			this.downloadPictureBox = new System.Windows.Forms.PictureBox();
			this.uploadPictureBox = new System.Windows.Forms.PictureBox();
			this.findPictureBox = new System.Windows.Forms.PictureBox();
			this.deletePictureBox = new System.Windows.Forms.PictureBox();
			this.warningLabel = new System.Windows.Forms.Label();
			this.SuspendLayout();

			downloadPictureBox.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.None));
			downloadPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("downloadPictureBox.Image")));
			downloadPictureBox.Location = new System.Drawing.Point(22, 12);
			downloadPictureBox.Name = "downloadPictureBox";
			downloadPictureBox.Size = new System.Drawing.Size(260, 40);
			downloadPictureBox.SizeMode = ((System.Windows.Forms.PictureBoxSizeMode)(System.Windows.Forms.PictureBoxSizeMode.AutoSize));
			downloadPictureBox.TabIndex = 1;
			downloadPictureBox.TabStop = false;

			uploadPictureBox.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.None));
			uploadPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("uploadPictureBox.Image")));
			uploadPictureBox.Location = new System.Drawing.Point(20, 12);
			uploadPictureBox.Name = "uploadPictureBox";
			uploadPictureBox.Size = new System.Drawing.Size(260, 40);
			uploadPictureBox.SizeMode = ((System.Windows.Forms.PictureBoxSizeMode)(System.Windows.Forms.PictureBoxSizeMode.AutoSize));
			uploadPictureBox.TabIndex = 2;
			uploadPictureBox.TabStop = false;

			findPictureBox.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.None));
			findPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("findPictureBox.Image")));
			findPictureBox.Location = new System.Drawing.Point(111, 8);
			findPictureBox.Name = "findPictureBox";
			findPictureBox.Size = new System.Drawing.Size(80, 50);
			findPictureBox.SizeMode = ((System.Windows.Forms.PictureBoxSizeMode)(System.Windows.Forms.PictureBoxSizeMode.AutoSize));
			findPictureBox.TabIndex = 3;
			findPictureBox.TabStop = false;

			deletePictureBox.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.None));
			deletePictureBox.Image = ((System.Drawing.Image)(resources.GetObject("deletePictureBox.Image")));
			deletePictureBox.Location = new System.Drawing.Point(0, 2);
			deletePictureBox.Name = "deletePictureBox";
			deletePictureBox.Size = new System.Drawing.Size(304, 60);
			deletePictureBox.SizeMode = ((System.Windows.Forms.PictureBoxSizeMode)(System.Windows.Forms.PictureBoxSizeMode.AutoSize));
			deletePictureBox.TabIndex = 4;
			deletePictureBox.TabStop = false;

			warningLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.None));
			warningLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			warningLabel.Dock = System.Windows.Forms.DockStyle.Top;
			warningLabel.ForeColor = System.Drawing.Color.Red;
			warningLabel.BackColor = System.Drawing.SystemColors.Control;
			warningLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			warningLabel.Location = new System.Drawing.Point(60, 21);
			warningLabel.Name = "warningLabel";
			warningLabel.Size = new System.Drawing.Size(184, 23);
			warningLabel.TabIndex = 8;
			warningLabel.Text = "FTP Connection property not set";
			warningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			warningLabel.Visible = false;

			this.Controls.Add(this.findPictureBox);
			this.Controls.Add(this.downloadPictureBox);
			this.Controls.Add(this.deletePictureBox);
			this.Controls.Add(this.uploadPictureBox);
			this.Controls.Add(this.warningLabel);
			this.Name = "FTPAnimation";
			this.Size = new System.Drawing.Size(304, 64);
			this.Load += new System.EventHandler(this.FtpAnimationControl_Load);
			this.ResumeLayout(false);
		}
		#endregion

		[Category("Behavior"), Description("FTP connection to use for FTP operations.")]
		public override ExFTPConnection Connection {
			get {
				return base.Connection;
			}
			set {
				// Assigning the connection already held does nothing, so its handlers are not
				// removed and added again.
				if (Connection == value)
					return;

				// RemoveEventHandlers reads Connection, so it has to run before base.Connection is
				// replaced below.
				if (!DesignMode) {
					if (Connection != null)
						RemoveEventHandlers();

					if (value != null)
						AddEventHandlers(value);
				}
				else {
					// In the designer, the red label is visible exactly when no connection is
					// assigned.
					warningLabel.Visible = (value == null);
					warningLabel.BringToFront();
				}
				base.Connection = value;
			}
		}

		private static Logger log = Logger.GetLogger("FTPAnimation");
		private void AddEventHandlers(ExFTPConnection connection)
		{
			log.Debug("Adding event-handlers to {1}.{2} for connection {0}", connection.swnCgmIwH9(), ParentForm != null ? ParentForm.Name : "?", this.Name);
			connection.Connecting += OnConnecting;
			connection.Connected += OnConnected;
			connection.ServerDirectoryChanging += OnServerDirectoryChanging;
			connection.ServerDirectoryChanged += OnServerDirectoryChanged;
			connection.Downloading += OnDownloading;
			connection.Downloaded += OnDownloaded;
			connection.Uploading += OnUploading;
			connection.Uploaded += OnUploaded;
			connection.Deleting += OnDeleting;
			connection.Deleted += OnDeleted;
			connection.Error += OnError;
			connection.ParentControl = this;
		}
		private void RemoveEventHandlers()
		{
			log.Debug("Removing event-handlers from {1}.{2} for connection {0}", Connection.swnCgmIwH9(), ParentForm != null ? ParentForm.Name : "?", this.Name);
			Connection.Connecting -= OnConnecting;
			Connection.Connected -= OnConnected;
			Connection.ServerDirectoryChanging -= OnServerDirectoryChanging;
			Connection.ServerDirectoryChanged -= OnServerDirectoryChanged;
			Connection.Downloading -= OnDownloading;
			Connection.Downloaded -= OnDownloaded;
			Connection.Uploading -= OnUploading;
			Connection.Uploaded -= OnUploaded;
			Connection.Deleting -= OnDeleting;
			Connection.Deleted -= OnDeleted;
			Connection.Error -= OnError;
		}

		private void OnConnecting(object sender, FTPConnectionEventArgs e)
		{
			ShowPicture(findPictureBox);
		}
		private void OnConnected(object sender, FTPConnectionEventArgs e)
		{
			// BeginInvoke needs a created handle and throws without one. When the handle exists,
			// the hide runs later on the thread that owns the control.
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(HideAllPictures));
		}

		private void OnServerDirectoryChanging(object sender, FTPDirectoryEventArgs e)
		{
			ShowPicture(findPictureBox);
		}
		private void OnServerDirectoryChanged(object sender, FTPDirectoryEventArgs e)
		{
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(HideAllPictures));
		}

		private void OnDownloading(object sender, FTPFileTransferEventArgs e)
		{
			ShowPicture(downloadPictureBox);
		}
		private void OnDownloaded(object sender, FTPFileTransferEventArgs e)
		{
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(HideAllPictures));
		}

		private void OnUploading(object sender, FTPFileTransferEventArgs e)
		{
			ShowPicture(uploadPictureBox);
		}
		private void OnUploaded(object sender, FTPFileTransferEventArgs e)
		{
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(HideAllPictures));
		}

		private void OnDeleting(object sender, FTPFileTransferEventArgs e)
		{
			ShowPicture(deletePictureBox);
		}
		private void OnDeleted(object sender, FTPFileTransferEventArgs e)
		{
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(HideAllPictures));
		}

		private void OnError(object sender, FTPErrorEventArgs e)
		{
			log.Error("Connection Error", e.Exception);
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(HideAllPictures));
		}

		private ArrayList pictureBoxes = new ArrayList();
		/// <summary>
		/// Makes only the given box visible and hides every other box in the list. For example,
		/// ShowPicture(uploadPictureBox) shows upload and hides download, find and delete. Passing
		/// null hides all four.
		/// </summary>
		private void ShowPicture(PictureBox picture)
		{
			foreach (PictureBox d in pictureBoxes)
				d.Visible = (d == picture);
		}
		private delegate void ShowPictureDelegate(
			PictureBox picture);
		private delegate void RefreshDelegate();
		private void HideAllPictures()
		{
			ShowPicture(null);
		}
		private Label warningLabel;

		private void FtpAnimationControl_Load(object sender, System.EventArgs e)
		{
			// Handles the case where Connection was set before the control loaded.
			if (DesignMode)
			{
				warningLabel.Visible = (Connection == null);
			}
		}

		public override void LinkComponent(IFTPComponent component)
		{
			// Components of other types are ignored. An ExFTPConnection goes through the
			// Connection setter, so its events get wired as usual.
			if (component is ExFTPConnection)
			{
				Connection = (ExFTPConnection)component;
			}
		}
	}
}
