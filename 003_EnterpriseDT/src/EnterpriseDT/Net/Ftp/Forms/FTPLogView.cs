/*
 * Shows log output in a message view by registering a private appender with the shared Logger.
 * Logged text is capped per line and queued under a lock. A Windows Forms timer ticks every 100
 * ms, drains the queue and passes the batch to PrintMessage. The logging level lives in the
 * appender and is exposed through LogLevel. Dispose stops the timer and unregisters the appender.
 */
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

using EnterpriseDT.Util.Debug;

namespace EnterpriseDT.Net.Ftp.Forms
{
	/// <summary>
	/// Displays log messages.
	/// </summary>
	[DefaultProperty("Connection")]
	[Obsolete("This component is no longer supported.")]
	public class FTPLogView : FTPMessageView
	{
		private System.ComponentModel.Container components = null;
		
		private LogViewAppender LogAppender;
		
		/// <summary>
		/// Any value of zero or below disables capping, so the default of -1 passes messages
		/// through unchanged.
		/// </summary>
		private int maxLineLength = -1;
		
		/// <summary>
		/// Set up text area and install into logger
		/// </summary>
		public FTPLogView()
		{
			//This call is required by the Win Form Designer.
			InitializeComponent();
			// The appender must exist before LogLevel is read or set, since that property reads
			// and writes the appender's CurrentLevel.
			LogAppender = new LogViewAppender(this);
			Logger.AddAppender(LogAppender);
		}

		#region Component Designer generated code
		
		private void InitializeComponent()
		{
			this.SuspendLayout();
			this.Name = "FTPLogView";
			this.ResumeLayout(false);
		}
		
		#endregion
		
		private class LogViewAppender : CustomLogLevelAppender, Appender
		{
			private FTPLogView panel;
			/// <summary>
			/// A Forms timer raises Tick on the UI thread, so PrintMessage runs there while Log may
			/// be called from any thread; the lock on buffer covers both sides.
			/// </summary>
			private System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
			private System.Collections.Queue buffer = new System.Collections.Queue();
			private Level level = Level.DEBUG;

			public LogViewAppender(FTPLogView panel)
			{
				this.panel = panel;
				this.timer.Interval = 100;
				this.timer.Tick += new System.EventHandler(this.callback);
				this.timer.Start();
			}
			
			public void Close()
			{
				this.timer.Stop();
				this.timer.Dispose();
			}
			
			public void Log(System.String msg)
			{
				lock (this.buffer)
				{
					this.buffer.Enqueue((System.String) cap(msg));
				}
			}
			
			/// <summary>
			/// Walks the InnerException chain and logs each exception as its own entry, with a
			/// "CAUSED BY:" entry between each pair.
			/// </summary>
			void Appender.Log(System.Exception ex)
			{
				while (ex != null)
				{
					Log(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
					ex = ex.InnerException;
					if (ex != null)
						Log("CAUSED BY:");
				}
			}
			
			private void callback(object sender, System.EventArgs ea)
			{
				// Joins every queued entry with "\n", so each tick makes at most one PrintMessage
				// call.
				lock (buffer)
				{
					if (buffer.Count > 0)
					{
						System.Text.StringBuilder sb = new System.Text.StringBuilder();
						while (buffer.Count > 0)
						{
							sb.Append(((System.String) buffer.Dequeue() + "\n"));
						}
						panel.PrintMessage(sb.ToString());
					}
				}
			}

			/// <summary>
			/// Newlines are always kept and reset the count. For example, with MaxLineLength 3,
			/// "abcdef\ngh" becomes "abc\ngh".
			/// </summary>
			private string cap(string msg)
			{
				if (panel.MaxLineLength <= 0)
					return msg;
				
				StringBuilder builder = new StringBuilder();
				int length = 0;
				foreach(char c in msg)
				{
					if (length < panel.MaxLineLength || c == '\n')
					{
						builder.Append(c);
						length++;
					}
					if (c == '\n')
						length = 0;
				}
				return builder.ToString();
			}
			
			public Level CurrentLevel
			{
				get
				{
					return this.level;
				}
				
				set
				{
					this.level = value;
				}
				
			}
		}
		
		/// <summary>
		/// Set logging level
		/// </summary>
		[Category("Behavior")]
		[Description("Logging level - all messages at or below this level will be displayed.")]
		[DefaultValue(LogLevel.Debug)]
		public LogLevel LogLevel
		{
			get 
			{
				return LogAppender.CurrentLevel.GetLevel();
			}
			
			set 
			{
				LogAppender.CurrentLevel = Level.GetLevel(value);
			}
		}

		/// <summary>
		/// Remove appender from logger on close
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				LogAppender.Close();
				Logger.RemoveAppender(LogAppender);
				
				//Let the base class do the remainder of the clean up
				base.Dispose(disposing);
			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Gets or sets the maximum line length, cutting off lines longer than
		/// this.
		/// </summary>
		/// <value>  Maximum line length.
		/// </value>
		[Category("Behavior")]
		[Description("Maximum length of lines (-1 means no maximum).")]
		[DefaultValue(-1)]
		public int MaxLineLength
		{
			get { return this.maxLineLength; }
			set { this.maxLineLength = value; }
		}
	}
}
