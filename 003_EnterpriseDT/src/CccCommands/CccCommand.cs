/*
 * Script command that turns the control channel of an explicit FTPS session back to plain text. It
 * first checks scriptEngine.lC5nZm6Oya() and then that the engine's protocol is FTPSExplicit, and
 * each failed check returns an error result instead of throwing.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Net.Ftp.Script;

namespace CccCommands
{
	class CccCommand: ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection connection, string command, string parameters)
		{
			if (!scriptEngine.lC5nZm6Oya())
			{
				const string message = "ccc is not supported in this product";
				return new CommandResult(true, message, message);
			}
            if (scriptEngine.Protocol != FileTransferProtocol.FTPSExplicit)
            {
                const string message = "ccc can only be called for the ftps protocol";
                return new CommandResult(true, message, message);
            }

            // The active client is cast to SSLFTPClient, so any other client type throws here. The
            // engine's Protocol stays FTPSExplicit after the channel is cleared.
            SSLFTPClient middlewareClient = (SSLFTPClient)(connection.ActiveClient);
            middlewareClient.ClearControlChannel();
            
            return new CommandResult("ccc called successfully", "Commands now unencrypted");
		}
		public override string HelpMessage()
		{
            return "ccc - clears the control channel, setting it back to plain unencrypted text." +
                   "This can be useful when using firewalls, which need to be able to inspect the control channel to open data channel ports.";
		}
	}
}
