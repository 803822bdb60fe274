/*
 * Script command that deletes one local file. It runs without a server connection, and it resolves
 * relative names against the script engine's local directory.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace LocalDeleteCommand
{
	/// <summary>
	/// This Command provides the ability to delete a local file using the 
	/// Script language.
	/// </summary>
	internal class LocalDeleteCommand : ScriptCommand
	{
		private static char [] quotes = {'\'', '\"'};
		public LocalDeleteCommand()
		{
			// Override to not verify the FTPConnection object
			this.MustBeConnected= false;
		}

		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, string command, string argument)
		{
			// Zero or several names give an error result here instead of an exception.
			String [] filenames = FilenameSplitter(argument);
			if (filenames.Length != 1)
			{
				String message= "A single filename or paths must be supplied";
				return new CommandResult(true, message, message);
			}

			String filename = filenames[0];
			// A relative name is joined to LocalDir. For example, "a.txt" with LocalDir "C:\work"
			// becomes "C:\work\a.txt".
			if (!System.IO.Path.IsPathRooted(filename))
				filename = System.IO.Path.Combine(scriptEngine.LocalDir, filename);
														   
			System.IO.FileInfo fi= new System.IO.FileInfo(filename);
			// FileInfo.Delete does not throw for a missing file, so success is still reported in
			// that case.
			fi.Delete();

			return new CommandResult("Successfully deleted local file " + filename,
									 filename + " deleted");
		}

		public override string HelpMessage()
		{
			return "ldelete localfile (ldel) - Delete a local file. Parameter can be a path." ;
		}
	}
}
