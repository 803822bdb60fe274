/*
 * Implements a script command that appends its arguments to the engine's record file as a "#
 * "-prefixed line when recording is on, and returns an error message otherwise.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace App.Ftp.Recording
{
	internal class RecordCommentCommand : ScriptCommand
	{
		public RecordCommentCommand() {
			MustBeConnected = false;
		}
		public override bool Recordable
		{
			get { return false; }
		}
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection ftp, string token, string args) {
			string error = null;
			// Write comment to record file if recording
			if (engine.Recording) {
				// Only IOException is caught and turned into error text; other exceptions
				// propagate.
				try	{ engine.WriteToRecordFile("# " + args);}
				catch (System.IO.IOException e)	{ error = "Failed to write comment: " + e.Message; }
			}
			else { error = "Commands are not being recorded - use 'record filename' to start"; }
			// Both arguments get the same string, which stays null when the comment was written.
			return new CommandResult(error, error);
		}
		public override string HelpMessage() {
			return "comment - add a comment line to the commands being recorded to file (if they are being recorded).";
		}
	}
}
