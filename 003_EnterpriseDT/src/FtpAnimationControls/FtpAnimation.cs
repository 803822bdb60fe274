using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Forms;
using EnterpriseDT.Util.Debug;


namespace FtpAnimationControls {

  /// <summary>
  /// FTP UI Controls.
  /// 
  /// @status DEPRECATED
  /// </summary>
  [DefaultProperty("Connection")]
  [Obsolete("This component is no longer supported.")]
  internal class FtpAnimation : FTPControl {

    private static Logger log = Logger.GetLogger("FTPAnimation");

    /// <summary>
    /// Our delegate to handle calling control on the main thread.
    /// </summary>
    private delegate void RefreshDelegate();

    /// <summary>
    /// Our delegate to handle calling control on the main thread.
    /// </summary>
    private delegate void ShowPictureDelegate(PictureBox picture);

    private System.Windows.Forms.PictureBox deletePictureBox;
    private System.ComponentModel.IContainer components = null;

    /// <summary>Required designer variable.</summary>
    private System.Windows.Forms.PictureBox uploadPictureBox;
    /// <summary>Required designer variable.</summary>
    private System.Windows.Forms.PictureBox downloadPictureBox;
    /// <summary>Required designer variable.</summary>
    private System.Windows.Forms.PictureBox findPictureBox;
    /// <summary>Required designer variable.</summary>
    private System.Windows.Forms.Label warningLabel;

    private ArrayList pictures;

    /// <summary>
    /// Constructs a new FtpAnimation.
    /// </summary>
    internal FtpAnimation() {
      // The list is created before InitializeComponent so it exists before any picture box is
      // added to it.
      pictures = new ArrayList();

      //
      // Required for Windows.Forms Class Composition Designer support
      //
      InitializeComponent();

      // Only boxes in this list are toggled by ShowPicture; a new animation box must be added here
      // too or it will never be hidden.
      pictures.Add(this.uploadPictureBox);
      pictures.Add(this.downloadPictureBox);
      pictures.Add(this.findPictureBox);
      pictures.Add(this.deletePictureBox);

      // Passing null hides every animation, so the control starts with no picture showing.
      ShowPicture(null);
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing ) {
      if( disposing ) {
        if ( components != null ) {
          components.Dispose();
        }
        // Setting Connection to null goes through the property setter, which detaches this
        // control's handlers from the connection when not in design mode.
        if (Connection != null) {
          Connection = null;
        }
      }
      base.Dispose( disposing );
    }

    #region Windows.Forms Class Composition Designer generated code
  
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent() {
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FtpAnimation));
      this.downloadPictureBox = new System.Windows.Forms.PictureBox();
      this.uploadPictureBox = new System.Windows.Forms.PictureBox();
      this.findPictureBox = new System.Windows.Forms.PictureBox();
      this.deletePictureBox = new System.Windows.Forms.PictureBox();
      this.warningLabel = new System.Windows.Forms.Label();
      this.SuspendLayout();
      // 
      // downloadPictureBox
      // 
      this.downloadPictureBox.Anchor = System.Windows.Forms.AnchorStyles.None;
      this.downloadPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("downloadPictureBox.Image")));
      this.downloadPictureBox.Location = new System.Drawing.Point(22, 12);
      this.downloadPictureBox.Name = "downloadPictureBox";
      this.downloadPictureBox.Size = new System.Drawing.Size(260, 40);
      this.downloadPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
      this.downloadPictureBox.TabIndex = 1;
      this.downloadPictureBox.TabStop = false;
      // 
      // uploadPictureBox
      // 
      this.uploadPictureBox.Anchor = System.Windows.Forms.AnchorStyles.None;
      this.uploadPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("uploadPictureBox.Image")));
      this.uploadPictureBox.Location = new System.Drawing.Point(20, 12);
      this.uploadPictureBox.Name = "uploadPictureBox";
      this.uploadPictureBox.Size = new System.Drawing.Size(260, 40);
      this.uploadPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
      this.uploadPictureBox.TabIndex = 2;
      this.uploadPictureBox.TabStop = false;
      // 
      // findPictureBox
      // 
      this.findPictureBox.Anchor = System.Windows.Forms.AnchorStyles.None;
      this.findPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("findPictureBox.Image")));
      this.findPictureBox.Location = new System.Drawing.Point(111, 8);
      this.findPictureBox.Name = "findPictureBox";
      this.findPictureBox.Size = new System.Drawing.Size(80, 50);
      this.findPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
      this.findPictureBox.TabIndex = 3;
      this.findPictureBox.TabStop = false;
      // 
      // deletePictureBox
      // 
      this.deletePictureBox.Anchor = System.Windows.Forms.AnchorStyles.None;
      this.deletePictureBox.Image = ((System.Drawing.Image)(resources.GetObject("deletePictureBox.Image")));
      this.deletePictureBox.Location = new System.Drawing.Point(0, 2);
      this.deletePictureBox.Name = "deletePictureBox";
      this.deletePictureBox.Size = new System.Drawing.Size(304, 60);
      this.deletePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
      this.deletePictureBox.TabIndex = 4;
      this.deletePictureBox.TabStop = false;
      // 
      // warningLabel
      // 
      this.warningLabel.Anchor = System.Windows.Forms.AnchorStyles.None;
      this.warningLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.warningLabel.Dock = System.Windows.Forms.DockStyle.Top;
      this.warningLabel.ForeColor = System.Drawing.Color.Red;
      this.warningLabel.BackColor = System.Drawing.SystemColors.Control;
      this.warningLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.warningLabel.Location = new System.Drawing.Point(60, 21);
      this.warningLabel.Name = "warningLabel";
      this.warningLabel.Size = new System.Drawing.Size(184, 23);
      this.warningLabel.TabIndex = 8;
      this.warningLabel.Text = "FTP Connection property not set";
      this.warningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      this.warningLabel.Visible = false;
      // 
      // FtpAnimation
      // 
      this.Controls.Add(this.findPictureBox);
      this.Controls.Add(this.downloadPictureBox);
      this.Controls.Add(this.deletePictureBox);
      this.Controls.Add(this.uploadPictureBox);
      this.Controls.Add(this.warningLabel);
      this.Name = "FTPAnimation";
      this.Size = new System.Drawing.Size(304, 64);
      this.Load += new System.EventHandler(this.onLoad);
      this.ResumeLayout(false);
    }

    #endregion

    #region Misc

    /// <summary>
    /// Manages animated pictures.
    /// </summary>
    /// <param name="show">The picture to make visible (others are 
    /// invisible).</param>
    private void ShowPicture(PictureBox show) {
      // Exactly one picture is visible afterwards, or none when show is null or not in the list.
      foreach (PictureBox pb in pictures) {
        pb.Visible = (pb == show);
      }
    }

    #endregion

    #region Control

    /// <summary>
    /// FTP connection to use for FTP operations.
    /// </summary>
    [Category("Behavior")]
    [Description("FTP connection to use for FTP operations.")]
    public override ExFTPConnection Connection {
      get {
        return base.Connection;
      }
      set {
        // Assigning the same connection again returns early so handlers are never added twice.
        if (base.Connection == value) return;
        if (!this.DesignMode) {
          // Handlers are removed from the old connection before base.Connection is replaced,
          // because removeListeners reads the current Connection.
          if (base.Connection != null) removeListeners();
          if (value != null) addListeners(value);
        } else {
          // This reads the old value before it is replaced, so the warning reflects the connection
          // being replaced, not the new one; onLoad refreshes it later.
          warningLabel.Visible = (base.Connection == null);
          warningLabel.BringToFront();
        }
        base.Connection = value;
      }
    }

    /// <summary>
    /// Adds event handlers to the connection supplied.
    /// </summary>
    /// <param name="c">ExFTPConnection to add event listeners to.</param>
    private void addListeners(ExFTPConnection c) {
      // The placeholders are numbered so the control's form and name print before the connection
      // identity, which is argument 0.
      log.Debug("Adding event-handlers to {1}.{2} for connection {0}", c.Identity, ParentForm != null ? ParentForm.Name : "?", this.Name);
     
      // Each handler added here must have a matching removal in removeListeners, or the connection
      // keeps calling into this control after it is detached.
      c.Connecting += new FTPConnectionEventHandler(this.onConnecting);
      c.Connected += new FTPConnectionEventHandler(this.onConnected);

      c.ServerDirectoryChanging += new FTPDirectoryEventHandler(this.onServerDirChanging);
      c.ServerDirectoryChanged += new FTPDirectoryEventHandler(this.onServerDirChanged);

      c.Downloading += new FTPFileTransferEventHandler(this.onDownloading);
      c.Downloaded += new FTPFileTransferEventHandler(this.onDownloaded);

      c.Uploading += new FTPFileTransferEventHandler(this.onUploading);
      c.Uploaded += new FTPFileTransferEventHandler(this.onUploaded);

      c.Deleting += new FTPFileTransferEventHandler(this.onDeleting);
      c.Deleted += new FTPFileTransferEventHandler(this.onDeleted);

      c.Error += new FTPErrorEventHandler(this.onError);

      // Tell the connection what the parent control is so FileDragDrop can correctly
      // determine if dropped on the control
      c.ParentControl = this;
    }

    /// <summary>
    /// Removes event handlers from the current connection.
    /// </summary>
    private void removeListeners() {
      // Connection must still be the old, non-null value here; the setter calls this only before
      // base.Connection changes.
      log.Debug("Removing event-handlers from {1}.{2} for connection {0}", Connection.Identity, ParentForm != null ? ParentForm.Name : "?", this.Name);

      Connection.Connecting -= new FTPConnectionEventHandler(this.onConnecting);
      Connection.Connected -= new FTPConnectionEventHandler(this.onConnected);

      Connection.ServerDirectoryChanging -= new FTPDirectoryEventHandler(this.onServerDirChanging);
      Connection.ServerDirectoryChanged -= new FTPDirectoryEventHandler(this.onServerDirChanged);

      Connection.Downloading -= new FTPFileTransferEventHandler(this.onDownloading);
      Connection.Downloaded -= new FTPFileTransferEventHandler(this.onDownloaded);

      Connection.Uploading -= new FTPFileTransferEventHandler(this.onUploading);
      Connection.Uploaded -= new FTPFileTransferEventHandler(this.onUploaded);

      Connection.Deleting -= new FTPFileTransferEventHandler(this.onDeleting);
      Connection.Deleted -= new FTPFileTransferEventHandler(this.onDeleted);

      Connection.Error -= new FTPErrorEventHandler(this.onError);
    }

    #region Event Handlers
    
    /// <summary>
    /// Sets the file transfer icon to the "finding" icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onConnecting(object s, FTPConnectionEventArgs e) {
      // The starting handlers change visibility directly on the raising thread, while the
      // finishing handlers marshal to the UI thread.
      ShowPicture(findPictureBox);
    }

    /// <summary>
    /// Clears the file transfer icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onConnected(object s, FTPConnectionEventArgs e) {
      // BeginInvoke needs a window handle; without one the clear is skipped and the last picture
      // stays shown.
      if (IsHandleCreated)
        BeginInvoke(new RefreshDelegate(this.ClearAnimation));
    }

    /// <summary>
    /// Sets the file transfer icon to the "finding" icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onServerDirChanging(object s, FTPDirectoryEventArgs e) {
      ShowPicture(findPictureBox);
    }

    /// <summary>
    /// Clears the file transfer icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onServerDirChanged(object s, FTPDirectoryEventArgs e) {
      if (IsHandleCreated)
        BeginInvoke(new RefreshDelegate(this.ClearAnimation));
    }

    /// <summary>
    /// Sets the file transfer icon to the "downloading" icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onDownloading(object s, FTPFileTransferEventArgs e) {
      ShowPicture(downloadPictureBox);
    }

    /// <summary>
    /// Clears the file transfer icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onDownloaded(object s, FTPFileTransferEventArgs e) {
      if (IsHandleCreated)
        BeginInvoke(new RefreshDelegate(this.ClearAnimation));
    }

    /// <summary>
    /// Sets the file transfer icon to the "uploading" icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onUploading(object s, FTPFileTransferEventArgs e) {
      ShowPicture(uploadPictureBox);
    }

    /// <summary>
    /// Clears the file transfer icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onUploaded(object s, FTPFileTransferEventArgs e) {
      if (IsHandleCreated)
        BeginInvoke(new RefreshDelegate(this.ClearAnimation));
    }

    /// <summary>
    /// Sets the file transfer icon to the "deleting" icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onDeleting(object s, FTPFileTransferEventArgs e) {
      ShowPicture(deletePictureBox);
    }

    /// <summary>
    /// Clears the file transfer icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onDeleted(object s, FTPFileTransferEventArgs e) {
      if (IsHandleCreated)
        BeginInvoke(new RefreshDelegate(this.ClearAnimation));
    }
    
    /// <summary>
    /// Handle errors - Clears the file transfer icon.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The event arguments</param>
    private void onError(object s, FTPErrorEventArgs e) {
      // Any connection error clears the animation, since the matching finished event may never
      // arrive.
      log.Error("Connection Error", e.Exception);

      if (IsHandleCreated)
        BeginInvoke(new RefreshDelegate(this.ClearAnimation));
    }

    /// <summary>
    /// Clears the animation.
    /// </summary>
    private void ClearAnimation() {
      ShowPicture(null);
    }

    #endregion

    #endregion

    /// <summary>
    /// Invoked once this control has been loaded.
    /// 
    /// Updates visibility of 'no connection set' warning.
    /// </summary>
    /// <param name="s">The sender</param>
    /// <param name="e">The arguments</param>
    private void onLoad(object s, EventArgs e) {
      // Detect changes to the Connection property in the designer
      if (DesignMode) warningLabel.Visible = (Connection == null);
    }

    /// <summary>
    /// Links the supplied component to this one.
    /// </summary>
    /// <param name="c">The component to link - must implement IFTPComponent.</param>
    public override void LinkComponent(IFTPComponent c) {
      // Components that are not ExFTPConnection are ignored and leave the current connection
      // unchanged.
      if (c is ExFTPConnection) Connection = (ExFTPConnection)c;
    }

  }
}
