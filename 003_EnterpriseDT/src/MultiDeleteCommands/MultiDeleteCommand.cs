/*
 * Implements mdelete. It rejects an empty argument, then deletes every file in the current remote
 * directory that matches the wildcard, using DeleteMultipleFiles.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace MultiDeleteCommands
{
		/// <summary>
		/// FTP script mdelete command.
		/// </summary>
		internal class MultiDeleteCommand : ScriptCommand
		{
				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						// An empty argument is rejected before any server call is made.
						if (argument.Length == 0)
						{
								var error = "mdelete requires a wildcard argument";
								return new CommandResult(true, error, error);							
						}
						
						try
						{
								ftp.DeleteMultipleFiles(argument);
								return new CommandResult("Successfully deleted files"
										, "Successfully deleted files");
						}
						catch (System.FormatException e)
						{
								// A FormatException from the wildcard call is rethrown as an
								// FTPException carrying the same message. Callers therefore see
								// the same exception type as for other FTP failures.
								throw new FTPException(e.Message);
						}						
				}
				
				public override string HelpMessage()
				{
						return "mdelete (mdel) - delete multiple remote files that match the wildcard " +
								"in the current remote working directory. Wildcards supported are " +
								"'?' for a single matching character, and '*' for multiple matching " +
								"characters.";
				}				
		}
}
