/*
 * Implements ldelete, which does not need a connection. It requires exactly one filename, resolves
 * a relative name against the interpreter's local working directory, and deletes the file through
 * FileInfo.Delete.
 */
using System;
using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace LocalDeleteCommands
{
		/// <summary>
		/// FTP script local delete command
		/// </summary>
		internal class LocalDeleteCommand : ScriptCommand
		{
				public LocalDeleteCommand()
				{
						MustBeConnected = false;
				}

				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, String command, String argument)
				{
						String[] files = FilenameSplitter(argument);
						// Zero names or several names return an error result flagged true, with
						// the same text in both message slots.
						if (files.Length != 1)
						{
								String error = "A single filename or paths must be supplied";
								return new CommandResult(true, error, error);							
						}
						
						String localFilename = files[0];
						if (!Path.IsPathRooted(localFilename))
						{
								localFilename = Path.Combine(interpreter.LocalDir, localFilename);
						}
						
						FileInfo local = new FileInfo(localFilename);
						// FileInfo.Delete does not throw when the file does not exist, so the
						// success message is returned in that case too.
						local.Delete();
				
						return new CommandResult("Successfully deleted local file "
								+ localFilename, localFilename + " deleted");																														
				}
				
				public override String HelpMessage()
				{
						return "ldelete localfile (ldel) - Delete a local file. Parameter can be a path.";
				}				
		}
}
