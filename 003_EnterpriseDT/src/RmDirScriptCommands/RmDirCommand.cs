/*
 * Script command that deletes the remote directory named by its whole argument string through the
 * connection. It then reports success as a result holding a long message and a short one; its help
 * text says the directory must be empty.
 */
using System;

namespace RmDirScriptCommands
{
    internal class RmDirCommand : EnterpriseDT.Net.Ftp.Script.ScriptCommand
    {
        public override EnterpriseDT.Net.Ftp.Script.CommandResult Execute(EnterpriseDT.Net.Ftp.Script.ScriptEngine engine, 
            EnterpriseDT.Net.Ftp.ExFTPConnection connection,
            string command, string arguments)
        {
            // The argument string is used as the path unchanged; if DeleteDirectory throws, the
            // exception leaves Execute and no result is built.
            connection.DeleteDirectory(arguments);
            return new EnterpriseDT.Net.Ftp.Script.CommandResult(
                "Successfully removed directory " + arguments,
                arguments + " removed");
        }

        public override String HelpMessage()
        {
            return "rmdir remotedir - delete the remotedir directory. It must be empty.";
        }
    }
}
