/*
 * Script command that writes the given text as a '# ' line into the engine's record file. It runs
 * without a connection.
 */
using System.IO;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace CommentCommands
{
	internal class CommentCommand : ScriptCommand {
		#region Public Constructors

		public CommentCommand() {
			MustBeConnected = false;
		}
		#endregion

		/// <summary>
		/// False here keeps the comment command itself out of the record file; its text gets there
		/// only through WriteToRecordFile.
		/// </summary>
		public override bool Recordable {
			get { 
				return false;
			}
		}

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string parameters) {
			string message = null;
			if (engine.Recording) {
				try {
					engine.WriteToRecordFile("# " + parameters);
				}
				catch (IOException e) {
					message = "Failed to write comment: " + e.Message;
				}		
			} else {
				message = "Commands are not being recorded - use 'record filename' to start";
			}
			// message stays null after a successful write, so success returns a result with no
			// text, while an IOException or inactive recording returns an explanation.
			return new CommandResult(message, message);
		}

		public override string HelpMessage() {
			return "comment - add a comment line to the commands being recorded to file (if they are being recorded).";
		}
	}
}
