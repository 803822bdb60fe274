namespace QuitScriptCommands {
    using System;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Script;

    /// <summary>
    /// Implements the quit command of the scriptable FTP client
    /// </summary>
    internal class QuitCommand : ScriptCommand {

        public QuitCommand() {
            // Quit has to run without a connection, or the session-exit branch below could never
            // be reached.
            MustBeConnected = false;
        }


        /// <summary>
        /// Execute the command, taking no parameters
        /// </summary>
        /// <param name="engine">engine object</param>
        /// <param name="connection">FTP connection object</param>
        /// <param name="cmd">command string</param>
        /// <param name="args">arguments, i.e. everything that follows the command</param>
        /// <returns>Command result</returns>
        public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string cmd, string args) {
            // attempt to close connection if there is one
            CommandResult result;
            // When connected, quit closes only the connection and the shell keeps running.
            // ForceShellExit is set only when nothing is open, so a second quit ends the session.
            if (connection != null && connection.IsConnected) {
                try {
                    connection.Close();
                    result = new CommandResult("Successfully closed connection", "Closed connection");
                }
                catch (Exception) {
                    // If the normal close throws, Close(true) is tried and the result still
                    // reports the connection as closed.
                    connection.Close(true);
                    result = new CommandResult("Closed connection", "Closed connection");
                }
            }
            else {
                // just exit
                result = new CommandResult("Closing session", "Closing session");
                result.ForceShellExit = true;
            }
            return result;
        }

        /// <summary>
        /// Provide a help message for the command
        /// </summary>
        /// <returns>help message</returns>
        public override string HelpMessage() {
            return "quit (bye,close,exit) - close the current connection, or if unconnected quit the session.";
        }
    }
}
