/*
 * Hosts one FTP connection object in a Windows Forms window, together with the library's local and
 * remote file lists, status bar and transfer view, all bound to that same connection. The
 * constructor subscribes to the connection's events. Those handlers switch the Connect button and
 * the property grid, and send command and reply text to a list box through BeginInvoke. Global
 * Logger output goes to a nested appender that queues lines and drains them on a UI timer into the
 * debug list. Loading the form starts a connection attempt, and closing or disposing it releases
 * the connection, the event subscriptions and the appender.
 */
#region Using directives

using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Threading;
using System.Text;
using System.Diagnostics;
using System.Reflection;
using System.Drawing;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp.Forms;

#endregion

namespace FtpConnectionTester
{
	/// <summary>
	///		Form for testing an FTP connection.
	/// </summary>
	internal partial class FtpTesterForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Created once by the static constructor before first use, so every instance shares it;
		/// logConnectionInfo and the error path write through it.
		/// </summary>
		private static Logger log;
		private System.Windows.Forms.Panel buttonPanel;
		private System.Windows.Forms.Panel propertyPanel;
		private System.Windows.Forms.Splitter vertSplitter;
		private System.Windows.Forms.Panel localPanel;
		private System.Windows.Forms.PropertyGrid propertyGrid;
		private System.Windows.Forms.Button connectButton;
		private System.ComponentModel.Container components;
		private System.Windows.Forms.Panel remotePanel;
		private System.Windows.Forms.CheckBox logCheckBox;
		private System.Windows.Forms.Splitter fileListSplitter;
		/// <summary>
		/// Assigned only by the constructor that takes a connection; every child control and event
		/// subscription refers to this same instance.
		/// </summary>
		private ExFTPConnection _connection;
		private System.Windows.Forms.Splitter logSplitter;
		private System.Windows.Forms.Panel logPanel;
		protected System.Windows.Forms.TabControl LogTabs;
		protected System.Windows.Forms.TabPage CommandLogTab;
		private System.Windows.Forms.Button commandClearButton;
		private System.Windows.Forms.ListBox commandListBox;
		private System.Windows.Forms.TabPage messageLogTab;
		private System.Windows.Forms.Button clearDebugButton;
		private System.Windows.Forms.ListBox debugListBox;
		private System.Windows.Forms.TextBox clipboardTextBox;
		private System.Windows.Forms.Button closeButton;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel statusPanel;
		private FTPLocalFileList _localFileList;
		private FTPRemoteFileList _remoteFileList;
		private FTPStatusBar _statusBar;
		private FtpTransferView _traceBar;
		/// <summary>
		/// Registered with the global Logger in the constructor and removed in Dispose; while
		/// registered it receives all Logger output in the process, not only this form's.
		/// </summary>
		private ListBoxLogAppender _debugAppender;
		private System.Windows.Forms.Button debugClipboardButton;
		private System.Windows.Forms.Button commandClipboadButton;

		public FtpTesterForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// InitializeComponent must run first so the panels and list boxes exist before the child
		/// controls are added to them and the appender is bound to debugListBox.
		/// </summary>
		public FtpTesterForm(ExFTPConnection connection) 
		{
			InitializeComponent();
			
			_connection = connection;
			connection.ParentControl = this;

			// Configure the logger
			Logger.CurrentLevel = Level.ALL;
			// These Logger settings are static, so they change formatting for every logger in the
			// process, not just this form's.
			Logger.ShowClassNames = false;
			Logger.ShowTimestamp = false;

			_debugAppender = new ListBoxLogAppender(debugListBox);
			Logger.AddAppender(_debugAppender);

			_localFileList = new FTPLocalFileList();
			_localFileList.Connection = connection;
			_localFileList.Dock = DockStyle.Fill;
			localPanel.Controls.Add(_localFileList);

			_remoteFileList = new FTPRemoteFileList();
			_remoteFileList.Connection = connection;
			_remoteFileList.Dock = DockStyle.Fill;
			// The status panel is removed and added back so it sits after the file list in the
			// collection; WinForms docks from the end of the collection backwards, so the Bottom
			// strip is claimed before the Fill list takes the rest.
			remotePanel.Controls.Remove(statusPanel);
			remotePanel.Controls.Add(_remoteFileList);
			remotePanel.Controls.Add(statusPanel);

			_statusBar = new FTPStatusBar();
			_statusBar.Connection = connection;
			_statusBar.Dock = DockStyle.Fill;
			statusPanel.Controls.Add(_statusBar);

			_traceBar = new FtpTransferView();
			_traceBar.Dock = DockStyle.Fill;
			_traceBar.Connection = connection;
			panel1.Controls.Add(_traceBar);

			// The grid edits the live connection; onConnectionConnected disables it while
			// connected.
			propertyGrid.SelectedObject = connection;
			propertyGrid.CommandsVisibleIfAvailable = false;

			// Dispose removes exactly this set of handlers; removal with a fresh delegate works
			// because delegate equality compares target and method.
			connection.Connected += new FTPConnectionEventHandler(onConnectionConnected);
			connection.Closed += new FTPConnectionEventHandler(onConnectionClosed);
			connection.Error += new FTPErrorEventHandler(onConnectionError);
			connection.CommandSent += new FTPMessageHandler(onCommandSent);
			connection.ReplyReceived += new FTPMessageHandler(onReplyReceived);
			connection.ServerDirectoryChanged += new FTPDirectoryEventHandler(onServerDirectoryChanged);

			_localFileList.DirectoryChanged += new FTPDirectoryEventHandler(onClientDirectoryChanged);
			_localFileList.DeletingFile += new CancelEventHandler(onDeletingFile);
            
			_remoteFileList.DeletingFile += new CancelEventHandler(onDeletingFile);
		}

		static FtpTesterForm()
		{
			log = Logger.GetLogger("ExFTPDesignerForm");
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Dispose method called explicitly and not as a result of the Garbage 
				// Collector.  Unregister event handlers for the event fields above.
				_connection.Connected -= new FTPConnectionEventHandler(onConnectionConnected);
				_connection.Closed -= new FTPConnectionEventHandler(onConnectionClosed);
				_connection.Error -= new FTPErrorEventHandler(onConnectionError);
				_connection.CommandSent -= new FTPMessageHandler(onCommandSent);
				_connection.ReplyReceived -= new FTPMessageHandler(onReplyReceived);
				_connection.ServerDirectoryChanged -= new FTPDirectoryEventHandler(onServerDirectoryChanged);
				
				_localFileList.DirectoryChanged -= new FTPDirectoryEventHandler(onClientDirectoryChanged);
				_localFileList.DeletingFile -= new CancelEventHandler(onDeletingFile);
                
				_remoteFileList.DeletingFile -= new CancelEventHandler(onDeletingFile);

				// Stop logging
				Logger.RemoveAppender(_debugAppender);

				// Only when disposing explicitly; the finalizer path skips unhooking since the
				// other objects may already be gone.
				if (components != null) 
				{
					components.Dispose();
				}
			}

			base.Dispose(disposing);
		}

		#region Win Form Designer generated code
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
		/// </summary>
		private void InitializeComponent() 
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FtpTesterForm));
			this.buttonPanel = new System.Windows.Forms.Panel();
			this.panel1 = new System.Windows.Forms.Panel();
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
			this.commandClipboadButton = new System.Windows.Forms.Button();
			this.commandClearButton = new System.Windows.Forms.Button();
			this.commandListBox = new System.Windows.Forms.ListBox();
			this.messageLogTab = new System.Windows.Forms.TabPage();
			this.debugClipboardButton = new System.Windows.Forms.Button();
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
			this.buttonPanel.Controls.Add(this.panel1);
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
			this.panel1.Location = new System.Drawing.Point(88, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(304, 40);
			this.panel1.TabIndex = 3;
			// 
			// closeButton
			// 
			this.closeButton.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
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
			this.logCheckBox.CheckedChanged += new System.EventHandler(this.logCheckBox_CheckedChanged);
			// 
			// connectButton
			// 
			this.connectButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.connectButton.Location = new System.Drawing.Point(8, 8);
			this.connectButton.Name = "connectButton";
			this.connectButton.TabIndex = 0;
			this.connectButton.Text = "Connect";
			this.connectButton.Click += new System.EventHandler(this.connectButton_Click);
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
			this.propertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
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
			// LogTabs
			// 
			this.LogTabs.Controls.Add(this.CommandLogTab);
			this.LogTabs.Controls.Add(this.messageLogTab);
			this.LogTabs.Dock = System.Windows.Forms.DockStyle.Fill;
			this.LogTabs.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
			this.LogTabs.Location = new System.Drawing.Point(0, 0);
			this.LogTabs.Name = "tabControl";
			this.LogTabs.SelectedIndex = 0;
			this.LogTabs.Size = new System.Drawing.Size(468, 238);
			this.LogTabs.TabIndex = 0;
			// 
			// CommandLogTab
			// 
			this.CommandLogTab.Controls.Add(this.commandClipboadButton);
			this.CommandLogTab.Controls.Add(this.commandClearButton);
			this.CommandLogTab.Controls.Add(this.commandListBox);
			this.CommandLogTab.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.CommandLogTab.Location = new System.Drawing.Point(4, 22);
			this.CommandLogTab.Name = "commandLogTab";
			this.CommandLogTab.Size = new System.Drawing.Size(460, 212);
			this.CommandLogTab.TabIndex = 0;
			this.CommandLogTab.Text = "Command Log";
			// 
			// commandClipboadButton
			// 
			this.commandClipboadButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.commandClipboadButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.commandClipboadButton.Location = new System.Drawing.Point(235, 188);
			this.commandClipboadButton.Name = "commandClipboadButton";
			this.commandClipboadButton.Size = new System.Drawing.Size(107, 21);
			this.commandClipboadButton.TabIndex = 6;
			this.commandClipboadButton.Text = "Copy to Clipboard";
			this.commandClipboadButton.Click += new System.EventHandler(this.commandClipboadButton_Click);
			// 
			// commandClearButton
			// 
			this.commandClearButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.commandClearButton.Location = new System.Drawing.Point(349, 188);
			this.commandClearButton.Name = "commandClearButton";
			this.commandClearButton.Size = new System.Drawing.Size(107, 21);
			this.commandClearButton.TabIndex = 1;
			this.commandClearButton.Text = "Clear Log";
			this.commandClearButton.Click += new System.EventHandler(this.commandClearButton_Click);
			// 
			// commandListBox
			// 
			this.commandListBox.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
				| AnchorStyles.Left) 
				| AnchorStyles.Right)));
			this.commandListBox.Font = new System.Drawing.Font("Courier New", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.commandListBox.HorizontalScrollbar = true;
			this.commandListBox.ItemHeight = 14;
			this.commandListBox.Items.AddRange(new object[] {
																"Not connected to server."});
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
			this.debugClipboardButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.debugClipboardButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.debugClipboardButton.Location = new System.Drawing.Point(235, 188);
			this.debugClipboardButton.Name = "debugClipboardButton";
			this.debugClipboardButton.Size = new System.Drawing.Size(107, 21);
			this.debugClipboardButton.TabIndex = 5;
			this.debugClipboardButton.Text = "Copy to Clipboard";
			this.debugClipboardButton.Click += new System.EventHandler(this.debugClipboardButton_Click);
			// 
			// clipboardTextBox
			// 
			this.clipboardTextBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
			this.clipboardTextBox.Location = new System.Drawing.Point(52, 90);
			this.clipboardTextBox.Name = "clipboardTextBox";
			this.clipboardTextBox.TabIndex = 4;
			this.clipboardTextBox.Text = "textBox1";
			this.clipboardTextBox.Visible = false;
			// 
			// clearDebugButton
			// 
			this.clearDebugButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.clearDebugButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.clearDebugButton.Location = new System.Drawing.Point(349, 188);
			this.clearDebugButton.Name = "clearDebugButton";
			this.clearDebugButton.Size = new System.Drawing.Size(107, 21);
			this.clearDebugButton.TabIndex = 3;
			this.clearDebugButton.Text = "Clear Log";
			this.clearDebugButton.Click += new System.EventHandler(this.clearDebugButton_Click);
			// 
			// debugListBox
			// 
			this.debugListBox.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
				| AnchorStyles.Left) 
				| AnchorStyles.Right)));
			this.debugListBox.Font = new System.Drawing.Font("Courier New", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.debugListBox.HorizontalScrollbar = true;
			this.debugListBox.ItemHeight = 14;
			this.debugListBox.Items.AddRange(new object[] {
															  "Not connected to server."});
			this.debugListBox.Location = new System.Drawing.Point(0, 0);
			this.debugListBox.Name = "debugListBox";
			this.debugListBox.ScrollAlwaysVisible = true;
			this.debugListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
			this.debugListBox.Size = new System.Drawing.Size(455, 185);
			this.debugListBox.TabIndex = 2;
			// 
			// FtpTesterForm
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
			this.Closing += new System.ComponentModel.CancelEventHandler(connectionForm_Closing);
			this.Load += new EventHandler(FTPClient_Load);
			this.buttonPanel.ResumeLayout(false);
			this.propertyPanel.ResumeLayout(false);
			this.remotePanel.ResumeLayout(false);
			this.logPanel.ResumeLayout(false);
			this.LogTabs.ResumeLayout(false);
			this.CommandLogTab.ResumeLayout(false);
			this.messageLogTab.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Toggles the session: when disconnected it clears both logs, dumps the connection
		/// properties and starts an asynchronous connect; when connected it closes, unless a
		/// transfer is running.
		/// </summary>
		private void connectButton_Click(object sender, System.EventArgs e)
		{
			if (_connection.IsConnected == false)
			{
				commandListBox.Items.Clear();
				debugListBox.Items.Clear();

				logConnectionInfo();

				connectButton.Text = "Connecting";

				// Returns at once with no callback; success updates the button through the
				// Connected event and failure arrives through the Error event.
				_connection.BeginConnect(null, null);
			}
			else
			{
				if (_connection.IsTransferring == true)
				{
					MessageBox.Show(this, "Please stop the current transfer before disconnecting.", "Cannot Disconnect", MessageBoxButtons.OK, MessageBoxIcon.Stop);
				}
				else
				{
					_connection.Close();
				}
			}
		}

		/// <summary>
		/// Logs every public readable property except UserName, Password and ServerAddress, which
		/// are excluded by name. A property marked Browsable(false) is logged with its name and no
		/// value. If a getter throws InvalidOperationException("busy") through reflection, the line
		/// reads "  Prop = Error: busy", using the inner exception's message.
		/// </summary>
		private void logConnectionInfo()
		{
			log.Info("Connection Properties:");
			foreach (PropertyInfo prop in _connection.GetType().GetProperties())
			{
				if (prop.CanRead
					&& prop.Name != "UserName"
					&& prop.Name != "Password" 
					&& prop.Name != "ServerAddress")
				{
					string logMessage = "  " + prop.Name + " = ";
					try
					{
						bool browsable = true;
						// Only the first BrowsableAttribute declared directly on the property
						// counts; inherit is false.
						foreach (Attribute a in prop.GetCustomAttributes(typeof(BrowsableAttribute), false))
						{
							browsable = ((BrowsableAttribute)a).Browsable;
							break;
						}

						if (browsable)
						{
							object val = prop.GetValue(_connection, null);
							logMessage += val != null ? val.ToString() : "null";
						}
					}
					catch (System.Reflection.TargetInvocationException ex)
					{
						if (ex.InnerException != null)
						{
							logMessage += "Error: " + ex.InnerException.Message; 
						}
						else
						{
							logMessage += "Error: " + ex.Message;
						}
					}
					catch (Exception ex)
					{
						logMessage += "Error: " + ex.Message;
					}

					log.Info(logMessage);
				}
			}
		}

		/// <summary>
		/// Cancels the close while a transfer runs; otherwise drops an open connection before the
		/// form goes away.
		/// </summary>
		private void connectionForm_Closing(object sender, CancelEventArgs e)
		{
			if (_connection.IsTransferring == true)
			{
				MessageBox.Show(this, "Please stop the current transfer before closing.", "Cannot Close", MessageBoxButtons.OK, MessageBoxIcon.Stop);
				e.Cancel = true;
			}
			else if (_connection.IsConnected == true)
			{
				_connection.Close();
			}
		}
        
		/// <summary>
		/// The grid stays disabled while connected, so settings cannot be edited mid-session; the
		/// button caption tracks the reported state.
		/// </summary>
		private void onConnectionConnected(object sender, FTPConnectionEventArgs e)
		{
			propertyGrid.Enabled = !e.IsConnected;
			connectButton.Text = e.IsConnected ? "Disconnect" : "Connect";
		}

		private void onConnectionClosed(object sender, FTPConnectionEventArgs e)
		{
			propertyGrid.Enabled = true;
			connectButton.Text = "Connect";
		}

		/// <summary>
		/// The event may be raised off the UI thread, so the message box is posted with
		/// BeginInvoke, which neither blocks the raising thread nor waits for the user.
		/// </summary>
		private void onConnectionError(object sender, FTPErrorEventArgs e)
		{
			log.Debug("Error while executing " + e.SyncMethodName + ".  Calling ShowError delegate.");

			if (InvokeRequired)
			{
				BeginInvoke(new ShowErrorHandler(ShowErrorMessage), new object[] { e.Exception });
				log.Debug("ShowError delegate invoked successfully.");
			}
			else
			{
				ShowErrorMessage(e.Exception);
			}
		}

		/// <summary>
		/// Shows the Debug Log tab and reports only the innermost exception's message; the owner is
		/// null if the form is already disposed.
		/// </summary>
		private void ShowErrorMessage(Exception ex)
		{
			LogTabs.SelectedTab = messageLogTab;
			log.Debug("Showing error message-box");

			while (ex.InnerException != null)
			{
				ex = ex.InnerException;
			}

			MessageBox.Show(this.IsDisposed ? null : this, "Error: " + ex.Message + "\n\nCheck Debug Log for details.", "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
			log.Debug("Error message-box shown successfully");
		}

		private void LogCommand(string message)
		{
			commandListBox.Items.Add(message);
			// Selecting the last item scrolls it into view, and clearing the selection afterwards
			// leaves nothing highlighted.
			commandListBox.SelectedIndex = commandListBox.Items.Count - 1;
			commandListBox.SelectedIndex = -1;
		}

		private void onCommandSent(object sender, FTPMessageEventArgs e)
		{
			// Marshals the append onto the UI thread. "Command: " and "Reply:   " are both nine
			// characters, so the messages line up in the monospaced list.
			BeginInvoke(new AppendCommandHandler(LogCommand), new object[] {"Command: " + e.Message});
		}

		private void onReplyReceived(object sender, FTPMessageEventArgs e)
		{
			BeginInvoke(new AppendCommandHandler(LogCommand), new object[] {"Reply:   " + e.Message});
		}

		private void onServerDirectoryChanged(object sender, FTPDirectoryEventArgs e)
		{
		}

		private void onClientDirectoryChanged(object sender, FTPDirectoryEventArgs e)
		{
		}

		/// <summary>
		/// Shared by both file lists; the sender's selected items are listed, and answering No sets
		/// Cancel so the list skips the delete.
		/// </summary>
		private void onDeletingFile(object sender, CancelEventArgs e)
		{
			FTPFileList list = (FTPFileList) sender;
			StringBuilder message = new StringBuilder();
			message.Append("Do you want to delete the following files and/or directories?");
			foreach (FTPFileListItem file in list.SelectedFileItems)
			{
				message.Append("\n - " + file.FileInfo.Name);
			}
            
			if (MessageBox.Show(this, message.ToString(), "Deleting File", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
			{
				e.Cancel = true;
			}
		}

		private void commandClearButton_Click(object sender, System.EventArgs e)
		{
			commandListBox.Items.Clear();
		}

		private void clearDebugButton_Click(object sender, System.EventArgs e)
		{
			debugListBox.Items.Clear();
		}

		/// <summary>
		/// The check box is hidden and starts checked, so this runs only if that changes. With the
		/// designer sizes, 566 − 48 − 8 − 8 = 502; the local list gets 167 with logs shown or 251
		/// without, and the remote panel fills the rest when logs are hidden.
		/// </summary>
		private void logCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			SuspendLayout();

			logSplitter.Visible = logCheckBox.Checked;
			logPanel.Visible    = logCheckBox.Checked;
			int totalListHeight = ClientSize.Height - buttonPanel.Height - fileListSplitter.Height - logSplitter.Height;
			localPanel.Height  = logCheckBox.Checked ? totalListHeight/3 : totalListHeight/2;
			remotePanel.Dock   = logCheckBox.Checked ? DockStyle.Top : DockStyle.Fill;
			statusPanel.Dock   = logCheckBox.Checked ? DockStyle.Top : DockStyle.Bottom;

			ResumeLayout();
		}

		private void commandClipboadButton_Click(object sender, System.EventArgs e)
		{
			CopyToClipboard(commandListBox);
		}

		private void debugClipboardButton_Click(object sender, System.EventArgs e)
		{
			CopyToClipboard(debugListBox);
		}

		/// <summary>
		/// Copies the selected lines, or every line if none are selected, each followed by CRLF,
		/// through the hidden text box's Copy call.
		/// </summary>
		private void CopyToClipboard(ListBox listBox)
		{
			StringBuilder builder = new StringBuilder();
			System.Collections.ICollection items = listBox.SelectedItems.Count > 0 ? (System.Collections.ICollection)listBox.SelectedItems : listBox.Items;
			foreach (System.Object item in items)
			{
				builder.Append(item).Append("\r\n");
			}
			
			clipboardTextBox.Text = builder.ToString();
			clipboardTextBox.SelectAll();
			clipboardTextBox.Copy();
		}

		private void FTPClient_Load(object sender, System.EventArgs e)
		{
			// Reuses the button handler, so a connection attempt starts as soon as the form loads.
			connectButton_Click(sender, e);			
		}

		#region Logger Redirection Class

		private partial class ListBoxLogAppender : Appender
		{		
			/// <summary>
			/// The list box is only touched from the timer's tick, so Log itself never updates the
			/// control.
			/// </summary>
			private ListBox _listBoxDebug;
			/// <summary>
			/// A Windows Forms timer ticks on the UI thread every 100 ms; Log enables it and it
			/// stays enabled afterwards.
			/// </summary>
			private System.Windows.Forms.Timer _messageTimer = new System.Windows.Forms.Timer();
			private System.Collections.Queue _messageQueue = new System.Collections.Queue();
			private AppendLinesHandler _logDelegate;
				
			public ListBoxLogAppender(ListBox listBox)
			{
				_listBoxDebug = listBox;

				_messageTimer.Interval = 100;
				_messageTimer.Tick += new EventHandler(messageTimer_Tick);
				
				_logDelegate = new AppendLinesHandler(AppendLines);
			}

			public void Close()
			{			
			}

			#region Appender Members

			/// <summary>
			/// Callable from any thread; the queue lock orders enqueues against the tick handler's
			/// drain.
			/// </summary>
			public void Log(string message)
			{
				_messageTimer.Enabled = true;

				lock (_messageQueue)
				{
					_messageQueue.Enqueue(message);		
				}
			}

			/// <summary>
			/// Walks the inner-exception chain, logging the type, message and stack trace of each,
			/// with "CAUSED BY:" between them.
			/// </summary>
			void Appender.Log(Exception ex)
			{
				while (ex != null)
				{
					Log(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
					ex = ex.InnerException;
					if (ex != null) Log("CAUSED BY:");
				}
			}

			#endregion

			/// <summary>
			/// Empties the whole queue on each tick while holding the lock, so messages logged
			/// during the drain wait for it to finish.
			/// </summary>
			private void messageTimer_Tick(object sender, System.EventArgs e)
			{
				lock (_messageQueue)
				{
					while (_messageQueue.Count > 0)
					{
						string message = (string) _messageQueue.Dequeue();

						if (_listBoxDebug.InvokeRequired)
							_listBoxDebug.Invoke(_logDelegate, new object[]{message});
						else
							AppendLines(message);
					}
				}
			}
			
			/// <summary>
			/// Drops CR and splits on LF so each line, for example each stack-trace frame, gets its
			/// own row, then scrolls to the last row and clears the selection.
			/// </summary>
			private void AppendLines(string message)
			{
				message = message.Replace("\r", "");
				foreach (string line in message.Split('\n'))
					_listBoxDebug.Items.Add(line);

				_listBoxDebug.SelectedIndex = _listBoxDebug.Items.Count - 1;
				_listBoxDebug.SelectedIndex = -1;
			}
            		
		}

		#endregion
	}
}
