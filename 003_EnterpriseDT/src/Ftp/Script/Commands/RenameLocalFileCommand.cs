/*
 * Script command that renames or moves a local file without needing a server connection: it splits
 * its arguments into exactly two names, resolves each relative name against the engine's local
 * directory, and moves the file with FileInfo.MoveTo.
 */
using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace Ftp.Script.Commands
{
	internal class RenameLocalFileCommand : ScriptCommand
	{
		public RenameLocalFileCommand()
		{
			MustBeConnected = false;
		}

		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string[] files = FilenameSplitter(args);
			// Any other number of names returns a result carrying the error text, and nothing is
			// moved.
			if (files.Length != 2)
			{
				string error = "Two filenames or paths must be supplied";
				return new CommandResult(true, error, error);
			}
			string fromFilename = files[0];
			string toFilename = files[1];
			if (!Path.IsPathRooted(fromFilename))
			{
				fromFilename = Path.Combine(engine.LocalDir, fromFilename);
			}
			if (!Path.IsPathRooted(toFilename))
			{
				toFilename = Path.Combine(engine.LocalDir, toFilename);
			}
			FileInfo fileInfo = new FileInfo(fromFilename);
			// Failures from the move, such as a missing source file, leave as exceptions rather
			// than as a result.
			fileInfo.MoveTo(toFilename);
			return new CommandResult("Successfully renamed local file " + fromFilename + " to local file " + toFilename, fromFilename + " renamed to " + toFilename);
		}

		public override string HelpMessage()
		{
			return "lrename localfile1 localfile2 (lren) - Rename a local file from localfile1 to localfile2.  Note that both parameters can be paths.";
		}
	}
}
