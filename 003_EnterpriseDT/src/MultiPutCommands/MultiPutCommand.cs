/*
 * Implements mput. It uploads the files in the interpreter's local working directory that match
 * the wildcard into the current remote directory, using UploadMultiple.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace MultiPutCommands
{
		/// <summary>
		/// FTP script mput command
		/// </summary>
		internal class MultiPutCommand : ScriptCommand
		{
				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						// Unlike mget and mdelete, this command catches no FormatException, so any
						// exception from UploadMultiple reaches the caller unchanged.
						ftp.UploadMultiple(interpreter.LocalDir, argument);
						return new CommandResult("Successfully uploaded " + argument
								+ " + files into the current remote dir",
								"Successfully uploaded files");
				}
				
				public override string HelpMessage()
				{
						return "mput - Upload multiple local files that match the wildcard " +
								"in the current local working directory to the current" + 
								" remote working directory. Wildcards supported are '?'" +
								" for a single matching character, and '*' for multiple " +
								"matching characters.";
				}
		}
}
