/*
 * Shows an FTP connection's traffic as text. The Connection setter attaches two private handlers
 * to the connection's command and reply events. Each handler adds a prefix to the message, trims
 * each line to MaxLineLength and passes the result to the inherited PrintMessage. The prefixes and
 * the limit are read when each message arrives, so changing them affects only later messages.
 */
using System.ComponentModel;
using System;
using System.Text;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;

namespace EnterpriseDT.Net.Ftp.Forms
{
	/// <summary>
	/// Summary description for FTPCommandView.
	/// </summary>
	[System.ComponentModel.DefaultProperty("Connection")]
	[Obsolete("This component is no longer supported.")]
	public class FTPCommandView : FTPMessageView
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components;

		/// <summary>
		/// These defaults match the DefaultValue attributes on the CommandPrefix and ReplyPrefix
		/// properties.
		/// </summary>
		private string _commandPrefix = "Command: ";
		private string _replyPrefix = "Reply: ";

		/// <summary>
		/// Zero or any negative value turns off trimming in WrapLine.
		/// </summary>
		private int _maxLineLength = -1;

		public FTPCommandView()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Connection the view monitors.
		/// </summary>
		[System.ComponentModel.Category("Behavior")]
		[System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.All)]
		[System.ComponentModel.Description("Currently select connection.")]
		public override ExFTPConnection Connection
		{
			get
			{
				return base.Connection;
			}
			set
			{
				// Casting to object compares references, so no overloaded equality operator runs.
				// Assigning the same connection again returns here, which keeps the handlers from
				// being attached twice.
				if ((object)Connection == (object)value)
					return;
				// In design mode no handlers are attached, but the connection is still stored.
				if (!this.DesignMode)
				{
					// The handlers are detached while the old connection is still reachable
					// through the getter.
					if (Connection != null)
					{
						base.Connection.CommandSent -= new FTPMessageHandler(connection_CommandSent);
						base.Connection.ReplyReceived -= new FTPMessageHandler(connection_ReplyReceived);
					}
					if (value != null)
					{
						value.CommandSent += new FTPMessageHandler(connection_CommandSent);
						value.ReplyReceived += new FTPMessageHandler(connection_ReplyReceived);
					}
				}
				// The connection is stored only after the handlers are swapped, so the getter
				// returns the old connection up to this point.
				base.Connection = value;
			}
		}

		/// <summary>
		/// String that precedes command messages.
		/// </summary>
		[System.ComponentModel.DefaultValue("Command: ")]
		[System.ComponentModel.Description("String that precedes command messages.")]
		[System.ComponentModel.Category("Behavior")]
		public string CommandPrefix
		{
			get
			{
				return _commandPrefix;
			}
			set
			{
				_commandPrefix = value;
			}
		}

		/// <summary>
		/// String that precedes reply messages.
		/// </summary>
		[System.ComponentModel.DefaultValue("Reply: ")]
		[System.ComponentModel.Description("String that precedes reply messages.")]
		[System.ComponentModel.Category("Behavior")]
		public string ReplyPrefix
		{
			get
			{
				return _replyPrefix;
			}
			set
			{
				_replyPrefix = value;
			}
		}

		/// <summary>
		/// Maximum length of a line.
		/// </summary>
		[System.ComponentModel.DefaultValue(-1)]
		[System.ComponentModel.Category("Behavior")]
		[System.ComponentModel.Description("Maximum length of lines (-1 means no maximum).")]
		public int MaxLineLength
		{
			get { return _maxLineLength; }
			set
			{
				_maxLineLength = value;
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			//
			// FTPCommandView
			//
			this.Name = "FTPCommandView";
			this.ResumeLayout(false);
		}
		#endregion

		private void connection_CommandSent(object sender, FTPMessageEventArgs e)
		{
			PrintMessage(_commandPrefix + WrapLine(e.Message));
		}

		private void connection_ReplyReceived(object sender, FTPMessageEventArgs e)
		{
			PrintMessage(_replyPrefix + WrapLine(e.Message));
		}

		/// <summary>
		/// Keeps at most _maxLineLength characters of each line and drops the rest. A newline is
		/// always kept and restarts the count, so with a limit of 3, "ABCDE\nXY" becomes "ABC\nXY".
		/// </summary>
		private string WrapLine(string msg)
		{
			if (_maxLineLength <= 0)
				return msg;
			StringBuilder line = new StringBuilder();
			int lpos = 0;
			foreach (char c in msg)
			{
				if (lpos < _maxLineLength || c == '\n')
				{
					line.Append(c);
					lpos++;
				}
				// A newline also increments lpos above, but this reset cancels that count.
				if (c == '\n')
					lpos = 0;
			}
			return line.ToString();
		}
	}
}
