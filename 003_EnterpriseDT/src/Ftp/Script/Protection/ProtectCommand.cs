/*
 * Handles the script commands that switch an FTPS connection's data channel between encrypted and
 * unencrypted. Execute rejects the call unless scriptEngine.XtYyGOVEedf() returns true and the
 * protocol is explicit FTPS. It then picks a protection level from the command name or its
 * argument and applies it through Prot on the active client.
 */
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Net.Ftp;





using EnterpriseDT.Net.Ftp.Script;
namespace Ftp.Script.Protection
{
    class ProtectCommand : ScriptCommand
    {
        public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection ftp, string cmd, string args
        )        
        {
            if (!scriptEngine.XtYyGOVEedf())
            {
                string message = "protect is not supported in this product";
                // Every rejection path here passes true as the leading argument, while success
                // uses the two-argument constructor.
                return new CommandResult(true, message, message);
            }
            if (scriptEngine.Protocol !=
                FileTransferProtocol.FTPSExplicit)
            {
                string message = "protect can only be called for the ftps protocol";
                return new CommandResult(true, message, message);
            }
            SSLFTPDataProtectionType protectionType
                = SSLFTPDataProtectionType.Private
                ;
            // The command name alone can select the level, so 'private' needs no argument.
            // Arguments match case-insensitively, so 'P' or 'Private' both give Private.
            if (cmd.Equals("private") || args.ToUpper().Equals("private".ToUpper())
                 || args.ToUpper().Equals("p".ToUpper()))
                protectionType = SSLFTPDataProtectionType.Private
                    ;
            else if (cmd.Equals("clear") || args.ToUpper().Equals("clear".ToUpper())
                 || args.ToUpper().Equals("c".ToUpper()))
                protectionType
                    =
                    SSLFTPDataProtectionType.Clear
                    ;
            else
            {
                string message = "'" + args + "' is not 'private' or 'clear'";
                return new CommandResult(true, message, message);
            }
            // The cast is reached only after the explicit-FTPS check above has passed.
            SSLFTPClient client = (SSLFTPClient)ftp.ActiveClient;
            client.Prot(protectionType);
            // Echoes cmd, so 'prot c' reports 'prot succeeded'.
            return new CommandResult(cmd + " succeeded", cmd + " succeeded");
        }
        public override string HelpMessage()
        {
            return "protect (prot) - "
                + "Change the protection level of the data channel. Supported options are "
                + "'clear' (or 'c') to set data channels to unencrypted and "
                + " 'private' (or 'p') to set data channels to encrypted."
                + " e.g. 'protect clear' or 'prot c'."
                + " Alternatively 'private' has the same effect as 'protect private'," +
                " and 'clear' has the same effect as 'protect clear'. ";
        }
    }
}
