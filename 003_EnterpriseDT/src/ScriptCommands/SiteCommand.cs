/*
 * Script command that sends the line to the server as a SITE command, or returns a not-supported
 * result when the session uses SFTP.
 */
namespace ScriptCommands {
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Script;
    using System;

    internal class SiteCommand : ScriptCommand {
        public override CommandResult Execute(ScriptEngine context, ExFTPConnection conn, string commandName, string line) {
            if (context.Protocol == FileTransferProtocol.SFTP) {
                return new CommandResult(true, "site not supported for SFTP", "site not supported for SFTP");
            }
            FTPReply reply = conn.InvokeSiteCommand(line, new string[0]);
            string result = commandName;
            // Any reply code starting with 2, such as 200, counts as success, and every other code
            // yields failed.
            result += reply.ReplyCode.StartsWith("2") ? " succeeded" : " failed";
            return new CommandResult(result, result);
        }

        public override string HelpMessage() {
            return "site - execute a SITE command on the server.";
        }

    }
}
