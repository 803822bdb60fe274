/*
 * Script command that flips the engine's Debug flag and runs without a connection.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace DebugCommands
{
	internal class DebugCommand : ScriptCommand {
		#region Public Constructors

		public DebugCommand () {
			MustBeConnected = false;
		}
		#endregion

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string parameters) {
			// The message is chosen from the old value before flipping, so if Debug was true the
			// result reads 'Debugging off'.
			string message = engine.Debug ? "Debugging off" : "Debugging on";
			engine.Debug = !engine.Debug;
			return new CommandResult(message, message);
		}

		public override string HelpMessage() {
			return "debug - switch debugging on or off.";
		}
	}
}
