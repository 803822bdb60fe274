/*
 * Shows which FTP operation a linked connection is running by making one of four pictures visible,
 * and hides them all once the operation ends or fails. The Connection setter moves event
 * subscriptions from the old connection to the new one. Each starting event calls ShowPicture
 * directly, while each finished or error event queues Reset on the control's thread with
 * BeginInvoke. In design mode no events are hooked, and a red label warns while no connection is
 * set.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Forms;
using EnterpriseDT.Util.Debug;

namespace FtpAnimation
{
	[Obsolete("This component is no longer supported.")]
	[DefaultProperty("Connection")]
	internal class FtpAnimationControl : FTPControl
	{
		private delegate void ResetHandler();

		private delegate void ShowPictureHandler(PictureBox picture);

		private static Logger log;

		private PictureBox deletePictureBox;

		private global::System.ComponentModel.IContainer components;

		private PictureBox uploadPictureBox;

		private PictureBox findPictureBox;

		private PictureBox downloadPictureBox;

		private Label warningLabel;

		/// <summary>
		/// Holds the four picture boxes that ShowPicture toggles; the warning label is not in it,
		/// so Reset never changes it.
		/// </summary>
		private ArrayList pictures;

		internal FtpAnimationControl()
		{
			pictures = new ArrayList();
			// Must run before the Add calls, since it creates the picture boxes; adding them
			// earlier would store nulls.
			InitializeComponent();
			pictures.Add(uploadPictureBox);
			pictures.Add(downloadPictureBox);
			pictures.Add(findPictureBox);
			pictures.Add(deletePictureBox);
			Reset();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
				// Going through the Connection setter, not the base property, unhooks this
				// control's handlers from the connection outside design mode.
				if (Connection != null)
				{
					Connection = null;
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ResourceManager resourceManager = new ResourceManager(typeof(FtpAnimationControl));
			downloadPictureBox = new PictureBox();
			uploadPictureBox = new PictureBox();
			findPictureBox = new PictureBox();
			deletePictureBox = new PictureBox();
			warningLabel = new Label();
			SuspendLayout();
			downloadPictureBox.Anchor = AnchorStyles.None;
			downloadPictureBox.Image = (Image)resourceManager.GetObject("downloadPictureBox.Image");
			downloadPictureBox.Location = new Point(22, 12);
			downloadPictureBox.Name = "downloadPictureBox";
			downloadPictureBox.Size = new Size(260, 40);
			downloadPictureBox.SizeMode = PictureBoxSizeMode.AutoSize;
			downloadPictureBox.TabIndex = 1;
			downloadPictureBox.TabStop = false;
			uploadPictureBox.Anchor = AnchorStyles.None;
			uploadPictureBox.Image = (Image)resourceManager.GetObject("uploadPictureBox.Image");
			uploadPictureBox.Location = new Point(20, 12);
			uploadPictureBox.Name = "uploadPictureBox";
			uploadPictureBox.Size = new Size(260, 40);
			uploadPictureBox.SizeMode = PictureBoxSizeMode.AutoSize;
			uploadPictureBox.TabIndex = 2;
			uploadPictureBox.TabStop = false;
			findPictureBox.Anchor = AnchorStyles.None;
			findPictureBox.Image = (Image)resourceManager.GetObject("findPictureBox.Image");
			findPictureBox.Location = new Point(111, 8);
			findPictureBox.Name = "findPictureBox";
			findPictureBox.Size = new Size(80, 50);
			findPictureBox.SizeMode = PictureBoxSizeMode.AutoSize;
			findPictureBox.TabIndex = 3;
			findPictureBox.TabStop = false;
			deletePictureBox.Anchor = AnchorStyles.None;
			deletePictureBox.Image = (Image)resourceManager.GetObject("deletePictureBox.Image");
			deletePictureBox.Location = new Point(0, 2);
			deletePictureBox.Name = "deletePictureBox";
			deletePictureBox.Size = new Size(304, 60);
			deletePictureBox.SizeMode = PictureBoxSizeMode.AutoSize;
			deletePictureBox.TabIndex = 4;
			deletePictureBox.TabStop = false;
			warningLabel.Anchor = AnchorStyles.None;
			warningLabel.BorderStyle = BorderStyle.FixedSingle;
			warningLabel.Dock = DockStyle.Top;
			warningLabel.ForeColor = Color.Red;
			warningLabel.BackColor = SystemColors.Control;
			warningLabel.BorderStyle = BorderStyle.FixedSingle;
			warningLabel.Location = new Point(60, 21);
			warningLabel.Name = "warningLabel";
			warningLabel.Size = new Size(184, 23);
			warningLabel.TabIndex = 8;
			warningLabel.Text = "FTP Connection property not set";
			warningLabel.TextAlign = ContentAlignment.MiddleCenter;
			warningLabel.Visible = false;
			Controls.Add(findPictureBox);
			Controls.Add(downloadPictureBox);
			Controls.Add(deletePictureBox);
			Controls.Add(uploadPictureBox);
			Controls.Add(warningLabel);
			base.Name = "FTPAnimation";
			base.Size = new Size(304, 64);
			base.Load += FtpAnimationControl_Load;
			ResumeLayout(false);
		}

		[Description("FTP connection to use for FTP operations.")]
		[Category("Behavior")]
		public override ExFTPConnection Connection
		{
			get
			{
				return base.Connection;
			}
			set
			{
				// Assigning the same connection again returns here, so this setter doesn't
				// subscribe the handlers twice.
				if (base.Connection == value)
				{
					return;
				}
				// Handlers leave the old connection before joining the new one. The base value is
				// replaced only afterwards, so RemoveEventHandlers still reads the old connection.
				if (!base.DesignMode)
				{
					if (base.Connection != null)
					{
						RemoveEventHandlers();
					}
					if (value != null)
					{
						AddEventHandlers(value);
					}
				}
				else
				{
					// In the designer only the warning changes: it shows for null and is raised
					// above the pictures so it isn't covered.
					warningLabel.Visible = (value == null);
					warningLabel.BringToFront();
				}
				base.Connection = value;
			}
		}

		private void AddEventHandlers(ExFTPConnection connection)
		{
			// ParentForm is null when the control isn't on a form, so "?" is logged in its place.
			log.Debug("Adding event-handlers to {1}.{2} for connection {0}", connection.KoJhXUOibqg(), (base.ParentForm == null) ? "?" : base.ParentForm.Name, base.Name);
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
			log.Debug("Removing event-handlers from {1}.{2} for connection {0}", base.Connection.KoJhXUOibqg(), (base.ParentForm == null) ? "?" : base.ParentForm.Name, base.Name);
			base.Connection.Connecting -= OnConnecting;
			base.Connection.Connected -= OnConnected;
			base.Connection.ServerDirectoryChanging -= OnServerDirectoryChanging;
			base.Connection.ServerDirectoryChanged -= OnServerDirectoryChanged;
			base.Connection.Downloading -= OnDownloading;
			base.Connection.Downloaded -= OnDownloaded;
			base.Connection.Uploading -= OnUploading;
			base.Connection.Uploaded -= OnUploaded;
			base.Connection.Deleting -= OnDeleting;
			base.Connection.Deleted -= OnDeleted;
			base.Connection.Error -= OnError;
		}

		private void OnConnecting(object sender, FTPConnectionEventArgs e)
		{
			ShowPicture(findPictureBox);
		}

		private void OnConnected(object sender, FTPConnectionEventArgs e)
		{
			// BeginInvoke needs a window handle, so an event raised before the handle exists or
			// after it is gone skips the reset.
			if (IsHandleCreated)
			{
				BeginInvoke(new ResetHandler(Reset));
			}
		}

		private void OnServerDirectoryChanging(object sender, FTPDirectoryEventArgs e)
		{
			ShowPicture(findPictureBox);
		}

		private void OnServerDirectoryChanged(object sender, FTPDirectoryEventArgs e)
		{
			if (IsHandleCreated)
			{
				BeginInvoke(new ResetHandler(Reset));
			}
		}

		private void OnDownloading(object sender, FTPFileTransferEventArgs e)
		{
			ShowPicture(downloadPictureBox);
		}

		private void OnDownloaded(object sender, FTPFileTransferEventArgs e)
		{
			if (IsHandleCreated)
			{
				BeginInvoke(new ResetHandler(Reset));
			}
		}

		private void OnUploading(object sender, FTPFileTransferEventArgs e)
		{
			ShowPicture(uploadPictureBox);
		}

		private void OnUploaded(object sender, FTPFileTransferEventArgs e)
		{
			if (IsHandleCreated)
			{
				BeginInvoke(new ResetHandler(Reset));
			}
		}

		private void OnDeleting(object sender, FTPFileTransferEventArgs e)
		{
			ShowPicture(deletePictureBox);
		}

		private void OnDeleted(object sender, FTPFileTransferEventArgs e)
		{
			if (IsHandleCreated)
			{
				BeginInvoke(new ResetHandler(Reset));
			}
		}

		/// <summary>
		/// Logs the exception, then clears the pictures the same way a completed operation does.
		/// </summary>
		private void OnError(object sender, FTPErrorEventArgs e)
		{
			log.Error("Connection Error", e.Exception);
			if (IsHandleCreated)
			{
				BeginInvoke(new ResetHandler(Reset));
			}
		}

		/// <summary>
		/// ShowPicture(uploadPictureBox) shows upload and hides download, find and delete; null
		/// matches no item and hides all four.
		/// </summary>
		private void ShowPicture(PictureBox picture)
		{
			foreach (PictureBox item in pictures)
			{
				item.Visible = item == picture;
			}
		}

		private void Reset()
		{
			ShowPicture(null);
		}

		private void FtpAnimationControl_Load(object sender, EventArgs e)
		{
			// At load in the designer, the warning shows whether a connection was already set.
			if (base.DesignMode)
			{
				warningLabel.Visible = (base.Connection == null);
			}
		}

		/// <summary>
		/// Only an ExFTPConnection is taken; any other component leaves Connection unchanged.
		/// </summary>
		public override void LinkComponent(IFTPComponent component)
		{
			if (component is ExFTPConnection)
			{
				Connection = (ExFTPConnection)component;
			}
		}

		static FtpAnimationControl()
		{
			log = Logger.GetLogger("FTPAnimation");
		}
	}
}
