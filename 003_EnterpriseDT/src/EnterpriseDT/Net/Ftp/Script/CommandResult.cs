using System;
using SysIO = System.IO;

namespace EnterpriseDT.Net.Ftp.Script
{
	public class CommandResult
	{
		private string debug;
		private string shellOutput;
		private bool forceScriptExit;
		private bool forceShellExit;
		/// <summary>
		/// Starts empty rather than null so ServerMessageLog returns an empty string when no logs
		/// were set.
		/// </summary>
		private string[] serverMessageLogs = new string[0];
		private FTPReply lastFTPReply;
		private Exception lastException;
		
		/// <summary>
		/// Gets any debug information to be printed
		/// </summary>
		public string Debug {
			get { return debug; }
		}
		
		/// <summary>
		/// Gets any networktransfer shell output that should be printed
		/// </summary>
		public string ShellOutput {
			get { return shellOutput; }
		}
		
		/// <summary>
		/// Should script exit now?
		/// </summary>
		public bool ForceScriptExit {
			// Fixed at construction; unlike ForceShellExit it has no setter.
			get { return forceScriptExit; }
		}
		
		/// <summary>
		/// Should the shell reader exit now. This is used by the quit command.
		/// </summary>
		public bool ForceShellExit {
			get { return forceShellExit; }
			set { forceShellExit = value; }
		}
		
		/// <summary>
		/// The logs sent to the server based on the last set debug level during any sessions. NetworkTransfer PRO only!
		/// </summary>
		public string[] ServerMessageLogs {
			get { return serverMessageLogs; }
			set { serverMessageLogs = value; }
		}
		
		/// <summary>
		/// The logs sent to the server based on the last set debug level during any sessions as a string. NetworkTransfer PRO only!
		/// </summary>
		public string ServerMessageLog {
			// Joins the entries with a line break between them and none after the last, so {"a",
			// "b"} gives "a", newline, "b", and an empty array gives an empty string.
			get {
				SysIO.StringWriter s = new SysIO.StringWriter();
				try {
					for(int i = 0; i < serverMessageLogs.Length; i++) {
						s.Write(serverMessageLogs[i]);
						if( i + 1 < serverMessageLogs.Length ) {
							// don't print new lines for the last message
							s.WriteLine();
						}
					}
					return s.ToString();
				} catch (SysIO.IOException) {}
				// Reached only when writing fails; callers then get null instead of text.
				return null;
			}
		}
		
		public FTPReply LastFTPReply {
			get { return lastFTPReply; }
			set { lastFTPReply = value; }
		}
		
		public Exception LastException {
			get { return lastException; }
			set { lastException = value; }
		}
		
		public CommandResult()
		{
		}
		
		public CommandResult(string debug, string shellOutput)
		{
			this.debug = debug;
			this.shellOutput = shellOutput;
		}
		
		public CommandResult(bool forceScriptExit, string debug, string shellOutput) :
			this(debug, shellOutput)
		{
			this.forceScriptExit = forceScriptExit;
		}
		
		/// <summary>
		/// Chains through the shorter constructors, so each sets only the field it adds.
		/// </summary>
		public CommandResult(bool forceScriptExit, string debug, string shellOutput, Exception lastException) :
			this(forceScriptExit, debug, shellOutput)
		{
			this.lastException = lastException;
		}
	}
}
