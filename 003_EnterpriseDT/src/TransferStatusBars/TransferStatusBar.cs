/*
 * Shows FTP progress in one strip made of a label, a hand-painted stop button and a progress bar.
 * Setting Connection subscribes handlers to the connection's events. Transfer-start events call
 * UpdateTransfer with a file name and size, byte-count events call it with only a count, and end
 * events pass the size twice to mark completion. Between these calls the label's Tag keeps the
 * current file name and the progress bar's Tag keeps its size. stopButtonState decides how the
 * button is drawn, and connection errors are raised again through Error.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Pro;
using EnterpriseDT.Util;

namespace TransferStatusBars
{
	/// <summary>
	/// Status bar showing the progress of FTP transfers.
	/// </summary>
	internal class TransferStatusBar : UserControl
	{
		/// <summary>
		/// The constructor overwrites this with the label text set by InitializeComponent, so that
		/// label text is what appears whenever Connection is null.
		/// </summary>
		private string             notConnectedText = "FTP Connection property not set"; // text displayed when no ProFTPConnection has been set
		private System.Windows.Forms.Label      transferLabel;
		private System.Windows.Forms.Button     stopButton;
		private System.Windows.Forms.ProgressBar      progressBar;
		private System.ComponentModel.Container      components;
		private ProFTPConnection   connection;
		private Hashtable          fileSizes  = new Hashtable();
		private bool               alwaysShow    = true;
		private string             completedText       = " downloaded successfully.";
		/// <summary>
		/// Inactive draws a grey square and makes mouse presses leave the state unchanged;
		/// UpdateTransfer sets Normal when a transfer starts and Inactive when it completes.
		/// </summary>
		private ButtonState			 stopButtonState;

		public			TransferStatusBar()
		{
			// Must run first, because the following lines read transferLabel.
			InitializeComponent();
			
			// the button's up-state is inactive until a transfer starts			
			stopButtonState = ButtonState.Inactive;

			// store the initial text
			notConnectedText = transferLabel.Text;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void		Dispose( bool disposing )
		{
			if( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void			InitializeComponent()
		{
			this.transferLabel = new System.Windows.Forms.Label();
			this.stopButton = new System.Windows.Forms.Button();
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.SuspendLayout();
			// 
			// transferLabel
			// 
			this.transferLabel.BackColor = System.Drawing.SystemColors.Control;
			this.transferLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.transferLabel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.transferLabel.Location = new System.Drawing.Point(0, 0);
			this.transferLabel.Name = "transferLabel";
			this.transferLabel.Size = new System.Drawing.Size(311, 16);
			this.transferLabel.TabIndex = 7;
			this.transferLabel.Text = "FTPConnection property not set.";
			// 
			// stopButton
			// 
			this.stopButton.Dock = System.Windows.Forms.DockStyle.Right;
			this.stopButton.Location = new System.Drawing.Point(311, 0);
			this.stopButton.Name = "stopButton";
			this.stopButton.Size = new System.Drawing.Size(17, 16);
			this.stopButton.TabIndex = 6;
			this.stopButton.Click += new System.EventHandler(this.stopButton_Click);
			this.stopButton.MouseUp += new System.Windows.Forms.MouseEventHandler(this.stopButton_MouseUp);
			this.stopButton.Paint += new System.Windows.Forms.PaintEventHandler(this.stopButton_Paint);
			this.stopButton.MouseLeave += new System.EventHandler(this.stopButton_MouseLeave);
			this.stopButton.MouseDown += new System.Windows.Forms.MouseEventHandler(this.stopButton_MouseDown);
			// 
			// progressBar
			// 
			this.progressBar.Dock = System.Windows.Forms.DockStyle.Right;
			this.progressBar.Location = new System.Drawing.Point(328, 0);
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new System.Drawing.Size(144, 16);
			this.progressBar.TabIndex = 5;
			// 
			// FTPStatusBar
			// 
			this.Controls.Add(this.transferLabel);
			this.Controls.Add(this.stopButton);
			this.Controls.Add(this.progressBar);
			this.Name = "FTPStatusBar";
			this.Size = new System.Drawing.Size(472, 16);
			this.Load += new System.EventHandler(this.FTPStatusBar_Load);
			this.ResumeLayout(false);
		}
		#endregion

		private	void			OnConnecting(Object sender, FTPConnectionEventArgs e)
		{
			transferLabel.Text = "Connecting to " + e.ServerAddress + ":" + e.ServerPort;
		}

		private	void			OnConnected(Object sender, FTPConnectionEventArgs e)
		{
			transferLabel.Text = "Connected to " + e.ServerAddress + ":" + e.ServerPort;
		}

		private	void			OnServerDirectoryChanged(Object sender, FTPDirectoryEventArgs e)
		{
			// The directory replaces any transfer text in the label.
			transferLabel.Text = e.NewDirectory;
		}

		private	void			OnUploading(Object sender, FTPFileTransferEventArgs e)
		{
			fileSizes[e.RemoteFile] = e.FileSize;
			// A non-null name makes UpdateTransfer treat this as a new transfer: it shows the name
			// and size, stores the size for the progress bar and enables the stop button.
			UpdateTransfer(e.RemoteFile, e.FileSize, 0);
		}

		private	void			OnDownloading(Object sender, FTPFileTransferEventArgs e)
		{
			fileSizes[e.RemoteFile] = e.FileSize;
			UpdateTransfer(e.RemoteFile, e.FileSize, 0);
		}

		private	void			OnBytesTransferred(Object sender, BytesTransferredEventArgs e)
		{
			// With a null name and a size of -1, only the progress step runs, using the size kept
			// in progressBar.Tag; the count is divided by the full size, so it is treated as the
			// total so far for the file.
			UpdateTransfer(null, -1, e.ByteCount);
		}

		// upload ended
		private void		OnUploaded(object sender, FTPFileTransferEventArgs e)
		{
			// An equal size and count reach the completion branch, which appends CompletedText to
			// the name kept in transferLabel.Tag; uploads get the same text.
			UpdateTransfer(null, e.FileSize, e.FileSize);
		}

		// download ended
		private	void			OnDownloaded(Object sender, FTPFileTransferEventArgs e)
		{
			UpdateTransfer(null, e.FileSize, e.FileSize);
		}

		private delegate void		TransferUpdateHandler(string remoteFileName, long fileSize, long bytesTransferred);

		private	void			UpdateTransfer(string remoteFileName, long fileSize, long bytesTransferred)
		{
			// if remote file has been given, then a new transfer is starting
			if(remoteFileName != null)
			{
				// save the current file name and show in the label
				transferLabel.Text = remoteFileName;
				transferLabel.Tag = remoteFileName;

				// A negative size leaves progressBar.Tag from the previous transfer; a size of 0
				// is stored, but the bar is then hidden.
				if(fileSize >= 0)
				{
					// show the file size next to the file name
					transferLabel.Text += " (" + ByteSizeFormatter.Format(fileSize) + ")";

					// use the Tag property to save the value
					progressBar.Tag = fileSize;
				}

				// show the download progress bar only if a file size is known
				progressBar.Visible = (fileSize > 0);

				// enable the stop button
				stopButtonState = ButtonState.Normal;
			}

			// if transfer is complete
			if(fileSize > 0 && bytesTransferred == fileSize)
			{
				// End events pass a null name, so the name is read back from the Tag saved at the
				// start.
				remoteFileName = (string)transferLabel.Tag;
				transferLabel.Text = remoteFileName + " " + this.completedText;

				// disable the stop button
				stopButtonState = ButtonState.Inactive;
			}
			
			// Example: a Tag of 2048 and 512 bytes gives 512 * 100 / 2048 = 25. The product is
			// computed as a long before the division and the cast to int.
			if(progressBar.Visible)
			{
				fileSize = (long)progressBar.Tag;
				if(fileSize > 0)
				{
					progressBar.Value = (int)(bytesTransferred*100 / fileSize);
				}
			}
			
			// With AlwaysShow false the control is visible only while the connection reports a
			// transfer; connection is always set here, since these handlers are attached only to a
			// non-null connection.
			if(!this.alwaysShow && this.Visible != this.connection.IsTransferring)
				this.Visible = this.connection.IsTransferring;
		}

		private	void			OnError(object sender, ProFTPErrorEventArgs e)
		{
			// errorHandler is null when nobody has subscribed; the control passes itself as the
			// sender.
			if(this.errorHandler != null)
				this.errorHandler(this, e);
		}

		#region Control Events

		private	void			stopButton_Click(Object sender, EventArgs e)
		{
			// The click goes straight to the connection; stopButtonState changes only how the
			// button looks.
			this.connection.CancelTransfer();
		}

		private	void			stopButton_Paint(Object sender, PaintEventArgs e)
		{
			ControlPaint.DrawButton(
				e.Graphics,
				0,0,
				stopButton.Width,
				stopButton.Height,
				stopButtonState
				);

			// The inner square is inset 5 pixels on each side, black while a transfer can be
			// stopped and grey otherwise.
			Brush brush = (stopButtonState == ButtonState.Normal)
				? System.Drawing.Brushes.Black
				: System.Drawing.Brushes.Gray;

			e.Graphics.FillRectangle(
				brush,
				5,5,
				stopButton.Width-10,
				stopButton.Height-10
				);
		}

		private	void			stopButton_MouseDown(Object sender, MouseEventArgs e)
		{
			if( this.stopButtonState != ButtonState.Inactive )
			{
				this.stopButtonState = ButtonState.Pushed;
				// Invalidate forces stopButton_Paint to redraw with the new state.
				this.stopButton.Invalidate();
			}
		}

		private	void			stopButton_MouseUp(Object sender, MouseEventArgs e)
		{
			if( this.stopButtonState != ButtonState.Inactive ) 
			{
				this.stopButtonState = ButtonState.Normal;
				this.stopButton.Invalidate();
			}
		}

		private	void			stopButton_MouseLeave(Object sender, EventArgs e)
		{
			if( this.stopButtonState != ButtonState.Inactive ) 
			{
				// Leaving while pressed restores Normal so the button is not left drawn as pushed.
				this.stopButtonState = ButtonState.Normal;
				this.stopButton.Invalidate();
			}
		}

		private	void			FTPStatusBar_Load(Object sender, EventArgs e)
		{
			// In the designer the control is always visible so that it can be edited.
			this.Visible = this.DesignMode || this.AlwaysShow;
		}

		#endregion Control Events

		#region Public property
		/// <summary>
		/// Gets or Sets the <see cref="ProFTPConnection"/>. Also available in the designer.
		/// </summary>
		[Category("FTP")]
		[Editor(typeof(EnterpriseDT.Net.Ftp.Pro.Design.ProFTPConnectionPropertyEditor), typeof(System.Drawing.Design.UITypeEditor) )]
		public ProFTPConnection Connection
		{
			get
			{
				return this.connection;
			}
			set
			{
				// Assigning the same connection again skips subscription, so handlers are added
				// only once per connection.
				if(connection != value)
				{
					connection = value;
						
					if(connection != null)
					{
						connection.Connecting += new FTPConnectionEventHandler(
							OnConnecting);

						connection.Connected += new FTPConnectionEventHandler(
							OnConnected);

						connection.ServerDirectoryChanged += new FTPDirectoryEventHandler(
							OnServerDirectoryChanged);

						connection.Uploading += new FTPFileTransferEventHandler(
							OnUploading);

						connection.Uploaded += new FTPFileTransferEventHandler(
							OnUploaded);
							
						connection.Downloading += new FTPFileTransferEventHandler (OnDownloading);

						connection.Downloaded += new FTPFileTransferEventHandler (OnDownloaded);

						connection.BytesTransferred += new BytesTransferredHandler(
							OnBytesTransferred);
						
						connection.Error += new ProFTPErrorEventHandler (OnError);
					}
				}

				// Runs even when the value is unchanged, clearing the label or restoring
				// notConnectedText.
				transferLabel.Text = connection == null ? notConnectedText : "";
			}
		}
		#endregion Public property

		#region Public behavior
		[Category("Behavior")]
		[Description("Controls whether or not the status-bar will be shown when no transfers are taking place.")]
		public bool AlwaysShow
		{
			get { return this.alwaysShow; }
			set { this.alwaysShow = value; }
		}
		#endregion Public behavior

		#region Public appearence properties
		/// <summary>
		/// Gets or sets the complete download message. This is appended to the file name after the 
		/// file was downloaded successfully. Default value is <c>"downloaded successfully."</c>.
		/// </summary>
		[Category("Appearance")]
		[Description("Text shown next to file name when the download has been completed.")]
		public string CompletedText
		{
			get{ return completedText;}
			set{ completedText = value; }
		}

		/// <summary>
		/// Backing delegate for Error; OnError invokes it.
		/// </summary>
		private ProFTPErrorEventHandler errorHandler;	// the event

		/// <summary>
		/// Occurs the component encounters an error.
		/// </summary>
		[Category("FTP")]
		[Description("Occurs the component encounters an error.")]
		public virtual event EnterpriseDT.Net.Ftp.Pro.ProFTPErrorEventHandler Error
		{
		
			// Synchronized locks on the instance, so a concurrent add and remove cannot lose a
			// delegate while combining.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				errorHandler = ( EnterpriseDT.Net.Ftp.Pro.ProFTPErrorEventHandler ) Delegate.Combine( errorHandler, value ) ;
			}
		
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				errorHandler = ( EnterpriseDT.Net.Ftp.Pro.ProFTPErrorEventHandler ) Delegate.Remove( errorHandler, value ) ;
			}
		}

		#endregion Public appearence properties
	}
}
