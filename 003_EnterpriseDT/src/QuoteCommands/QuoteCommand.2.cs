using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace QuoteCommands
{
	/// <summary>
	/// Implements the quote [cmd] command
	/// </summary>
	/// <title>Quote</title>
	/// <version>FTPScript 9.6.0</version>
	/// <syntax>quote cmd
	/// </syntax>    
	/// <output>
	/// Outputs response from server
	///
	/// ftp> quote cwd files
	/// 250-DIVERT "files/" to "files/" as real dir
	/// 250-57856 684808 683250 This is your download ratio.
	/// 250 CWD successful.
	/// 
	/// ftp> quote user anonymous 
	/// 331 Guest login ok, type your name as password. 
	/// 
	/// </output>
	class QuoteCommand:ScriptCommand
	{
        public QuoteCommand():
            base()
        {
        }
	
		/// <summary>
		/// Executes the command against the current connection
		/// </summary>
		/// <param name="parent">parent <see cref="ScriptEngine"/></param>
		/// <param name="conn">the connection to run the command against</param> 
		/// <param name="command">command name (not used)</param>
		/// <param name="remainder">the remainder of the command</param> 
		public override CommandResult Execute(ScriptEngine parent, ExFTPConnection conn, System.String command, System.String remainder)
		{
            // send command to server
            System.String msg = conn.InvokeFTPCommand(remainder, null).ReplyText;

			// return result
			return new CommandResult(msg, msg);
		}

		/// <summary>
		/// Help message for the user
		/// </summary>
		/// <returns>the help text</returns> 
		public override System.String HelpMessage()
		{
			return "quote - run the supplied command on the server.";
		}		
	}
}
