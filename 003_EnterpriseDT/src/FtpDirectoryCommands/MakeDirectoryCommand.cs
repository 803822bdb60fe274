using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Net.Ftp;

using System.Text;
using System;

namespace FtpDirectoryCommands
{
	/// <summary>
	/// Defines a client side custom command called mkdir
	/// that can be issued from the ScriptEngine.
	/// </summary>
	internal class MakeDirectoryCommand : ScriptCommand
	{		
		/// <summary>
		/// Creates a remote directory using the parameter as its argument.
		/// @param ftp the ftp connection context.
		/// @param remotedir the name of the directory to create.
		/// </summary>
		public override CommandResult Execute(ScriptEngine b, ExFTPConnection ftp, string wd, string remotedir)
		{
			// This runs before the path is built, so a failure throws and no success message is
			// produced.
			ftp.CreateDirectory(remotedir);
            StringBuilder c = new StringBuilder(ftp.ServerDirectory);
            // A slash is added only when the server directory does not already end in one, to
            // avoid a doubled separator.
            if (!c.ToString().EndsWith("/")) { c.Append("/"); }
            c.Append(remotedir);
			return new CommandResult("Successfully created directory '" + c.ToString() + "'", c.ToString() + " succesfully created");
		}

		/// <summary> defines the help message.</summary>
		public override string HelpMessage()
		{
			return "mkdir - create the remotedir directory.";
		}
	}
}
