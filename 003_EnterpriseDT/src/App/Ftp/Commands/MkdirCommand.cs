using System;
using System.Text;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace App.Ftp.Commands
{
	/// <summary>
	/// Script command that creates a remote directory.
	/// </summary>
	internal class MkdirCommand : ScriptCommand
	{
	    /// <summary>
		/// Executes this ScriptCommand.
		/// </summary>
		/// <param name="engine"></param>
		/// <param name="connection"></param>
		/// <param name="command">The command string supplied by the user.</param>
		/// <param name="remoteDir"></param>
		/// <returns></returns>
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection,
            string command, string remoteDir)
		{
			// The path is built only after CreateDirectory returns, so a throw here skips the
			// success result.
			connection.CreateDirectory(remoteDir);
			
			StringBuilder sb = new StringBuilder(connection.ServerDirectory);
			
			// Adds a separator only when one is missing, so "/" with "docs" gives "/docs" and
			// "/home" gives "/home/docs".
			if (!sb.ToString().EndsWith("/"))
			{
				sb.Append("/");
			}

			sb.Append(remoteDir);
			
			return new CommandResult("Successfully created directory '" + sb +
				"'", sb + " succesfully created");

		}

		/// <summary>
		/// Returns the short help message for this command.
		/// </summary>
		/// <returns></returns>
		public override string HelpMessage()
		{
			return "mkdir - create the remotedir directory.";
		}
	}
}
