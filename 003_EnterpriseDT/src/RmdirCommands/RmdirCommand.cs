/*
 * Deletes the remote directory named by the raw argument text, passed without splitting or
 * trimming, and reports that name in both result messages.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace RmdirCommands
{
	internal class RmdirCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			connection.DeleteDirectory(args);
			return new CommandResult("Successfully removed directory " + args, args + " removed");
		}

		public override string HelpMessage()
		{
			return "rmdir remotedir - delete the remotedir directory. It must be empty.";
		}
	}
}
