/*
 * Creates a remote directory named by the script parameter, then reports its path by joining the
 * connection's current server directory and that name with one slash.
 */
using System;
using System.Text;
using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace MakeDirectoryCommands
{
	/// <summary>
	/// Script command that creates a remote directory.
	/// </summary>
	internal class MakeDirectoryCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String cmdString, String param)
		{
			conn.CreateDirectory(param);

			StringBuilder dir = new StringBuilder(conn.ServerDirectory);
			// The slash is added only when missing, so /home gives /home/new and / gives /new.
			if (!dir.ToString().EndsWith("/"))
			{
				dir.Append("/");
			}
			dir.Append(param);

			return new CommandResult("Successfully created directory \'" + dir.ToString() + "\'", dir.ToString() + " succesfully created");
		}

		public override String HelpMessage()
		{
			return "mkdir - create the remotedir directory.";
		}
	}
}
