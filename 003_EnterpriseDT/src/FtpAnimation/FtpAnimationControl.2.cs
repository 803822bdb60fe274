/*
 * Shows one of four images (upload, download, find, delete) while a ProFTPConnection is busy and
 * hides them all once the operation ends. Setting Connection hooks handlers onto the connection's
 * events outside design mode. The start handlers call ShowPictureBox directly, while the finish
 * and error handlers queue Reset onto the control's thread with BeginInvoke. ShowPictureBox makes
 * only its argument visible, so null hides every box. In design mode no events are hooked, and a
 * label warns when no connection is set.
 */
namespace FtpAnimation {
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Pro;
    using EnterpriseDT.Net.Ftp.Pro.Design;
    using EnterpriseDT.Util.Debug;

    internal partial class FtpAnimationControl : UserControl {
        internal FtpAnimationControl() {
            InitializeComponent();
            // ShowPictureBox toggles only the boxes in this list, so an image left out here would
            // never be shown or hidden by it.
            pictureBoxes.Add(uploadPictureBox);
            pictureBoxes.Add(downloadPictureBox);
            pictureBoxes.Add(findPictureBox);
            pictureBoxes.Add(deletePictureBox);
            // Starts with every image hidden.
            Reset();
        }

        static FtpAnimationControl() {
            // One logger is shared by all instances and is created once, when the type is first
            // used.
            log = Logger.GetLogger("ProFTPAnimation");
        }

        protected override void Dispose(bool b) {
            // The container is disposed only when b is true, meaning a call to Dispose() rather
            // than finalization.
            if (b) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(b);
        }

        private void InitializeComponent() {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FtpAnimationControl));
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
            // FTPAnimation
            // 
            this.Controls.Add(this.findPictureBox);
            this.Controls.Add(this.downloadPictureBox);
            this.Controls.Add(this.deletePictureBox);
            this.Controls.Add(this.uploadPictureBox);
            this.Controls.Add(this.warningLabel);
            this.Name = "FTPAnimation";
            this.Size = new System.Drawing.Size(304, 64);
            this.Load += new System.EventHandler(HandleLoad);
            this.ResumeLayout(false);
        }

        [Category("FTP")]
        [Editor(typeof(ProFTPConnectionPropertyEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public ProFTPConnection Connection {
            get {
                return connection;
            }
            set {
                // Handlers are added only when the value changes, so assigning the same connection
                // twice does not subscribe twice.
                if (connection != value) {
                    connection = value;
                    // In design mode nothing is subscribed, so the designer instance does not
                    // react to transfers.
                    if (connection != null && !DesignMode) {
                        connection.Connecting += new FTPConnectionEventHandler(OnConnecting);
                        connection.Connected += new FTPConnectionEventHandler(OnConnected);
                        connection.ServerDirectoryChanging += new FTPDirectoryEventHandler(OnServerDirectoryChanging);
                        connection.ServerDirectoryChanged += new FTPDirectoryEventHandler(OnServerDirectoryChanged);
                        connection.Downloading += new FTPFileTransferEventHandler(OnDownloading);
                        connection.Downloaded += new FTPFileTransferEventHandler(OnDownloaded);
                        connection.Uploading += new FTPFileTransferEventHandler(OnUploading);
                        connection.Uploaded += new FTPFileTransferEventHandler(OnUploaded);
                        connection.Deleting += new FTPFileTransferEventHandler(OnDeleting);
                        connection.Deleted += new FTPFileTransferEventHandler(OnDeleted);
                        connection.Error += new ProFTPErrorEventHandler(OnError);
                    }
                }
                // This runs on every set, even an unchanged one, so the warning always matches
                // whether the connection is null.
                if (DesignMode) {
                    warningLabel.Visible = (connection == null);
                }
            }
        }

        private void OnConnecting(object b, FTPConnectionEventArgs d) {
            // Unlike the finish handlers, this sets Visible on whichever thread raises the event.
            ShowPictureBox(findPictureBox);
        }

        private void OnConnected(object b, FTPConnectionEventArgs d) {
            // BeginInvoke needs a window handle; without one the reset is skipped and the image
            // shown last stays visible.
            if (IsHandleCreated) {
                BeginInvoke(new ResetDelegate(Reset));
            }
        }

        private void OnServerDirectoryChanging(object b, FTPDirectoryEventArgs d) {
            ShowPictureBox(findPictureBox);
        }

        private void OnServerDirectoryChanged(object b, FTPDirectoryEventArgs d) {
            if (IsHandleCreated) {
                BeginInvoke(new ResetDelegate(Reset));
            }
        }

        private void OnDownloading(object b, FTPFileTransferEventArgs d) {
            ShowPictureBox(downloadPictureBox);
        }

        private void OnDownloaded(object b, FTPFileTransferEventArgs d) {
            if (IsHandleCreated) {
                BeginInvoke(new ResetDelegate(Reset));
            }
        }

        private void OnUploading(object b, FTPFileTransferEventArgs d) {
            ShowPictureBox(uploadPictureBox);
        }

        private void OnUploaded(object b, FTPFileTransferEventArgs d) {
            if (IsHandleCreated) {
                BeginInvoke(new ResetDelegate(Reset));
            }
        }

        private void OnDeleting(object b, FTPFileTransferEventArgs d) {
            ShowPictureBox(deletePictureBox);
        }

        private void OnDeleted(object b, FTPFileTransferEventArgs d) {
            if (IsHandleCreated) {
                BeginInvoke(new ResetDelegate(Reset));
            }
        }

        private void OnError(object b, ProFTPErrorEventArgs d) {
            // Logged before the handle check, so the error is recorded even when the reset cannot
            // be queued.
            log.Error("Connection Error", d.Exception);
            if (IsHandleCreated) {
                BeginInvoke(new ResetDelegate(Reset));
            }
        }

        private void ShowPictureBox(PictureBox b) {
            foreach (PictureBox pb in pictureBoxes) {
                // For example, passing uploadPictureBox shows it and hides download, find and
                // delete; null matches no box, so all four are hidden.
                pb.Visible = (pb == b);
            }
        }

        private void Reset() {
            ShowPictureBox(null);
        }

        private void HandleLoad(object b, System.EventArgs d) {
            if (DesignMode) {
                // Load checks the warning again and brings the label to the front, because it sits
                // over the picture boxes' area.
                warningLabel.Visible = (connection == null);
                warningLabel.BringToFront();
            }
        }


        private IContainer components;
        /// <summary>
        /// Holds the four picture boxes that ShowPictureBox toggles; the constructor fills it.
        /// </summary>
        private ArrayList pictureBoxes = new ArrayList();
        private PictureBox deletePictureBox;
        private PictureBox uploadPictureBox;
        private Label warningLabel;
        private ProFTPConnection connection;
        private PictureBox findPictureBox;
        private PictureBox downloadPictureBox;
        private static Logger log;
    }
}
