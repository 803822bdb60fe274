/*
 * Builds a test window around one FTP connection object: a property grid showing its settings,
 * local and remote file lists, a status bar, a transfer animation and two log tabs. The
 * constructor that takes a connection hands it to each child control and subscribes to its events,
 * and Dispose removes those same subscriptions and the log appender. The Connect button either
 * starts an asynchronous connect or closes the connection, and the Load handler calls it, so
 * connecting begins as soon as the form opens. Commands and replies reach the command log through
 * BeginInvoke, while logger output is queued by a nested appender and drained onto the debug list
 * by a timer.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Collections;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Forms;
using EnterpriseDT.Util.Debug;
using FtpAnimationControls;

namespace FtpTester
{
    
    
    [System.Obsolete("This component is no longer supported.")]
    internal class FtpTesterForm : System.Windows.Forms.Form {
        
        private System.Windows.Forms.Panel buttonPanel;
        private System.Windows.Forms.Panel propertyPanel;
        private System.Windows.Forms.Splitter vertSplitter;
        private System.Windows.Forms.Panel localPanel;
        private System.Windows.Forms.PropertyGrid propertyGrid;
        private System.Windows.Forms.Button connectButton;
        private System.ComponentModel.Container components;
        private Panel remotePanel;
        private CheckBox logCheckBox;
        private Splitter fileListSplitter;
        private ExFTPConnection connection;
        private Splitter logSplitter;
        private Panel logPanel;
        protected TabControl LogTabs;
        protected TabPage CommandLogTab;
        private Button commandClearButton;
        private ListBox commandListBox;
        private TabPage messageLogTab;
        private Button clearDebugButton;
        private ListBox debugListBox;
        private TextBox clipboardTextBox;
        private Button closeButton;
        private Panel progressPanel;
        private Panel statusPanel;
        private FTPLocalFileList localFileList;
        private FTPRemoteFileList remoteFileList;
        private FTPStatusBar statusBar;
        private FtpAnimationControl transferProgress;
        private ListBoxLogAppender appender;
        private Button debugClipboardButton;
        private Button commandClipboardButton;
        
        /// <summary>
        /// Builds only the layout; no connection, file lists, status bar, animation or log appender
        /// are created or wired here.
        /// </summary>
        public FtpTesterForm() {
            InitializeComponent();
        }
        
        public FtpTesterForm(ExFTPConnection a) {
            InitializeComponent();
            connection = a;
			a.ParentControl = this;
            // Set up logging
            Logger.CurrentLevel = Level.ALL;
            Logger.ShowClassNames = false;
            Logger.ShowTimestamp = false;
            // From here until Dispose removes it, everything the logger emits is also queued for
            // the debug list box.
            appender = new ListBoxLogAppender(debugListBox);
            Logger.AddAppender(appender);

            // Set up FTP List Controls
            localFileList = new FTPLocalFileList();
            localFileList.Connection = a;
            localFileList.Dock = System.Windows.Forms.DockStyle.Fill;
            localPanel.Controls.Add(localFileList);

            remoteFileList = new FTPRemoteFileList();
            remoteFileList.Connection = a;
            remoteFileList.Dock = System.Windows.Forms.DockStyle.Fill;
            // Re-adding the status panel after the file list puts it last in the collection, so
            // WinForms docks it first along the bottom and the filling list takes only the space
            // above it.
            remotePanel.Controls.Remove(statusPanel);
            remotePanel.Controls.Add(remoteFileList);
            remotePanel.Controls.Add(statusPanel);

            statusBar = new FTPStatusBar();
            statusBar.Connection = a;
            statusBar.Dock = System.Windows.Forms.DockStyle.Fill;
            statusPanel.Controls.Add(statusBar);

            transferProgress = new FtpAnimationControl();
            transferProgress.Dock = System.Windows.Forms.DockStyle.Fill;
            transferProgress.Connection = a;
            progressPanel.Controls.Add(transferProgress);

            // The grid edits the live connection; connection_Connected disables it while
            // connected.
            propertyGrid.SelectedObject = a;
            propertyGrid.CommandsVisibleIfAvailable = false;

            // Every subscription made here must have a matching removal in Dispose.
            a.Connected += connection_Connected;
            a.Closed += connection_Closed;
            a.Error += connection_Error;
            a.CommandSent += connection_CommandSent;
            a.ReplyReceived += connection_ReplyReceived;
			a.ServerDirectoryChanged += connection_ServerDirectoryChanged;
			localFileList.DirectoryChanged += localFileList_DirectoryChanged;
			localFileList.DeletingFile += fileList_DeletingFile;
			remoteFileList.DeletingFile += fileList_DeletingFile;
        }

        /// <summary>
        /// Unhooks exactly the handlers added by the connection constructor, so the connection and
        /// file lists stop calling into a disposed form.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
				connection.Connected -= connection_Connected;
				connection.Closed -= connection_Closed;
				connection.Error -= connection_Error;
				connection.CommandSent -= connection_CommandSent;
				connection.ReplyReceived -= connection_ReplyReceived;
				connection.ServerDirectoryChanged -= connection_ServerDirectoryChanged;
				localFileList.DirectoryChanged -= localFileList_DirectoryChanged;
				localFileList.DeletingFile -= fileList_DeletingFile;
				remoteFileList.DeletingFile -= fileList_DeletingFile;

                // Removing the appender stops logger output from being queued for this form's list
                // box.
                Logger.RemoveAppender(appender);

                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The form's docked controls are added from logPanel down to buttonPanel; WinForms docks
        /// the last added first, so buttonPanel takes the bottom strip, propertyPanel the left, the
        /// local panel, splitters and remote panel stack from the top, and logPanel fills what is
        /// left. The property panel, vertical splitter and log check box start hidden.
        /// </summary>
        private void InitializeComponent() {
            System.Resources.ResourceManager resources =
                new System.Resources.ResourceManager(typeof(FtpTesterForm));
            this.buttonPanel = new System.Windows.Forms.Panel();
			this.progressPanel = new Panel();
            this.closeButton = new System.Windows.Forms.Button();
            this.logCheckBox = new System.Windows.Forms.CheckBox();
            this.connectButton = new System.Windows.Forms.Button();
			this.propertyPanel = new System.Windows.Forms.Panel();
            this.propertyGrid = new System.Windows.Forms.PropertyGrid();
            this.vertSplitter = new System.Windows.Forms.Splitter();
            this.localPanel = new System.Windows.Forms.Panel();
            this.fileListSplitter = new System.Windows.Forms.Splitter();
            this.remotePanel = new System.Windows.Forms.Panel();
            this.statusPanel = new System.Windows.Forms.Panel();
            this.logSplitter = new System.Windows.Forms.Splitter();
            this.logPanel = new System.Windows.Forms.Panel();
            this.LogTabs = new System.Windows.Forms.TabControl();
            this.CommandLogTab = new System.Windows.Forms.TabPage();
			this.commandClipboardButton = new Button();
            this.commandClearButton = new System.Windows.Forms.Button();
            this.commandListBox = new System.Windows.Forms.ListBox();
            this.messageLogTab = new System.Windows.Forms.TabPage();
			this.debugClipboardButton = new Button();
            this.clipboardTextBox = new System.Windows.Forms.TextBox();
            this.clearDebugButton = new System.Windows.Forms.Button();
            this.debugListBox = new System.Windows.Forms.ListBox();
            this.buttonPanel.SuspendLayout();
			this.propertyPanel.SuspendLayout();
			this.remotePanel.SuspendLayout();
            this.logPanel.SuspendLayout();
			this.LogTabs.SuspendLayout();
            this.CommandLogTab.SuspendLayout();
            this.messageLogTab.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonPanel
            // 
            this.buttonPanel.Controls.Add(this.progressPanel);
            this.buttonPanel.Controls.Add(this.closeButton);
            this.buttonPanel.Controls.Add(this.logCheckBox);
            this.buttonPanel.Controls.Add(this.connectButton);
            this.buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.buttonPanel.Location = new System.Drawing.Point(10, 518);
            this.buttonPanel.Name = "buttonPanel";
            this.buttonPanel.Size = new System.Drawing.Size(620, 48);
            this.buttonPanel.TabIndex = 0;
			// 
			// panel1
			// 
			this.progressPanel.Location = new System.Drawing.Point(88, 0);
			this.progressPanel.Name = "panel1";
			this.progressPanel.Size = new System.Drawing.Size(304, 40);
			this.progressPanel.TabIndex = 3;
            // 
            // closeButton
            // 
            this.closeButton.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
            this.closeButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.closeButton.Location = new System.Drawing.Point(532, 8);
            this.closeButton.Name = "closeButton";
            this.closeButton.TabIndex = 2;
            this.closeButton.Text = "&Close";
            // 
            // logCheckBox
            // 
            this.logCheckBox.Checked = true;
            this.logCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.logCheckBox.Location = new System.Drawing.Point(424, 8);
            this.logCheckBox.Name = "logCheckBox";
            this.logCheckBox.TabIndex = 1;
            this.logCheckBox.Text = "Show Logs";
            this.logCheckBox.Visible = false;
            this.logCheckBox.CheckedChanged += this.logCheckBox_CheckedChanged;
            // 
            // connectButton
            // 
            this.connectButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.connectButton.Location = new System.Drawing.Point(8, 8);
            this.connectButton.Name = "connectButton";
            this.connectButton.TabIndex = 0;
            this.connectButton.Text = "Connect";
            this.connectButton.Click += this.connectButton_Click;
			// 
			// propertyPanel
			// 
			this.propertyPanel.Controls.Add(this.propertyGrid);
			this.propertyPanel.Dock = System.Windows.Forms.DockStyle.Left;
			this.propertyPanel.Location = new System.Drawing.Point(10, 10);
			this.propertyPanel.Name = "propertyPanel";
			this.propertyPanel.Size = new System.Drawing.Size(144, 508);
			this.propertyPanel.TabIndex = 1;
			this.propertyPanel.Visible = false;
            // 
            // propertyGrid
            // 
            this.propertyGrid.CommandsVisibleIfAvailable = true;
			this.propertyGrid.Dock = DockStyle.Fill;
			this.propertyGrid.LargeButtons = false;
			this.propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propertyGrid.Location = new System.Drawing.Point(0, 0);
			this.propertyGrid.Name = "propertyGrid";
			this.propertyGrid.Size = new System.Drawing.Size(144, 508);
			this.propertyGrid.TabIndex = 0;
			this.propertyGrid.Text = "propertyGrid1";
			this.propertyGrid.ToolbarVisible = false;
			this.propertyGrid.ViewBackColor = System.Drawing.SystemColors.Window;
			this.propertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
            // 
            // vertSplitter
            // 
            this.vertSplitter.Location = new System.Drawing.Point(154, 10);
            this.vertSplitter.Name = "vertSplitter";
            this.vertSplitter.Size = new System.Drawing.Size(8, 508);
            this.vertSplitter.TabIndex = 2;
            this.vertSplitter.TabStop = false;
            this.vertSplitter.Visible = false;
            // 
            // localPanel
            // 
            this.localPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.localPanel.Location = new System.Drawing.Point(162, 10);
            this.localPanel.Name = "localPanel";
            this.localPanel.Size = new System.Drawing.Size(468, 128);
            this.localPanel.TabIndex = 3;
            // 
            // fileListSplitter
            // 
            this.fileListSplitter.Dock = System.Windows.Forms.DockStyle.Top;
            this.fileListSplitter.Location = new System.Drawing.Point(162, 138);
            this.fileListSplitter.Name = "fileListSplitter";
            this.fileListSplitter.Size = new System.Drawing.Size(468, 8);
            this.fileListSplitter.TabIndex = 4;
            this.fileListSplitter.TabStop = false;
			// 
			// remotePanel
			// 
			this.remotePanel.Controls.Add(this.statusPanel);
			this.remotePanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.remotePanel.Location = new System.Drawing.Point(162, 146);
			this.remotePanel.Name = "remotePanel";
			this.remotePanel.Size = new System.Drawing.Size(468, 126);
			this.remotePanel.TabIndex = 8;
			// 
			// statusPanel
			// 
			this.statusPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.statusPanel.Location = new System.Drawing.Point(0, 110);
			this.statusPanel.Name = "statusPanel";
			this.statusPanel.Size = new System.Drawing.Size(468, 16);
			this.statusPanel.TabIndex = 11;
            // 
            // logSplitter
            // 
            this.logSplitter.Dock = System.Windows.Forms.DockStyle.Top;
            this.logSplitter.Location = new System.Drawing.Point(162, 272);
            this.logSplitter.Name = "logSplitter";
            this.logSplitter.Size = new System.Drawing.Size(468, 8);
            this.logSplitter.TabIndex = 11;
            this.logSplitter.TabStop = false;
            // 
            // logPanel
            // 
            this.logPanel.Controls.Add(this.LogTabs);
            this.logPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.logPanel.Location = new System.Drawing.Point(162, 280);
            this.logPanel.Name = "logPanel";
            this.logPanel.Size = new System.Drawing.Size(468, 238);
            this.logPanel.TabIndex = 12;
            // 
            // tabControl
            // 
            this.LogTabs.Controls.Add(this.CommandLogTab);
            this.LogTabs.Controls.Add(this.messageLogTab);
            this.LogTabs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.LogTabs.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, (System.Drawing.FontStyle.Bold), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LogTabs.Location = new System.Drawing.Point(0, 0);
            this.LogTabs.Name = "tabControl";
            this.LogTabs.SelectedIndex = 0;
            this.LogTabs.Size = new System.Drawing.Size(468, 238);
            this.LogTabs.TabIndex = 0;
            // 
            // commandLogTab
            // 
            this.CommandLogTab.Controls.Add(this.commandClipboardButton);
            this.CommandLogTab.Controls.Add(this.commandClearButton);
            this.CommandLogTab.Controls.Add(this.commandListBox);
            this.CommandLogTab.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CommandLogTab.Location = new System.Drawing.Point(4, 22);
            this.CommandLogTab.Name = "commandLogTab";
            this.CommandLogTab.Size = new System.Drawing.Size(460, 212);
            this.CommandLogTab.TabIndex = 0;
            this.CommandLogTab.Text = "Command Log";
			// 
			// commandClipboadButton
			// 
			this.commandClipboardButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.commandClipboardButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, (System.Drawing.FontStyle.Regular), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.commandClipboardButton.Location = new System.Drawing.Point(235, 188);
			this.commandClipboardButton.Name = "commandClipboadButton";
			this.commandClipboardButton.Size = new System.Drawing.Size(107, 21);
			this.commandClipboardButton.TabIndex = 6;
			this.commandClipboardButton.Text = "Copy to Clipboard";
			this.commandClipboardButton.Click += new System.EventHandler(this.commandClipboardButton_Click);
            // 
            // commandClearButton
            // 
            this.commandClearButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.commandClearButton.Location = new System.Drawing.Point(349, 188);
            this.commandClearButton.Name = "commandClearButton";
            this.commandClearButton.Size = new System.Drawing.Size(107, 21);
            this.commandClearButton.TabIndex = 1;
            this.commandClearButton.Text = "Clear Log";
            this.commandClearButton.Click += new System.EventHandler(this.commandClearButton_Click);
            // 
            // commandListBox
            // 
            this.commandListBox.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.commandListBox.Font = new System.Drawing.Font("Courier New", 8.25F, (System.Drawing.FontStyle.Regular), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.commandListBox.HorizontalScrollbar = true;
            this.commandListBox.ItemHeight = 14;
            this.commandListBox.Items.AddRange(new object[] { "Not connected to server."});
            this.commandListBox.Location = new System.Drawing.Point(0, 0);
            this.commandListBox.Name = "commandListBox";
            this.commandListBox.ScrollAlwaysVisible = true;
            this.commandListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.commandListBox.Size = new System.Drawing.Size(455, 172);
            this.commandListBox.TabIndex = 0;
            // 
            // messageLogTab
            // 
            this.messageLogTab.Controls.Add(this.debugClipboardButton);
            this.messageLogTab.Controls.Add(this.clipboardTextBox);
            this.messageLogTab.Controls.Add(this.clearDebugButton);
            this.messageLogTab.Controls.Add(this.debugListBox);
            this.messageLogTab.Location = new System.Drawing.Point(4, 22);
            this.messageLogTab.Name = "messageLogTab";
            this.messageLogTab.Size = new System.Drawing.Size(460, 212);
            this.messageLogTab.TabIndex = 1;
            this.messageLogTab.Text = "Debug Log";
            this.messageLogTab.Visible = false;
			// 
			// debugClipboardButton
			// 
			this.debugClipboardButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.debugClipboardButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.debugClipboardButton.Location = new System.Drawing.Point(235, 188);
			this.debugClipboardButton.Name = "debugClipboardButton";
			this.debugClipboardButton.Size = new System.Drawing.Size(107, 21);
			this.debugClipboardButton.TabIndex = 5;
			this.debugClipboardButton.Text = "Copy to Clipboard";
			this.debugClipboardButton.Click += new System.EventHandler(this.debugClipboardButton_Click);
            // 
            // clipboardTextBox
            // 
            this.clipboardTextBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, (System.Drawing.FontStyle.Bold), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.clipboardTextBox.Location = new System.Drawing.Point(52, 90);
            this.clipboardTextBox.Name = "clipboardTextBox";
            this.clipboardTextBox.TabIndex = 4;
            this.clipboardTextBox.Text = "textBox1";
            this.clipboardTextBox.Visible = false;
            // 
            // clearDebugButton
            // 
            this.clearDebugButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.clearDebugButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.clearDebugButton.Location = new System.Drawing.Point(349, 188);
            this.clearDebugButton.Name = "clearDebugButton";
            this.clearDebugButton.Size = new System.Drawing.Size(107, 21);
            this.clearDebugButton.TabIndex = 3;
            this.clearDebugButton.Text = "Clear Log";
            this.clearDebugButton.Click += new System.EventHandler(this.clearDebugButton_Click);
            // 
            // debugListBox
            // 
            this.debugListBox.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.debugListBox.Font = new System.Drawing.Font("Courier New", 8.25F, (System.Drawing.FontStyle.Regular), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.debugListBox.HorizontalScrollbar = true;
            this.debugListBox.ItemHeight = 14;
            this.debugListBox.Items.AddRange(new object[] { "Not connected to server."});
            this.debugListBox.Location = new System.Drawing.Point(0, 0);
            this.debugListBox.Name = "debugListBox";
            this.debugListBox.ScrollAlwaysVisible = true;
            this.debugListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.debugListBox.Size = new System.Drawing.Size(455, 185);
            this.debugListBox.TabIndex = 2;
            // 
            // ExFTPDesignerForm
            // 
            this.AcceptButton = this.closeButton;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(640, 566);
			this.Controls.Add(this.logPanel);
			this.Controls.Add(this.logSplitter);
			this.Controls.Add(this.remotePanel);
			this.Controls.Add(this.fileListSplitter);
			this.Controls.Add(this.localPanel);
			this.Controls.Add(this.vertSplitter);
			this.Controls.Add(this.propertyPanel);
			this.Controls.Add(this.buttonPanel);
            this.DockPadding.Left = 10;
            this.DockPadding.Right = 10;
            this.DockPadding.Top = 10;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimizeBox = false;
            this.Name = "ExFTPDesignerForm";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "SecureFTPConnection Tester";
            this.Closing += this.FtpTesterForm_Closing;
            this.Load += this.FtpTesterForm_Load;
            this.buttonPanel.ResumeLayout(false);
			this.propertyPanel.ResumeLayout(false);
			this.remotePanel.ResumeLayout(false);
            this.logPanel.ResumeLayout(false);
			this.LogTabs.ResumeLayout(false);
            this.CommandLogTab.ResumeLayout(false);
            this.messageLogTab.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        
        /// <summary>
        /// Handles three states: not connected clears both logs, logs the settings and starts
        /// connecting; connected and transferring refuses with a message; otherwise the connection
        /// is closed. The interim "Connecting" text is replaced by connection_Connected or
        /// connection_Closed.
        /// </summary>
        private void connectButton_Click(object a, System.EventArgs b) {
            if (!connection.IsConnected) {
                // Clear message logs
                commandListBox.Items.Clear();
                debugListBox.Items.Clear();

                // Log connection properties
                LogConnectionProperties();

                // Start connecting
                connectButton.Text = "Connecting";
                // BeginConnect returns at once with no callback; the outcome comes back through
                // the Connected or Error event.
                connection.BeginConnect(null, null);
            } else if (connection.IsTransferring) {
                MessageBox.Show(this, "Please stop the current transfer before disconnecting.", "Cannot Disconnect", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            else {
                // Close connection
                connection.Close();
            }
        }

        /// <summary>
        /// Uses reflection over the public properties of the connection's runtime type, writing
        /// each as "  Name = value" to the log.
        /// </summary>
        private void LogConnectionProperties() {
            log.Info("Connection Properties:");
            PropertyInfo[] t = connection.GetType().GetProperties();
            foreach (PropertyInfo pi in t) {
                // UserName, Password and ServerAddress are skipped so their values never reach the
                // logs.
                if (pi.CanRead && pi.Name != "UserName" && pi.Name != "Password" && pi.Name != "ServerAddress") {
                    string s = "  " + pi.Name + " = ";
                    try {
                        bool browsable = true;
                        // Only the first BrowsableAttribute is consulted; a property marked
                        // Browsable(false) is logged with its name but no value, and one without
                        // the attribute counts as browsable.
                        object[] attributes = pi.GetCustomAttributes(typeof(BrowsableAttribute), false);
                        for (int i = 0; i < attributes.Length; i++) {
                            browsable = ((BrowsableAttribute)attributes[i]).Browsable;
                            break;
                        }
                        if (browsable) {
                            object ob = pi.GetValue(connection,  new object[0]);
                            s += (ob != null) ? ob.ToString() : "null";
                        }
                    } catch (TargetInvocationException e) {
                        if (e.InnerException != null) {
                            s += "Error: " + e.InnerException.Message;
                        } else {
                            s += "Error: " + e.Message;
                        }
                    } catch (Exception e) {
                        s += "Error: " + e.Message;
                    }
                    
                    log.Info(s);
                }
            }
        }

        /// <summary>
        /// Cancels the close while a transfer runs; otherwise closes a still-open connection before
        /// the form goes.
        /// </summary>
        private void FtpTesterForm_Closing(object a, System.ComponentModel.CancelEventArgs b) {
            if (connection.IsTransferring) {
                MessageBox.Show(this, "Please stop the current transfer before closing.", "Cannot Close", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                b.Cancel = true;
            } else if (connection.IsConnected) {
                connection.Close();
            }
        }
        
        /// <summary>
        /// The event carries its own IsConnected flag, so a failed attempt that still raises
        /// Connected resets the button to "Connect" and re-enables the grid.
        /// </summary>
        private void connection_Connected(object a, FTPConnectionEventArgs b) {
            propertyGrid.Enabled = !b.IsConnected;
            connectButton.Text = b.IsConnected ? "Disconnect" : "Connect";
        }
        
        private void connection_Closed(object a, FTPConnectionEventArgs b) {
            propertyGrid.Enabled = true;
            connectButton.Text = "Connect";
        }

        /// <summary>
        /// The event may be raised off the UI thread; BeginInvoke queues ShowError there without
        /// blocking the raiser, and on the UI thread it is called directly.
        /// </summary>
        private void connection_Error(object a, FTPErrorEventArgs b) {
            log.Debug("Error while executing " + b.SyncMethodName + ".  Calling ShowError delegate.");
            if (InvokeRequired) {
                BeginInvoke(new ErrorDisplayHandler(ShowError), new object[] { b.Exception });
                log.Debug("ShowError delegate invoked successfully.");
            } else {
                ShowError(b.Exception);
            }
        }

        /// <summary>
        /// Walks down to the innermost exception so the box shows the deepest cause, and selects
        /// the Debug Log tab so the logged details are in view after the box closes.
        /// </summary>
        private void ShowError(Exception a) {
            LogTabs.SelectedTab = messageLogTab;
            log.Debug("Showing error message-box");
            while (a.InnerException != null) {
                a = a.InnerException;
            }
            // If the form was disposed before the queued call ran, the box is shown without an
            // owner.
            MessageBox.Show(IsDisposed ? null : this, "Error: " + a.Message + "\n\nCheck Debug Log for details.", "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            log.Debug("Error message-box shown successfully");
        }
        
        /// <summary>
        /// Selecting the last item and then clearing the selection scrolls the list to the newest
        /// line without leaving it highlighted.
        /// </summary>
        private void AddToCommandList(string b) {
            commandListBox.Items.Add(b);
            commandListBox.SelectedIndex = commandListBox.Items.Count-1;
            commandListBox.SelectedIndex = -1;
        }
        
        /// <summary>
        /// BeginInvoke is used unconditionally, so the line is always added on the UI thread;
        /// "Command: " and "Reply:   " are both nine characters, keeping messages aligned.
        /// </summary>
        private void connection_CommandSent(object a, FTPMessageEventArgs b) {
            BeginInvoke(new ListAddHandler(AddToCommandList), new object[] { "Command: " + b.Message });
        }


        private void connection_ReplyReceived(object a, FTPMessageEventArgs b) {
            BeginInvoke(new ListAddHandler(AddToCommandList), new object[] { "Reply:   " + b.Message });
        }

        private void connection_ServerDirectoryChanged(object a, FTPDirectoryEventArgs b) {
        }

        private void localFileList_DirectoryChanged(object a, FTPDirectoryEventArgs b) {
        }

        /// <summary>
        /// The sender must be an FTPFileList; every selected item's name is listed, and answering
        /// No sets Cancel so nothing is deleted.
        /// </summary>
        private void fileList_DeletingFile(object a, CancelEventArgs b) {
            FTPFileList list = (FTPFileList) a;
            StringBuilder  sb = new StringBuilder();
            sb.Append("Do you want to delete the following files and/or directories?");
            foreach (FTPFileListItem fi in list.SelectedFileItems) {
                sb.Append("\n - " + fi.FileInfo.Name);
            }
            if (MessageBox.Show(this, sb.ToString(), "Deleting File", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No) {
                b.Cancel = true;
            }
        }

        private void commandClearButton_Click(object a, System.EventArgs b) {
            commandListBox.Items.Clear();
        }

        private void clearDebugButton_Click(object a, System.EventArgs b) {
            debugListBox.Items.Clear();
        }

        /// <summary>
        /// x is the height shared by the two file lists. With the designed sizes, 566 - 48 - 8 - 8
        /// = 502, so the local panel gets 167 (integer 502/3) with logs shown and 251 without,
        /// where the remote panel then fills the rest.
        /// </summary>
        private void logCheckBox_CheckedChanged(object a, System.EventArgs b) {
            SuspendLayout();
            logSplitter.Visible = logCheckBox.Checked;
            logPanel.Visible = logCheckBox.Checked;
            int x= ClientSize.Height-buttonPanel.Height-fileListSplitter.Height-logSplitter.Height;
            localPanel.Height = (logCheckBox.Checked?x/3:x/2);
            remotePanel.Dock = (logCheckBox.Checked?DockStyle.Top:DockStyle.Fill);
            statusPanel.Dock = (logCheckBox.Checked?DockStyle.Top:DockStyle.Bottom);
            ResumeLayout();
        }

        private void commandClipboardButton_Click(object a, System.EventArgs b) {
            CopyToClipboard(commandListBox);
        }

        private void debugClipboardButton_Click(object a, System.EventArgs b) {
            CopyToClipboard(debugListBox);
        }

        /// <summary>
        /// Copies the selected lines, or every line when none is selected, each ending in CRLF,
        /// through the hidden text box's Copy. Each item is cast to string, so the lists must hold
        /// only strings.
        /// </summary>
        private void CopyToClipboard(ListBox a) {
            StringBuilder sb = new StringBuilder();

            ICollection v = a.SelectedItems.Count > 0 ? a.SelectedItems : a.Items;
            foreach (string s in v) {
                sb.Append(s).Append("\r\n");
            }
            clipboardTextBox.Text = sb.ToString();
            clipboardTextBox.SelectAll();
            clipboardTextBox.Copy();
        }

        /// <summary>
        /// Calling the Connect handler here makes opening the form start a connection attempt.
        /// </summary>
        private void FtpTesterForm_Load(object a, System.EventArgs b) {
            connectButton_Click(a, b);
        }

        /// <summary>
        /// Bridges the logger to a list box: Log may run on any thread and only enqueues under a
        /// lock, while the Forms timer ticks every 100 ms and drains the queue into the list.
        /// </summary>
        private class ListBoxLogAppender : EnterpriseDT.Util.Debug.Appender {
            private ListBox listBox;
            private AppendLineHandler appendLineHandler;

            private System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
            private Queue queue = new Queue();

            public ListBoxLogAppender(ListBox a) {
                listBox = a;
                timer.Interval = 100;
                timer.Tick += timer_Tick;
                appendLineHandler = AppendLine;
            }

            public void Close() {
            }

            public void Log(string s) {
                // The first message enables the timer; it stays enabled, and later ticks with an
                // empty queue do nothing.
                timer.Enabled = true;
                lock (queue) {
                    queue.Enqueue(s);
                }
            }

            /// <summary>
            /// Logs each exception in the chain, outermost first, with a "CAUSED BY:" line between
            /// them; AppendLine later splits the stack traces into separate items.
            /// </summary>
            void Appender.Log(Exception e) {
                while (e != null) {
                    Log(e.GetType().FullName + ": " + e.Message + "\n" + e.StackTrace);
                    e = e.InnerException;
                    if (e != null) {
                        Log("CAUSED BY:");
                    }
                }
            }

            private void timer_Tick(object a, System.EventArgs b) {
                lock (queue) {
                    while (queue.Count > 0) {
                        string c = (string)queue.Dequeue();
                        // Invoke marshals the add to the list box's thread if the tick runs
                        // elsewhere; otherwise the line is added directly.
                        if (listBox.InvokeRequired) {
                            listBox.Invoke(appendLineHandler, new object[] {c});
                        } else {
                            AppendLine(c);
                        }
                    }
                }
            }

            /// <summary>
            /// Strips CR and splits on LF so each line becomes its own item, e.g. "A\r\nB" gives
            /// "A" and "B"; the same select-then-clear step then scrolls to the end.
            /// </summary>
            private void AppendLine(string message) {
                message = message.Replace("\r", "");
                string[] m = message.Split('\n');
                foreach (string s in m) {
                    listBox.Items.Add(s);
                }
                listBox.SelectedIndex = listBox.Items.Count-1;
                listBox.SelectedIndex = -1;
            }

            private delegate void AppendLineHandler(string message);
        }


        /// <summary>
        /// Static logger for this form's messages; its Info and Debug output goes through the same
        /// Logger whose appender feeds the debug list.
        /// </summary>
        private static EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("ExFTPDesignerForm");

        /// <summary>
        /// Matches ShowError so it can be passed to BeginInvoke.
        /// </summary>
        private delegate void ErrorDisplayHandler(Exception e);

        /// <summary>
        /// Matches AddToCommandList so it can be passed to BeginInvoke.
        /// </summary>
        private delegate void ListAddHandler(string message);
    }
}
