/*
 * Script command for cdup that moves the remote working directory to its parent, ignores its
 * parameters and returns the same text as both message and output.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace ChangeDirectoryUpCommands
{
	internal class ChangeDirectoryUpCommand : ScriptCommand {
		#region Public Members

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string parameters) {
			connection.ChangeWorkingDirectoryUp();
			return new CommandResult("cdup successful", "cdup successful");

		}

		public override string HelpMessage() {
			return "cdup - change the current remote working directory to the parent directory.";
		}		
		#endregion
	}
}
