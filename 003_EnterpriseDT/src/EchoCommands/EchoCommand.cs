/*
 * Script command that prints the value of a script variable named as $name, without needing a
 * connection.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using System;

namespace EchoCommands
{
	internal class EchoCommand : ScriptCommand {
		#region Public Constructors

		public EchoCommand() {
			MustBeConnected = false;
		}
		#endregion

		public override CommandResult Execute (ScriptEngine engine , ExFTPConnection connection, string command, string parameters) {
			// Get variablename from command
			string varname = parameters.Trim();

			// Check that first char is a $
			if (varname.Length == 0 || varname[0] != '$') {
				// Empty input or input without a leading '$' returns this text through the
				// two-argument constructor, not the flagged form used below for unknown variables.
				return new CommandResult("Variable names must be preceded by '$'", "Variable names must be preceded by '$'");
			}
			// After trimming, input ' $user ' becomes '$user' and the lookup uses 'user'.
			varname = varname.Substring(1);

			// Try and look up variable value
			ScriptVariable v = engine.GetVariable(varname);
			// A null from GetVariable is reported as an unknown variable; otherwise the variable's
			// Value is both message and output.
			if (v == null) {
				string error = "Unknown variable '" + varname + "'";
				return new CommandResult(true, error, error);
			} else {
				return new CommandResult(v.Value, v.Value);
			}
		}

		public override string HelpMessage() {
			return "echo - print the value of the supplied variable name, which must be preceded by $, e.g. echo $user";
		}
	}
}
