using System.IO;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace LocalDeleteScript {
  /// <summary>
  /// LDelete command
  /// </summary>
  class LocalDeleteCommand : ScriptCommand {
    private static char[] QUOTE_CHARS = {'\'', '"'};

    /// <summary>
    /// Constructor.
    /// </summary>
    public LocalDeleteCommand() {
      // This deletes local files only, so no server connection is required.
      this.MustBeConnected = false;
    }

    /// <summary>
    /// Execute command
    /// </summary>
    /// <param name="engine">The calling script</param>
    /// <param name="ftp">The FTP connection</param>
    /// <param name="cmd">The command text</param>
    /// <param name="paramLine">The parameter line</param>
    /// <returns>The result of execution</returns>
    public override CommandResult Execute(ScriptEngine engine, ExFTPConnection ftp, string cmd, string paramLine) {
      // Assume that the param line is the filename to delete
      string[] parts = FilenameSplitter(paramLine);
      string msg;

      // Zero names or several names are both rejected, so a single command cannot delete several
      // files.
      if (parts.Length != 1) {
        msg = "A single filename or paths must be supplied";
        return new CommandResult(true, msg, msg);
      }

      string rcvName = parts[0];

      // Relative names are resolved against the script's local directory rather than the process
      // working directory; for example "a.txt" with LocalDir "C:\data" becomes "C:\data\a.txt".
      if (!Path.IsPathRooted(rcvName))
        rcvName = Path.Combine(engine.LocalDir, rcvName);

      // Delete the file
      FileInfo file = new FileInfo(rcvName);
      // FileInfo.Delete does not throw if the file is absent, so success is reported even when
      // nothing was deleted.
      file.Delete();
      
      // Return success
      msg = "Successfully deleted local file " + rcvName;
      return new CommandResult(msg, rcvName+" deleted");
    }

    /// <summary>
    /// Return the help message for this command
    /// </summary>
    /// <returns>The help message</returns>
    public override string HelpMessage() {
      return "ldelete localfile (ldel) - Delete a local file. Parameter can be a path.";
    }

  }
}
