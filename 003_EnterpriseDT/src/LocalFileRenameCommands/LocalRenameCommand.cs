/*
 * Renames a local file for a script. The parameter is split into exactly two names, and each
 * relative name is resolved against the script engine's local directory. FileInfo.MoveTo then
 * moves the first path to the second, so the file can also change folder.
 */
using System;
using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace LocalFileRenameCommands
{
	/// <summary>
	/// Script command that renames a local file.
	/// </summary>
	internal class LocalRenameCommand : ScriptCommand
	{
		public LocalRenameCommand()
		{
			MustBeConnected = false;
		}

		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String cmdString, String param)
		{
			String[] args = FilenameSplitter(param);

			if (args.Length != 2)
			{
				String error = "Two filenames or paths must be supplied";
				return new CommandResult(true, error, error);
			}

			String localFile1 = args[0];
			String localFile2 = args[1];

			// A rooted name is kept as given, while report.txt with LocalDir C:\data becomes
			// C:\data\report.txt.
			if (!Path.IsPathRooted(localFile1))
			{
				localFile1 = Path.Combine(scriptEngine.LocalDir, localFile1);
			}

			if (!Path.IsPathRooted(localFile2))
			{
				localFile2 = Path.Combine(scriptEngine.LocalDir, localFile2);
			}

            FileInfo fi = new FileInfo(localFile1);
            fi.MoveTo(localFile2);

			return new CommandResult("Successfully renamed local file " + localFile1 + " to local file " + localFile2, localFile1 + " renamed to " + localFile2);
		}

		public override String HelpMessage()
		{
			return "lrename localfile1 localfile2 (lren) - Rename a local file from localfile1 to localfile2.  Note that both parameters can be paths.";
		}
	}
}
