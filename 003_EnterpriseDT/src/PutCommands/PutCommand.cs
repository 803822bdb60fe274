/*
 * Uploads a local file over the FTP connection. A relative local name is resolved against the
 * engine's local directory, and the remote name comes from the second argument token if there is
 * one. The command name selects whether the upload appends.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace PutCommands
{
	internal class PutCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string[] filenames = FilenameSplitter(args);
			string path = filenames[0];
			// A relative name such as data.txt with LocalDir C:\work becomes C:\work\data.txt,
			// while a rooted path is used unchanged.
			if (!System.IO.Path.IsPathRooted(path))
			{
				path = System.IO.Path.Combine(engine.LocalDir, path);
			}
			// Without a second token the remote name is the file name part of the local token.
			string remoteFilename = System.IO.Path.GetFileName(filenames[0]);
			if (filenames.Length > 1)
			{
				remoteFilename = filenames[1];
			}
			bool append = false;
			// Only the exact lowercase name append sets the flag, so put and any other spelling or
			// alias pass false to UploadFile.
			if (command == "append")
			{
				append = true;
			}
			connection.UploadFile(path, remoteFilename, append);
			return new CommandResult("Successfully uploaded " + path + " to " + remoteFilename, "Successfully uploaded file");
		}

		public override string HelpMessage()
		{
			return "put localfile [remotefile] - Upload a local file to the remote host. The localfile parameter can be a filename or the full path of a local file. If it is a filename, the current local working directory is prepended.The remotefile parameter should be a filename or a path. Not all servers support the use of a path - in this case navigate to the correct remote directory using cd. If the remotefile parameter is not supplied, the local file name will be used. ";
		}
	}
}
