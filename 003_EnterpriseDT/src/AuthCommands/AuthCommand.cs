/*
 * Script command that moves a plain FTP session to explicit FTPS. It returns an error result
 * unless scriptEngine.lC5nZm6Oya() is true and the engine's protocol is FTP, then secures the
 * connection and records the new protocol on the engine.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace AuthCommands
{
	class AuthCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection connection, string command, string parameters)
		{
			if (!scriptEngine.lC5nZm6Oya())
			{
				const string message = "auth is not supported in this product";
				return new CommandResult(true, message, message);
			}
			if (scriptEngine.Protocol != FileTransferProtocol.FTP)
			{
				const string message = "auth can only be called for the ftp protocol";
				return new CommandResult(true, message, message);
			}

			// The cast throws InvalidCastException for a connection that is not a
			// SecureFTPConnection. Protocol is only changed after SecureConnection returns, so a
			// throw there leaves it at FTP.
			SecureFTPConnection parent = (SecureFTPConnection)connection;
            parent.SecureConnection();
			scriptEngine.Protocol = FileTransferProtocol.FTPSExplicit;
			return new CommandResult("auth successful", "Connection now secure");
		}

		public override string HelpMessage()
		{
			return "auth - Change from unencrypted 'plain' FTP into secure FTP. Supported options are ssl, tls, or tls-c. e.g. auth tls";
		}
	}
}
