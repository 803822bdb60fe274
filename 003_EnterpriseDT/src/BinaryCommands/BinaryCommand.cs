/*
 * Implements the script command that switches the connection to binary transfers; the engine,
 * command and parameter arguments are ignored, and it always returns the same success result.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using System;

namespace BinaryCommands
{
	internal class BinaryCommand : ScriptCommand {
		#region Public Members

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string parameters) {
			connection.TransferType = FTPTransferType.BINARY;
			return new CommandResult("Successfully set binary mode", "Type set to binary");
		}

		public override string HelpMessage() {
			return "binary (bin)- change to binary mode transfers (for binary files, e.g. images).";
		}
		#endregion
	}
}
