/*
 * Script command behind dir and ls that fetches a file listing from the connection and joins its
 * entries into one text.
 */
using System.Text;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace DirectoryListCommands
{
	internal class DirectoryListCommand : ScriptCommand {
		#region Public Methods

		public override CommandResult Execute (
			ScriptEngine engine,
			ExFTPConnection parent,
			string command,
			string param)
		{
			string dirParam = param;
			bool detail = false;

			// Optionally check for detailled 'ls -l' listing
			if (command == "dir") {
				detail = true;
			} else if (command == "ls" && param != null) {
				if (param == "-l" || param == "-al") {
					detail = true;
					dirParam = "";
				}
			}

			string[] ml = parent.GetFiles(dirParam, detail);
			StringBuilder sb = new StringBuilder();

			// The newline goes only between entries, so three entries give two newlines and an
			// empty listing gives an empty string.
			for (int i = 0; i < ml.Length; i++) {
				sb.Append(ml[i]);
				if (i + 1 < ml.Length) {
					sb.Append("\n");
				}
			}
			
			return new CommandResult("Successfully listed directory '" + 
				dirParam + "'", sb.ToString());

		}

		public override string HelpMessage() {
			return "dir - print a detailed listing of the current remote directory.";
		}
		#endregion
	}
}
