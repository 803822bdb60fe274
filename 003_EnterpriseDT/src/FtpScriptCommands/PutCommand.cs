namespace FtpScriptCommands {
    using System.IO;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Script;

    /// <summary>
    /// Implements the put command of the scriptable FTP client
    /// </summary>
    internal class PutCommand : ScriptCommand {
        /// <summary>
        /// Execute the command. The first parameter is the resource for the local file, the
        /// second is for the remote file.
        /// </summary>
        /// <param name="engine">engine object</param>
        /// <param name="connection">FTP connection object</param>
        /// <param name="cmd">command string</param>
        /// <param name="args">arguments, i.e. everything that follows the command</param>
        /// <returns>Command result</returns>
        public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string cmd,
            string args) {
            // split local and remote resource (local may have spaces)
            string[] res = FilenameSplitter(args);

            // A relative local name is resolved against engine.LocalDir: "a.txt" with LocalDir
            // C:\data becomes C:\data\a.txt. Rooted paths are used as given.
            string localPath = res[0];
            if (!Path.IsPathRooted(localPath))
                localPath = Path.Combine(engine.LocalDir, localPath);

            // Without a second argument, the remote name is the file name part of the local
            // argument, not the resolved path.
            string remoteName = Path.GetFileName(res[0]);
            if (res.Length > 1)
                remoteName = res[1];

            // test for append
            bool append = false;
            // The append command is served by this class too; only the exact lowercase "append"
            // appends, and every other name overwrites.
            if (cmd == "append")
                append = true;

            connection.UploadFile(localPath, remoteName, append);
            CommandResult result = new CommandResult("Successfully uploaded " + localPath + " to " + remoteName,
                "Successfully uploaded file");
            return result;
        }

        /// <summary>
        /// Provide a help message for the command
        /// </summary>
        /// <returns>help message</returns>
        public override string HelpMessage() {
            return
                "put localfile [remotefile] - Upload a local file to the remote host. The localfile parameter can be a filename or the full path of a local file. If it is a filename, the current local working directory is prepended." +
                "The remotefile parameter should be a filename or a path. Not all servers support the use of a path - in this case navigate to the correct remote directory using cd. If the remotefile parameter is not supplied, the local file name will be used. ";
        }
    }
}
