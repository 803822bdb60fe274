using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace Ftp.Script.Commands
{
	internal class RenameLocalFileCommand : ScriptCommand
	{
		public RenameLocalFileCommand()
		{
			// Works on local files only, so no server connection is required.
			MustBeConnected = false;
		}

		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string[] array = FilenameSplitter(args);
			// Anything other than exactly two names returns an error result instead of throwing.
			if (array.Length != 2)
			{
				string text = "Two filenames or paths must be supplied";
				return new CommandResult(true, text, text);
			}
			string text2 = array[0];
			string text3 = array[1];
			// Relative paths resolve against the script engine's LocalDir, not the process's
			// current directory.
			if (!Path.IsPathRooted(text2))
			{
				text2 = Path.Combine(engine.LocalDir, text2);
			}
			if (!Path.IsPathRooted(text3))
			{
				text3 = Path.Combine(engine.LocalDir, text3);
			}
			FileInfo fileInfo = new FileInfo(text2);
			// MoveTo throws if the source is missing or the target exists. The exception passes to
			// the caller.
			fileInfo.MoveTo(text3);
			return new CommandResult("Successfully renamed local file " + text2 + " to local file " + text3, text2 + " renamed to " + text3);
		}

		public override string HelpMessage()
		{
			return "lrename localfile1 localfile2 (lren) - Rename a local file from localfile1 to localfile2.  Note that both parameters can be paths.";
		}
	}
}
