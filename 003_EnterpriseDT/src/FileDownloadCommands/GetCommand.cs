/*
 * Implements the shell's get command. It splits the argument into a remote name and an optional
 * local name, and resolves the local name against the interpreter's local working directory. It
 * then downloads the file through the supplied connection and reports both paths in the result.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace FileDownloadCommands
{
		/// <summary>
		/// FTP script shell get command
		/// </summary>
		internal class GetCommand : ScriptCommand
		{
				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, String command, String argument)
				{
						// FilenameSplitter is inherited from ScriptCommand. Element 0 is the
						// remote name and the optional element 1 is the local name.
						String[] filenames = FilenameSplitter(argument);
						String remoteFilename = filenames[0];
						// With no local name given, the default is the last segment of the remote
						// name, so "pub/data.zip" is saved as "data.zip".
						String localFilename = new System.IO.FileInfo(remoteFilename).Name;
						if (filenames.Length > 1)
						{
								localFilename = filenames[1];
						}

						// A relative local name is placed under interpreter.LocalDir, and a rooted
						// path is used unchanged.
						if (!System.IO.Path.IsPathRooted(localFilename))
						{
								localFilename = System.IO.Path.Combine(
										interpreter.LocalDir, localFilename);
						}
						
						ftp.DownloadFile(localFilename, remoteFilename);
						
						return new CommandResult("Successfully downloaded "
								+ remoteFilename + " to " + localFilename, null);						
				}
				
				public override String HelpMessage()
				{
						return "get remotefile [localfile] - download a remotefile to the" +
								" local host. The localfile parameter can be a filename " +
								"or the full path of a local file. If it is a filename," +
								" the current local working directory is prepended." +
                                "Note that the localfile parameter is optional - if not " +
                                "supplied, the downloaded file is saved in the current " +
                                "local working directory with the name of remotefile." +
								"The remotefile parameter can be a filename or a path. Not all " +
								"servers support the use of a path - in this case navigate to " +
								"the correct remote directory using cd.";
				}
		}
}
