/*
 * Script command that deletes the named remote file and reports success. Any exception from
 * DeleteFile propagates unchanged to the caller.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace DeleteFileCommand
{
	/// <summary>
	/// DELETE command.
	/// </summary>
	internal class DeleteFileCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String command, String argument)
		{
			conn.DeleteFile(argument);
			CommandResult res = new CommandResult("Successfully deleted file '" + argument + "'", "Deleted " + argument);
			return res;
		}

		public override string HelpMessage()
		{
			return "delete (del) - delete a remote file in the current remote working directory.";
		}
	}
}
