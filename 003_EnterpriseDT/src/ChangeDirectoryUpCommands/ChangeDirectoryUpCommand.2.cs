/*
 * Implements the cdup script command, which moves the connection's remote working directory to its
 * parent and returns a fixed success result.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
namespace ChangeDirectoryUpCommands
{
	internal class ChangeDirectoryUpCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			// Takes no arguments, so args is ignored.
			connection.ChangeWorkingDirectoryUp();
			return new CommandResult("cdup successful", "cdup successful");
		}
		public override string HelpMessage()
		{
			return "cdup - change the current remote working directory to the parent directory.";
		}
	}
}
