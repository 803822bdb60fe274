/*
 * Script command that deletes the remote file named by the whole parameter string, then returns a
 * result naming that file.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace DeleteCommands
{
	internal class DeleteCommand : ScriptCommand {
		#region Public Members

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string filename) {
			// Delete file
			connection.DeleteFile(filename);
			return new CommandResult("Successfully deleted file '" + filename + "'", "Deleted " + filename);
		}

		public override string HelpMessage() {
			return "delete (del) - delete a remote file in the current remote working directory.";
		}
		#endregion
	}
}
