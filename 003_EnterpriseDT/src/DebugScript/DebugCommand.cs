using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace DebugScript {
  /// <summary>
  /// Debug command
  /// </summary>
  class DebugCommand : ScriptCommand {

    /// <summary>
    /// Constructor.
    /// </summary>
    public DebugCommand() {
      // Debug toggling works without a server connection.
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
    public override CommandResult Execute(ScriptEngine engine,  ExFTPConnection ftp, string cmd, string paramLine) {
      // The message is chosen from the state before the toggle, so "Debugging off" means debugging
      // was on and is now switched off.
      string msg = engine.Debug ? "Debugging off" : "Debugging on";
      engine.Debug = !engine.Debug;

      return new CommandResult(msg, msg);
    }

    /// <summary>
    /// Return the help message for this command
    /// </summary>
    /// <returns>The help message</returns>
    public override string HelpMessage() {
      return "debug - switch debugging on or off.";
    }

  }
}
