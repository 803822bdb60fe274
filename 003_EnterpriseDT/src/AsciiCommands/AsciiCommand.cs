/*
 * Implements the script command that switches the connection to ASCII transfers; the engine,
 * command and parameter arguments are ignored, and it always returns the same success result.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using System;

namespace AsciiCommands
{
	internal class AsciiCommand : ScriptCommand {
		#region Public Members

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string parameters) {
			connection.TransferType = FTPTransferType.ASCII;
			return new CommandResult("Successfully set ASCII mode", "Type set to ASCII");
		}

		public override string HelpMessage() {
			return "ascii (asc) - change to ASCII mode transfers (for text files).";
		}
		#endregion
	}
}
