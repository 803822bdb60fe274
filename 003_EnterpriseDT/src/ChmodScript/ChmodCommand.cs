using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace ChmodScript {
  /// <summary>
  /// Change mode command
  /// </summary>
  class ChmodCommand : ScriptCommand {

    /// <summary>
    /// Execute command
    /// </summary>
    /// <param name="engine">The calling script</param>
    /// <param name="ftp">The FTP connection</param>
    /// <param name="cmd">The command text</param>
    /// <param name="paramLine">The parameter line</param>
    /// <returns>The result of execution</returns>
    public override CommandResult Execute(ScriptEngine engine, ExFTPConnection ftp, string cmd, string paramLine) {
      string msg;

      // Permission changes are available only over SFTP; other protocols return a failure result
      // with an exception instead of running the command.
      if (engine.Protocol != FileTransferProtocol.SFTP) {
        msg = "chmod only supported for SFTP";
        return new CommandResult(true, msg, msg, new ScriptException(msg));
      }

      // Parse the paramater line into the filename and mode to set
      string[] parts = FilenameSplitter(paramLine);
      
      // Attempt to set the permissions
      ((SecureFTPConnection) ftp).ChangeMode(parts[0], parts[1]);

      // Return success
      msg = "Successfully changed permissions on file '" + parts[1] + "'";
      // The success message names parts[1], the second value the splitter returned.
      CommandResult res = new CommandResult(msg, msg);

      return res;
    }

    /// <summary>
    /// Return the help message for this command
    /// </summary>
    /// <returns>The help message</returns>
    public override string HelpMessage() {
      return "chmod - change the permissions on a remote file.";
    }

  }
}
