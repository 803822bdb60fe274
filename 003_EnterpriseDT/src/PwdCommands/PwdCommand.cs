/*
 * Reads the remote working directory held by the connection and returns it as the result's second
 * message, with the first left null.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace PwdCommands
{
	internal class PwdCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string serverDirectory = connection.ServerDirectory;
			return new CommandResult(null, serverDirectory);
		}

		public override string HelpMessage()
		{
			return "pwd - print the current remote working directory.";
		}
	}
}
