/*
 * Script command that deletes every remote file matching a wildcard pattern through one connection
 * call.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace MultiDeleteCommand
{
	/// <summary>
	/// This Command provides the ability to delete multiple remote files matching a wildcard using the 
	/// Script language.
	/// </summary>
	internal class MultiDeleteCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String command, String argument)
		{
			// An empty pattern is rejected with an error result before the server is contacted.
			if (argument.Length == 0)
			{
				string message = "mdelete requires a wildcard argument";
				return new CommandResult(true, message, message);
			}
			
			try
			{
				conn.DeleteMultipleFiles(argument);
				return new CommandResult("Successfully deleted files", "Successfully deleted files");
			}
			catch (FormatException fe)
			{
				// A malformed pattern surfaces as an FTPException with the same message, so the
				// script sees an FTP error. Other exceptions propagate unchanged.
				throw new FTPException(fe.Message);
			}
		}

		public override string HelpMessage()
		{
			return "mdelete (mdel) - delete multiple remote files that match the wildcard in the current remote working directory. "+
				"Wildcards supported are '?' for a single matching character, and '*' for multiple matching characters.";
		}
	}
}
