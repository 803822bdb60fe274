/*
 * Implements the cd script command, which sets the connection's remote working directory to the
 * argument text and reports success.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
namespace ChangeDirectoryCommands
{
	internal class ChangeDirectoryCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			// The argument is used untrimmed; if the setter throws, no result is returned.
			connection.ServerDirectory = args;
			return new CommandResult("Successfully changed directory to '" + args + "'", "cd successful");
		}
		public override string HelpMessage()
		{
			return "cd - change the current remote working directory to the supplied remotedir.";
		}
	}
}
