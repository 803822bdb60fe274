/*
 * Implements mget. It downloads the remote files in the current remote directory that match the
 * wildcard into the interpreter's local working directory, using DownloadMultiple.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace MultiGetCommands
{
		/// <summary>
		/// FTP script mget command
		/// </summary>
		internal class MultiGetCommand : ScriptCommand
		{
				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						try
						{
								// The target directory is read from interpreter.LocalDir at the
								// time of the call.
								ftp.DownloadMultiple(interpreter.LocalDir, argument);
								return new CommandResult("Successfully downloaded " + argument
									+ " + files into " + interpreter.LocalDir,
									"Successfully downloaded files");
						}
						catch (System.FormatException e)
						{
								// A FormatException from the download call is converted to an
								// FTPException with the same message.
								throw new FTPException(e.Message);
						}
				}
				
				public override string HelpMessage()
				{
						return "mget - Download multiple local files that match the wildcard " +
								"in the current remote working directory to the current" +
								" local working directory. Wildcards supported are '?' for a " +
								"single matching character, and '*' for multiple matching " +
								"characters.";
				}
		}
}
