/*
 * Implements the rmdir script command, which deletes the named remote directory through the
 * connection and reports it removed.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
namespace RemoveDirectoryCommands
{
	internal class RemoveDirectoryCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			// The argument is used untrimmed; if the delete throws, no success result is built.
			connection.DeleteDirectory(args);
			return new CommandResult("Successfully removed directory " + args, args + " removed");
		}
		public override string HelpMessage()
		{
			return "rmdir remotedir - delete the remotedir directory. It must be empty.";
		}
	}
}
