/*
 * Renames a remote file, using the argument splitter's two tokens as the old and new names.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace RenameCommands
{
	internal class RenameCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string[] filenames = FilenameSplitter(args);
			// One token, or three or more, returns a result built with a leading true and the same
			// message twice, and the server is never called.
			if (filenames.Length != 2)
			{
				string error = "Two filenames must be supplied";
				return new CommandResult(true, error, error);
			}
			connection.RenameFile(filenames[0], filenames[1]);
			return new CommandResult("Successfully renamed " + filenames[0] + " to " + filenames[1], filenames[0] + " renamed to " + filenames[1]);
		}

		public override string HelpMessage()
		{
			return "rename remotefile1 remotefile2 (ren) - Rename a remote file from remotefile1 to remotefile2.  Note that both parameters should be filenames, not full paths.";
		}
	}
}
