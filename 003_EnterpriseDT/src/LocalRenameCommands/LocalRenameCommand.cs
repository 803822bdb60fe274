/*
 * Implements lrename, which does not need a connection. It requires exactly two names and resolves
 * each relative name against interpreter.LocalDir independently. The file is then moved with
 * FileInfo.MoveTo, so the destination may also be in another directory.
 */
using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace LocalRenameCommands
{
		/// <summary>
		/// FTP script local rename command
		/// </summary>
		internal class LocalRenameCommand : ScriptCommand
		{
				public LocalRenameCommand()
				{
						MustBeConnected = false;
				}

				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						var files = FilenameSplitter(argument);
						// One name or three names fail here, before anything touches the disk.
						if (files.Length != 2)
						{
								var error = "Two filenames or paths must be supplied";
								return new CommandResult(true, error, error);							
						}
						
						var fromFilename = files[0];
						var toFilename = files[1];
						if (!Path.IsPathRooted(fromFilename))
						{
								fromFilename = Path.Combine(interpreter.LocalDir, fromFilename);
						}
						if (!Path.IsPathRooted(toFilename))
						{
								toFilename = Path.Combine(interpreter.LocalDir, toFilename);
						}
						
						var local = new FileInfo(fromFilename);
						// MoveTo throws if the source is missing or the destination already
						// exists. That exception propagates to the caller instead of producing a
						// result.
						local.MoveTo(toFilename);
					
						return new CommandResult("Successfully renamed local file "
								+ fromFilename + " to local file " + toFilename, fromFilename
								+ " renamed to " + toFilename);																														
				}
				
				public override string HelpMessage()
				{
						return "lrename localfile1 localfile2 (lren) - Rename a local file from localfile1 to" +
							  " localfile2.  Note that both parameters can be paths.";
				}				
		}
}
