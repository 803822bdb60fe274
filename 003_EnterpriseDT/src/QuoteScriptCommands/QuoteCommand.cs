namespace QuoteScriptCommands {
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Script;

    /// <summary>
    /// Implements the quote command of the scriptable FTP client
    /// </summary>
    internal class QuoteCommand : ScriptCommand {

        /// <summary>
        /// Execute the command, sending the arguments to the server as a raw command
        /// </summary>
        /// <param name="engine">engine object</param>
        /// <param name="connection">FTP connection object</param>
        /// <param name="cmd">command string</param>
        /// <param name="args">arguments, i.e. everything that follows the command</param>
        /// <returns>Command result</returns>
        public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string cmd,
            string args) {
            // The arguments go to the server verbatim as one raw command, and the reply text is
            // used for both result messages. Failures from the call are not caught here.
            string resp = connection.InvokeFTPCommand(args, null).ReplyText;
            CommandResult result = new CommandResult(resp, resp);
            return result;
        }

        /// <summary>
        /// Provide a help message for the command
        /// </summary>
        /// <returns>help message</returns>
        public override string HelpMessage() {
            return "quote - run the supplied command on the server.";
        }
    }
}
