using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace FtpScriptCommands{
    /// <summary>
    /// Implementation of a command that can be processed by ScriptEngine
    /// </summary>
    class MputCommand : EnterpriseDT.Net.Ftp.Script.ScriptCommand
    {

		/// <summary>
		/// Execute the command. 
		/// </summary>
public override EnterpriseDT.Net.Ftp.Script.CommandResult Execute (EnterpriseDT.Net.Ftp.Script.ScriptEngine se, EnterpriseDT.Net.Ftp.ExFTPConnection con, 
			string command, string args)
		{
			con.UploadMultiple(se.LocalDir, args);
			EnterpriseDT.Net.Ftp.Script.CommandResult result = new EnterpriseDT.Net.Ftp.Script.CommandResult("Successfully uploaded "+args+" + files into the current remote dir", "Successfully uploaded files");
			return result;
		}
		

		/// <summary>
		/// Return the help message for this command.
		/// </summary>
		/// <returns> the string containing a description of how to use the command</returns>
public override string HelpMessage ()
		{
			return "mput - Upload multiple local files that match the wildcard in the current local " +
				"working directory to the current remote working directory. Wildcards supported are '?' " +
				"for a single matching character, and '*' for multiple matching characters.";
		}
    }
}
