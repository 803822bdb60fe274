/*
 * Script command for cd that assigns the whole parameter string to the connection's
 * ServerDirectory. The success message, which repeats the parameter, is built only after that
 * assignment returns.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace ChangeDirectoryCommands
{
	internal class ChangeDirectoryCommand : ScriptCommand {
		#region Public Members

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string parameter) {
			connection.ServerDirectory = parameter;
			return new CommandResult("Successfully changed directory to '" + parameter + "'", "cd successful");
		}

		public override string HelpMessage() {
			return "cd - change the current remote working directory to the supplied remotedir.";
		}
		#endregion
	}
}
