/*
 * Implements the script command that moves a plain FTP session to explicit FTPS: after two guard
 * checks it secures the existing connection, then switches the engine's protocol so later commands
 * see the secured mode.
 */
namespace FtpAuthCommands
{

    internal class AuthCommand : EnterpriseDT.Net.Ftp.Script.ScriptCommand
    {
        public override EnterpriseDT.Net.Ftp.Script.CommandResult Execute(EnterpriseDT.Net.Ftp.Script.ScriptEngine scriptEngine, EnterpriseDT.Net.Ftp.ExFTPConnection connection, string cmdName, string cmdArguments)
        {
            if (!scriptEngine.dxkSZ7cRbW())
            {
                string text = "auth is not supported in this product";
                return new EnterpriseDT.Net.Ftp.Script.CommandResult(true, text, text);
            }
            if (scriptEngine.Protocol != EnterpriseDT.Net.Ftp.FileTransferProtocol.FTP)
            {
                string text2 = "auth can only be called for the ftp protocol";
                return new EnterpriseDT.Net.Ftp.Script.CommandResult(true, text2, text2);
            }
            ((EnterpriseDT.Net.Ftp.SecureFTPConnection)connection).SecureConnection();
            scriptEngine.Protocol = EnterpriseDT.Net.Ftp.FileTransferProtocol.FTPSExplicit;
            return new EnterpriseDT.Net.Ftp.Script.CommandResult("auth successful", "Connection now secure");
        }

        public override string HelpMessage()
        {
            return "auth - Change from unencrypted 'plain' FTP into secure FTP. Supported options are ssl, tls, or tls-c. e.g. auth tls";
        }
    }
}
