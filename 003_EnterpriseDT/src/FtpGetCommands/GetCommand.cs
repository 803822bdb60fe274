/*
 * Runs the script "get" command. It splits the argument into a remote name and an optional local
 * name, resolves the local target path, downloads the file and reports both paths.
 */
namespace FtpGetCommands;

using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Net.Ftp;
using System.IO;

internal class GetCommand : ScriptCommand
{
    public override CommandResult Execute(ScriptEngine se, ExFTPConnection pc, string ic, string cm)
    {
        string[] names = FilenameSplitter(cm);
        string remotefile = names[0];
        FileInfo fi = new FileInfo(remotefile);
        // Without a second name, the local name is the remote file's last path segment, so
        // "pub/a.txt" is saved as "a.txt".
        string localfile = fi.Name;
        if (names.Length > 1) localfile = names[1];
        // A relative local name is placed under the script engine's local directory; a rooted path
        // is used as given.
        if (!Path.IsPathRooted(localfile))
            localfile = Path.Combine(se.LocalDir, localfile);
        pc.DownloadFile(localfile, remotefile);
        CommandResult res = new CommandResult("Successfully downloaded " + remotefile + " to " + localfile, null);
        return res;
    }

    public override string HelpMessage()
    {
        return "get remotefile [localfile] - download a remotefile to the local host. The localfile parameter can be a filename or the full path of a local file. If it is a filename, the current local working directory is prepended.Note that the localfile parameter is optional - if not supplied, the downloaded file is saved in the current local working directory with the name of remotefile.The remotefile parameter can be a filename or a path. Not all servers support the use of a path - in this case navigate to the correct remote directory using cd.";
    }
}
