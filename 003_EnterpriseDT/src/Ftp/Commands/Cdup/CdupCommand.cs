/*
 * A script command that moves the remote working directory to its parent and reports success with
 * fixed text.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
namespace Ftp.Commands.Cdup
{
	internal class CdupCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptengine, ExFTPConnection exFTPConnection, string command, string args)
		{
			exFTPConnection.ChangeWorkingDirectoryUp();
			return new CommandResult("cdup successful", "cdup successful");
		}
		public override string HelpMessage()
		{
			return "cdup - change the current remote working directory to the parent directory.";
		}
	}
}
