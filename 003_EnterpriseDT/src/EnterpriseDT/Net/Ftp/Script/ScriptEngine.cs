// Missing core of 003, written from its callers (ShellHost/CommandLineHost.cs and the script
// commands): the script interpreter EnterpriseDT.Net.Ftp.Script.ScriptEngine. It holds the session
// settings, the variables and the command table, runs single command lines and script files, and
// records command lines to a file.
using System;
using System.Collections;
using System.IO;
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.License;

namespace EnterpriseDT.Net.Ftp.Script
{
    public class ScriptEngine
    {
        /// <summary>
        /// One logger is shared by every engine. RunCommand, ExecuteScript and Quit write their
        /// warnings and debug lines to it, and they appear only when the shared Logger level allows
        /// them.
        /// </summary>
        private static Logger log = Logger.GetLogger("ScriptEngine");

        /// <summary>
        /// Maps lower-case command names to command objects. Aliases such as 'dir' and 'ls' point
        /// at one instance, so any state a command keeps is shared between its names.
        /// </summary>
        private readonly Hashtable commandMap = new Hashtable();
        /// <summary>
        /// Keyed by the lower-cased name so that lookups ignore case, while each ScriptVariable
        /// keeps the name as it was set.
        /// </summary>
        private readonly Hashtable variables = new Hashtable();
        /// <summary>
        /// One listener serves the engine's whole lifetime. After each command, RunCommand moves
        /// the server messages it has gathered onto the result.
        /// </summary>
        private readonly FTPMessageListener messageListener = new FTPMessageListener();

        private bool debug;
        private bool echoCommand;
        private string user;
        private string password;
        private string remoteHost;
        private int port;
        private FileTransferProtocol protocol = FileTransferProtocol.FTP;
        private int timeout;
        private FTPConnectMode connectMode = FTPConnectMode.PASV;
        private int activeLowPort;
        private int activeHighPort;
        private bool serverValidation;
        private string serverPublicKey;
        private string knownHosts;
        private string clientPrivateKey;
        private string clientPrivateKeyPass;
        private SSLFTPSSLVersion maxSSLVersion = SSLFTPSSLVersion.DETECT;
        private string clientCertificate;
        private string clientPassphrase;
        private string commonName;
        private bool ignoreCommonName;
        /// <summary>
        /// Taken from the process working directory when the engine is built. Later changes to the
        /// process directory do not move it.
        /// </summary>
        private string localDir = Directory.GetCurrentDirectory();
        private LicenseProperties licenseProperties;
        private ExFTPConnection ftp;
        /// <summary>
        /// Non-null exactly while commands are being recorded, which is what Recording reports.
        /// </summary>
        private StreamWriter recordWriter;
        /// <summary>
        /// The full path of the current or most recent record file. StopRecording leaves it set.
        /// </summary>
        private string recordFile;

        /// <summary>
        /// Registers every command under each of its names. All names are lower-case because
        /// RunCommand lower-cases the typed name before the lookup, so an upper-case key could
        /// never be reached.
        /// </summary>
        public ScriptEngine()
        {
            AddCommand(new AsciiModeCommand.AsciiCommand(), "ascii", "asc");
            AddCommand(new BinaryCommands.BinaryCommand(), "binary", "bin");
            AddCommand(new ChangeDirectoryCommands.ChangeDirectoryCommand(), "cd");
            AddCommand(new ChangeDirectoryUpCommands.ChangeDirectoryUpCommand(), "cdup");
            AddCommand(new PwdCommands.PwdCommand(), "pwd");
            AddCommand(new DirectoryListCommands.DirectoryListCommand(), "dir", "ls");
            AddCommand(new FileDownloadCommands.GetCommand(), "get");
            AddCommand(new MultiGetCommands.MultiGetCommand(), "mget");
            AddCommand(new PutCommands.PutCommand(), "put", "append");
            AddCommand(new MultiPutCommands.MultiPutCommand(), "mput");
            AddCommand(new DeleteCommands.DeleteCommand(), "delete", "del");
            AddCommand(new MultiDeleteCommands.MultiDeleteCommand(), "mdelete", "mdel");
            AddCommand(new LocalDeleteCommands.LocalDeleteCommand(), "ldelete", "ldel");
            AddCommand(new RenameCommands.RenameCommand(), "rename", "ren");
            AddCommand(new LocalRenameCommands.LocalRenameCommand(), "lrename", "lren");
            AddCommand(new MakeDirectoryCommands.MakeDirectoryCommand(), "mkdir");
            AddCommand(new RemoveDirectoryCommands.RemoveDirectoryCommand(), "rmdir");
            AddCommand(new ChmodCommands.ChmodCommand(), "chmod");
            AddCommand(new SiteCommands.SiteCommand(), "site");
            AddCommand(new QuoteCommands.QuoteCommand(), "quote");
            AddCommand(new EchoCommands.EchoCommand(), "echo");
            AddCommand(new DebugCommands.DebugCommand(), "debug");
            AddCommand(new CommentCommands.CommentCommand(), "comment");
            AddCommand(new RecordCommands.RecordCommand(), "record", "stop");
            AddCommand(new LicenseCommands.LicenseCommand(), "license", "licence");
            AddCommand(new OpenCommands.OpenCommand(), "open", "connect");
            AddCommand(new QuitCommands.QuitCommand(), "quit", "bye", "close", "exit");
            AddCommand(new HelpCommands.HelpCommand(), "help");
            AddCommand(new SetCommand(), "set");
            AddCommand(new VersionCommand(), "version");
        }

        /// <summary>
        /// Uses the indexer rather than Add, so registering a name twice replaces the earlier
        /// command instead of throwing.
        /// </summary>
        private void AddCommand(ScriptCommand command, params string[] names)
        {
            foreach (string name in names)
            {
                commandMap[name] = command;
            }
        }

        /// <summary>The commands by lower-case name (aliases included).</summary>
        public Hashtable CommandMap { get { return commandMap; } }

        /// <summary>
        /// The session settings. SetCommand writes them after parsing and checking the text;
        /// assigning them directly skips those checks, such as the test that numbers are not
        /// negative.
        /// </summary>
        public bool Debug { get { return debug; } set { debug = value; } }
        public bool EchoCommand { get { return echoCommand; } set { echoCommand = value; } }
        public string User { get { return user; } set { user = value; } }
        public string Password { get { return password; } set { password = value; } }
        public string RemoteHost { get { return remoteHost; } set { remoteHost = value; } }
        /// <summary>The server port; 0 keeps the protocol's default.</summary>
        public int Port { get { return port; } set { port = value; } }
        public FileTransferProtocol Protocol { get { return protocol; } set { protocol = value; } }
        /// <summary>The timeout in seconds; 0 means none.</summary>
        public int Timeout { get { return timeout; } set { timeout = value; } }
        public FTPConnectMode ConnectMode { get { return connectMode; } set { connectMode = value; } }
        public int ActiveLowPort { get { return activeLowPort; } set { activeLowPort = value; } }
        public int ActiveHighPort { get { return activeHighPort; } set { activeHighPort = value; } }
        public bool ServerValidation { get { return serverValidation; } set { serverValidation = value; } }
        public string ServerPublicKey { get { return serverPublicKey; } set { serverPublicKey = value; } }
        public string KnownHosts { get { return knownHosts; } set { knownHosts = value; } }
        public string ClientPrivateKey { get { return clientPrivateKey; } set { clientPrivateKey = value; } }
        public string ClientPrivateKeyPass { get { return clientPrivateKeyPass; } set { clientPrivateKeyPass = value; } }
        public SSLFTPSSLVersion MaxSSLVersion { get { return maxSSLVersion; } set { maxSSLVersion = value; } }
        public string ClientCertificate { get { return clientCertificate; } set { clientCertificate = value; } }
        public string ClientPassphrase { get { return clientPassphrase; } set { clientPassphrase = value; } }
        public string CommonName { get { return commonName; } set { commonName = value; } }
        public bool IgnoreCommonName { get { return ignoreCommonName; } set { ignoreCommonName = value; } }

        /// <summary>The local working directory that relative local file names are taken from.</summary>
        public string LocalDir { get { return localDir; } set { localDir = value; } }

        public LicenseProperties LicenseProperties { get { return licenseProperties; } set { licenseProperties = value; } }

        /// <summary>The open connection, set by 'open' once it has connected; null before.</summary>
        public ExFTPConnection Ftp { get { return ftp; } set { ftp = value; } }

        public bool Recording { get { return recordWriter != null; } }
        public string RecordFile { get { return recordFile; } }

        /// <summary>
        /// Returns the same listener for the whole life of the engine, so whatever it gathers ends
        /// up on the next RunCommand result.
        /// </summary>
        public FTPMessageListener GetMessageListener()
        {
            return messageListener;
        }

        /// <summary>True when host, user and password are all known, so 'open' can be tried.</summary>
        public bool CanConnect()
        {
            // Checks only for null, so empty strings count as known.
            return remoteHost != null && user != null && password != null;
        }

        public void SetVariable(string name, string value)
        {
            // Replaces any variable whose name differs only in case. A null name throws
            // NullReferenceException from ToLower.
            variables[name.ToLower()] = new ScriptVariable(name, value);
        }

        /// <summary>The variable of that name (case-insensitive), or null.</summary>
        public ScriptVariable GetVariable(string name)
        {
            // Hashtable returns null for a missing key, so an unknown name gives null rather than
            // an exception.
            return (ScriptVariable)variables[name.ToLower()];
        }

        /// <summary>The variables, by lower-case name.</summary>
        public ICollection Variables { get { return variables.Values; } }

        /// <summary>
        /// Runs one command line: the first word is the command, the rest its argument. Returns null
        /// for an empty line or a '#' comment line.
        /// </summary>
        public CommandResult RunCommand(string line)
        {
            // A null line is handled as an empty one. Trimming first means an indented '#' line
            // still counts as a comment.
            line = line == null ? "" : line.Trim();
            if (line.Length == 0 || line.StartsWith("#"))
            {
                return null;
            }
            // Finds the end of the first word. For "GET  a.txt b.txt" the scan stops at 3, so name
            // is "get" and argument is "a.txt b.txt". A line with no whitespace gives an empty
            // argument.
            int space = 0;
            while (space < line.Length && !char.IsWhiteSpace(line[space])) space++;
            string name = line.Substring(0, space).ToLower();
            string argument = line.Substring(space).Trim();

            // Hashtable gives null for a name that is not registered, and that null becomes an
            // error result below.
            ScriptCommand command = (ScriptCommand)commandMap[name];
            if (command == null)
            {
                string error = "Unknown command '" + name + "' - type 'help' for a list of commands";
                // Errors here are returned as results rather than thrown. They carry a
                // ScriptException but no server messages, because they return before the listener
                // is read.
                return new CommandResult(true, error, error, new ScriptException(error));
            }
            // Checks IsConnected as well as null, because the connection object stays in ftp after
            // the server drops it until Quit clears it.
            if (command.MustBeConnected && (ftp == null || !ftp.IsConnected))
            {
                string error = "Not connected - use 'open' before '" + name + "'";
                return new CommandResult(true, error, error, new ScriptException(error));
            }
            // The line is recorded before execution, so a line that then fails is still written.
            // Lines refused above as unknown or unconnected are not written, and neither is any
            // command whose Recordable is false, such as 'set'.
            if (Recording && command.Recordable)
            {
                WriteToRecordFile(line);
            }

            CommandResult result;
            // Any exception from a command, including the ScriptException thrown by SetCommand's
            // parsers, becomes an error result that carries the exception, so one bad line does
            // not end the session.
            try
            {
                result = command.Execute(this, ftp, name, argument);
            }
            catch (Exception e)
            {
                log.Warn("Command '" + line + "' failed", e);
                result = new CommandResult(true, e.Message, e.Message, e);
            }
            // A command may return null. In that case no server messages are taken and nothing is
            // logged.
            if (result != null)
            {
                result.ServerMessageLogs = messageListener.TakeMessages();
                log.Debug(name + ": " + result.Debug);
            }
            return result;
        }

        /// <summary>
        /// Prints each command's output.
        /// </summary>
        public ScriptResult ExecuteScript(string fileName)
        {
            return ExecuteScript(fileName, true);
        }

        /// <summary>
        /// Runs a script file line by line, writing each command's output to the console when
        /// printOutput is true. The script stops at the first command that forces an exit (a failed
        /// command: ForceScriptExit is then true) or that ends the session (quit when unconnected).
        /// </summary>
        public ScriptResult ExecuteScript(string fileName, bool printOutput)
        {
            string[] lines;
            try
            {
                // Reads the whole file before running anything, so a script that cannot be read
                // runs no commands.
                lines = File.ReadAllLines(fileName);
            }
            catch (Exception e)
            {
                log.Warn("Cannot read script " + fileName, e);
                // No command has run, so the result carries only the read exception.
                return new ScriptResult(true, e, null);
            }
            CommandResult last = null;
            foreach (string line in lines)
            {
                CommandResult result = RunCommand(line);
                // Blank and '#' lines give null and are skipped without output; they do not
                // replace the last result.
                if (result == null) continue;
                last = result;
                if (printOutput)
                {
                    // The echoed line and the server traffic are shown only in debug mode, so
                    // echoCommand has no effect without it.
                    if (debug)
                    {
                        if (echoCommand) Console.Out.WriteLine(line.Trim());
                        string serverOutput = result.ServerMessageLog;
                        if (serverOutput != null && serverOutput.Length > 0) Console.Out.WriteLine(serverOutput);
                    }
                    if (result.ShellOutput != null) Console.Out.WriteLine(result.ShellOutput);
                }
                // Stops at once and reports failure with the command's exception; the remaining
                // lines are not run.
                if (result.ForceScriptExit)
                {
                    return new ScriptResult(true, result.LastException, result);
                }
                // Ends the run without an error, unlike ForceScriptExit.
                if (result.ForceShellExit)
                {
                    break;
                }
            }
            // last is null when the file held no commands.
            return new ScriptResult(false, null, last);
        }

        public void StartRecording(string fileName)
        {
            // Closes any earlier record file first, so starting again never leaves two writers
            // open.
            StopRecording();
            // A relative name is taken from LocalDir, not from the process directory: with
            // LocalDir C:\work, "rec.txt" becomes C:\work\rec.txt.
            string path = Path.IsPathRooted(fileName) ? fileName : Path.Combine(localDir, fileName);
            // Passing false truncates an existing file rather than appending to it.
            recordWriter = new StreamWriter(path, false);
            // Each recorded line reaches the file at once, so it is kept even if the session ends
            // without StopRecording.
            recordWriter.AutoFlush = true;
            recordFile = path;
        }

        public void StopRecording()
        {
            // Does nothing when not recording, so Quit and StartRecording can call it
            // unconditionally.
            if (recordWriter != null)
            {
                recordWriter.Close();
                recordWriter = null;
            }
        }

        public void WriteToRecordFile(string line)
        {
            if (recordWriter == null)
            {
                // Refuses rather than dropping the line silently. RunCommand calls this only while
                // Recording is true.
                throw new IOException("Commands are not being recorded");
            }
            recordWriter.WriteLine(line);
        }

        /// <summary>Ends the session: closes the connection and stops recording.</summary>
        public void Quit()
        {
            // Recording stops even when there is no connection.
            StopRecording();
            if (ftp != null)
            {
                try
                {
                    // Close is skipped for a connection that has already dropped, but the
                    // reference is still cleared below.
                    if (ftp.IsConnected) ftp.Close();
                }
                catch (Exception e)
                {
                    log.Warn("Failed to close connection", e);
                    // If the normal close throws, the failure is logged and Close(true) is called
                    // instead.
                    ftp.Close(true);
                }
                // Once cleared, commands with MustBeConnected are refused until a new connection
                // is assigned.
                ftp = null;
            }
        }
    }
}
