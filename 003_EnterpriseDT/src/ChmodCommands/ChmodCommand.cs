/*
 * Script command for chmod that works only when the engine's protocol is SFTP; for any other
 * protocol it returns an error result that also carries a ScriptException.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace ChmodCommands
{
	internal class ChmodCommand : ScriptCommand {
		#region Public Members

		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string queryparams) {
			if (engine.Protocol != FileTransferProtocol.SFTP) {
				const string err = "chmod only supported for SFTP";
				return new CommandResult(true, err, err, new ScriptException(err));
			}
			
			// The first split part goes to ChangeMode as the mode and the second as the remote
			// file, which the success message also names.
			string[] qp = FilenameSplitter(queryparams); 
			((SecureFTPConnection)connection).ChangeMode(qp[0], qp[1]);
			string ret = "Successfully changed permissions on file '" + qp[1] + "'";
			return new CommandResult(ret, ret);
		}

		public override string HelpMessage() {
			return "chmod - change the permissions on a remote file.";
		}
		#endregion
	}
}
