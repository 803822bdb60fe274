using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;


namespace AsciiModeCommand
{
    /// <summary>
    /// ASCII command
    /// </summary>
    internal class AsciiCommand : ScriptCommand
    {
        /// <summary>
        /// Tell the connection to change type.
        /// </summary>
        /// <param name="command">Command name</param>
        /// <param name="scriptEngine">Script engine instance</param>
        /// <param name="conn">Connection</param>
        /// <param name="argument">Command parameters (not used)</param>
        public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String command, String argument)
        {
            // The argument is ignored, so extra text after the command has no effect.
            conn.TransferType = FTPTransferType.ASCII;
            return new CommandResult("Successfully set ASCII mode",
                                     "Type set to ASCII");
        }

        public override string HelpMessage()
        {
            // The text in parentheses is the short alias shown to users.
            return "ascii (asc) - change to ASCII mode transfers (for text files).";
        }
    }
}
