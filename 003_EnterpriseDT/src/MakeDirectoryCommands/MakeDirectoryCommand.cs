/*
 * Implements mkdir. It creates the directory on the server, then reports its path by joining the
 * connection's current server directory and the argument with exactly one slash.
 */
using System.Text;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace MakeDirectoryCommands
{
		/// <summary>
		/// FTP script mkdir command
		/// </summary>
		internal class MakeDirectoryCommand : ScriptCommand
		{
				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						ftp.CreateDirectory(argument);

						var sb = new StringBuilder(ftp.ServerDirectory);
						// For example, "/home" plus "logs" gives "/home/logs", and "/" plus "logs"
						// gives "/logs".
						if (!sb.ToString().EndsWith("/")) sb.Append("/");
						sb.Append(argument);
								
						return new CommandResult("Successfully created directory '"
								+ sb.ToString() + "'",
								sb.ToString() + " succesfully created");
				}
				
				public override string HelpMessage()
				{
						return "mkdir - create the remotedir directory.";
				}
		}
}
