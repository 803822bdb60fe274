using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace EchoScript {
  /// <summary>
  /// Echo command
  /// </summary>
  class EchoCommand : ScriptCommand {

    /// <summary>
    /// Constructor.
    /// </summary>
    public EchoCommand() {
      // Variables can be echoed without a server connection.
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
      // Assume that the param line is the name
      string var = paramLine.Trim();
      string msg;

      // Empty input and names without a leading '$' are both rejected with a message; for example
      // "user" is refused while "$user" is looked up as "user".
      if (var.Length == 0 || var[0] != '$') {
        msg = "Variable names must be preceded by '$'";
        return new CommandResult(msg, msg);
      }

      // Remove '$' from variable name
			var = var.Substring(1);
      
      ScriptVariable value = engine.GetVariable(var);

      // Check for unknown variable
      if (value == null) {
        msg = "Unknown variable '" + var + "'";
        // An unknown variable is reported as an error result, unlike the missing-'$' case above.
        return new CommandResult(true, msg, msg);
      }

      // Return it's value
      return new CommandResult(value.Value, value.Value);
    }

    /// <summary>
    /// Return the help message for this command
    /// </summary>
    /// <returns>The help message</returns>
    public override string HelpMessage() {
      return "echo - print the value of the supplied variable name, which must be preceded by $, e.g. echo $user";
    }

  }
}
