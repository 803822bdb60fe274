// Missing core of 003, written from its callers: the 'set' and 'version' script commands
// (SetCommand.PASSWORD_VALUE and VersionCommand.VersionMessage are used by the shell; OpenCommand
// reads the engine settings that 'set' writes).
using System;
using System.Collections;
using System.IO;
using System.Reflection;
using System.Text;
using EnterpriseDT.Net.Ftp.Ssl;

namespace EnterpriseDT.Net.Ftp.Script
{
    /// <summary>
    /// set name value: sets a script variable and, for the names below, the session setting that
    /// 'open' uses. 'set' alone lists the variables.
    /// </summary>
    public class SetCommand : ScriptCommand
    {
        /// <summary>What the 'password' variable shows instead of the password.</summary>
        public const string PASSWORD_VALUE = "********";

        /// <summary>
        /// 'set' works without a connection, so settings can be made before 'open'.
        /// </summary>
        public SetCommand()
        {
            MustBeConnected = false;
        }

        public override bool Recordable
        {
            // The line may hold a password.
            get { return false; }
        }

        public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string argument)
        {
            // A null argument counts as empty and lists the variables.
            string arg = argument == null ? "" : argument.Trim();
            if (arg.Length == 0)
            {
                // Lists name=value pairs one per line in Hashtable order, which is not the order
                // they were set. Secret settings show the mask because the mask is what was
                // stored. With no variables, the output is empty.
                StringBuilder sb = new StringBuilder();
                foreach (ScriptVariable v in engine.Variables)
                {
                    if (sb.Length > 0) sb.Append("\n");
                    sb.Append(v.Name).Append("=").Append(v.Value);
                }
                return new CommandResult(null, sb.ToString());
            }
            // Splits off the first word as the name, as RunCommand does for the command. For "port
            // 21", name is "port" and value is "21".
            int space = 0;
            while (space < arg.Length && !char.IsWhiteSpace(arg[space])) space++;
            string name = arg.Substring(0, space);
            string value = arg.Substring(space).Trim();
            // A name alone is refused, so 'set user' cannot clear a setting.
            if (value.Length == 0)
            {
                string error = "A value must be supplied, e.g. set user anonymous";
                return new CommandResult(true, error, error, new ScriptException(error));
            }
            // This is what is stored as the variable and echoed back. Secrets are replaced by the
            // mask, and localdir by its resolved path.
            string shown = value;
            // The name is matched ignoring case, so 'set HOST x' sets RemoteHost. Names that are
            // not listed only create a variable. A parser that throws leaves both the setting and
            // the variable unchanged.
            switch (name.ToLower())
            {
                case "user": engine.User = value; break;
                case "password": engine.Password = value; shown = PASSWORD_VALUE; break;
                case "host": engine.RemoteHost = value; break;
                case "port": engine.Port = ParseInt(name, value); break;
                case "timeout": engine.Timeout = ParseInt(name, value); break;
                case "protocol": engine.Protocol = (FileTransferProtocol)ParseEnum(typeof(FileTransferProtocol), name, value); break;
                // Enum names match ignoring case, so 'set connectmode pasv' selects
                // FTPConnectMode.PASV.
                case "connectmode": engine.ConnectMode = (FTPConnectMode)ParseEnum(typeof(FTPConnectMode), name, value); break;
                case "activelowport": engine.ActiveLowPort = ParseInt(name, value); break;
                case "activehighport": engine.ActiveHighPort = ParseInt(name, value); break;
                case "servervalidation": engine.ServerValidation = ParseBool(name, value); break;
                case "serverpublickey": engine.ServerPublicKey = value; break;
                case "knownhosts": engine.KnownHosts = value; break;
                case "clientprivatekey": engine.ClientPrivateKey = value; break;
                case "clientprivatekeypass": engine.ClientPrivateKeyPass = value; shown = PASSWORD_VALUE; break;
                case "maxsslversion": engine.MaxSSLVersion = (SSLFTPSSLVersion)ParseEnum(typeof(SSLFTPSSLVersion), name, value); break;
                case "clientcertificate": engine.ClientCertificate = value; break;
                case "clientpassphrase": engine.ClientPassphrase = value; shown = PASSWORD_VALUE; break;
                case "commonname": engine.CommonName = value; break;
                case "ignorecommonname": engine.IgnoreCommonName = ParseBool(name, value); break;
                case "localdir":
                    // Resolved against the current LocalDir, so relative changes build on each
                    // other: from C:\a, running 'set localdir sub' twice gives C:\a\sub and then
                    // C:\a\sub\sub.
                    string dir = Path.IsPathRooted(value) ? value : Path.Combine(engine.LocalDir, value);
                    // Checked before assigning, so a missing directory leaves LocalDir as it was
                    // and sets no variable.
                    if (!Directory.Exists(dir))
                    {
                        string error = "Local directory '" + dir + "' does not exist";
                        return new CommandResult(true, error, error, new ScriptException(error));
                    }
                    engine.LocalDir = dir;
                    shown = dir;
                    break;
            }
            // SetVariable stores the value under the lower-cased name, so 'set User x' followed by
            // 'set user y' keeps one variable.
            engine.SetVariable(name, shown);
            string message = name + "=" + shown;
            return new CommandResult(message, message);
        }

        private static int ParseInt(string name, string value)
        {
            int i;
            // Rejects text that is not an int, and negative numbers. '21' gives 21, while '-1' and
            // 'abc' throw, and RunCommand turns the exception into an error result.
            if (!int.TryParse(value, out i) || i < 0)
            {
                throw new ScriptException("'" + value + "' is not a valid number for " + name);
            }
            return i;
        }

        private static bool ParseBool(string name, string value)
        {
            // Accepts three spellings each way, in any case. Anything else, including 1 and 0,
            // throws.
            switch (value.ToLower())
            {
                case "true": case "on": case "yes": return true;
                case "false": case "off": case "no": return false;
            }
            throw new ScriptException("'" + value + "' is not on/off for " + name);
        }

        private static object ParseEnum(Type type, string name, string value)
        {
            // Scans the declared names ignoring case and then parses the one that matched, so
            // 'pasv' yields FTPConnectMode.PASV.
            foreach (string n in Enum.GetNames(type))
            {
                if (string.Equals(n, value, StringComparison.OrdinalIgnoreCase))
                    return Enum.Parse(type, n);
            }
            // The message lists the accepted names in lower case, as they would be typed.
            throw new ScriptException("'" + value + "' is not valid for " + name + " (" + string.Join(", ", Enum.GetNames(type)).ToLower() + ")");
        }

        public override string HelpMessage()
        {
            return "set name value - set a variable, e.g. set user anonymous. The names user, password, host, port, " +
                   "protocol (ftp, ftpsexplicit, ftpsimplicit, sftp, scp), timeout (seconds), connectmode (active, pasv), " +
                   "localdir, activelowport, activehighport, servervalidation, serverpublickey, knownhosts, " +
                   "clientprivatekey, clientprivatekeypass, maxsslversion, clientcertificate, clientpassphrase, " +
                   "commonname and ignorecommonname also change the connection settings. 'set' alone lists the variables.";
        }
    }

    /// <summary>version: prints the version of the library.</summary>
    public class VersionCommand : ScriptCommand
    {
        /// <summary>
        /// Like 'set', this command runs without a connection.
        /// </summary>
        public VersionCommand()
        {
            MustBeConnected = false;
        }

        public static string VersionMessage(ExFTPConnection connection)
        {
            // Uses the connection's runtime type when there is one, so a connection class from
            // another assembly reports that assembly. With no connection, it reports the assembly
            // that holds ExFTPConnection.
            Assembly assembly = (connection != null ? connection.GetType() : typeof(ExFTPConnection)).Assembly;
            AssemblyName name = assembly.GetName();
            // Gives the assembly's simple name followed by its four-part version.
            return name.Name + " version " + name.Version;
        }

        public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string argument)
        {
            // The argument is ignored.
            string message = VersionMessage(connection);
            return new CommandResult(message, message);
        }

        public override string HelpMessage()
        {
            return "version - print the version of the library.";
        }
    }
}
