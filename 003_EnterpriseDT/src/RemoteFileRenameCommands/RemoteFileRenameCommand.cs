/*
 * Renames a file on the server for a script. The parameter is split into names, and anything other
 * than exactly two returns an error result without contacting the server. Otherwise both names go
 * unchanged to the connection's rename call.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;


namespace RemoteFileRenameCommands
{
	/// <summary>
	/// Script command that renames a remote file.
	/// </summary>
	internal class RemoteFileRenameCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String cmdString, String param)
		{
			String[] args = FilenameSplitter(param);

			if (args.Length != 2)
			{
				String error = "Two filenames must be supplied";
				return new CommandResult(true, error, error);
			}

			conn.RenameFile(args[0], args[1]);

			return new CommandResult("Successfully renamed " + args[0] + " to " + args[1], args[0] + " renamed to " + args[1]);
		}

		public override String HelpMessage()
		{
			return "rename remotefile1 remotefile2 (ren) - Rename a remote file from remotefile1 to remotefile2.  Note that both parameters should be filenames, not full paths.";
		}
	}
}
