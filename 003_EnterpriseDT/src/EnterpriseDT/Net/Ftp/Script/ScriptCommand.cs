// Missing core of 003, written from its callers (the script command classes): the base class of the
// script commands, the script variables, results and exceptions of EnterpriseDT.Net.Ftp.Script.
using System;
using System.Collections.Generic;
using System.Text;

namespace EnterpriseDT.Net.Ftp.Script
{
    /// <summary>A command of the script language, run by ScriptEngine.</summary>
    public abstract class ScriptCommand
    {
        private bool mustBeConnected = true;

        /// <summary>Whether the command needs an open connection (true unless the command says otherwise).</summary>
        public bool MustBeConnected
        {
            get { return mustBeConnected; }
            set { mustBeConnected = value; }
        }

        /// <summary>Whether the command line is written to the record file while recording.</summary>
        public virtual bool Recordable
        {
            get { return true; }
        }

        /// <summary>Runs the command. command is the name typed, argument the rest of the line.</summary>
        public abstract CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string argument);

        /// <summary>The line shown by 'help command'.</summary>
        public abstract string HelpMessage();

        /// <summary>
        /// Splits the argument into file names at white space; a name holding spaces is written in
        /// double quotes, e.g. "my file.txt" other.txt.
        /// </summary>
        protected string[] FilenameSplitter(string argument)
        {
            List<string> names = new List<string>();
            if (argument == null)
            {
                return names.ToArray();
            }
            StringBuilder current = new StringBuilder();
            bool quoted = false;
            bool any = false;
            foreach (char c in argument)
            {
                if (c == '"')
                {
                    quoted = !quoted;
                    any = true;
                }
                else if (!quoted && char.IsWhiteSpace(c))
                {
                    if (any) names.Add(current.ToString());
                    current.Length = 0;
                    any = false;
                }
                else
                {
                    current.Append(c);
                    any = true;
                }
            }
            if (quoted)
            {
                throw new ScriptException("Unbalanced quotes in '" + argument + "'");
            }
            if (any) names.Add(current.ToString());
            return names.ToArray();
        }
    }

    /// <summary>A named script variable, set by 'set' or the shell and read by 'echo'.</summary>
    public class ScriptVariable
    {
        private readonly string name;
        private string value;

        public ScriptVariable(string name, string value)
        {
            this.name = name;
            this.value = value;
        }

        public string Name { get { return name; } }

        public string Value
        {
            get { return value; }
            set { this.value = value; }
        }
    }

    /// <summary>An error in a script or a command's arguments.</summary>
    public class ScriptException : Exception
    {
        public ScriptException(string message) : base(message)
        {
        }

        public ScriptException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }

    /// <summary>The outcome of running a script file.</summary>
    public class ScriptResult
    {
        private readonly bool forceScriptExit;
        private readonly Exception lastException;
        private readonly CommandResult lastResult;

        public ScriptResult(bool forceScriptExit, Exception lastException, CommandResult lastResult)
        {
            this.forceScriptExit = forceScriptExit;
            this.lastException = lastException;
            this.lastResult = lastResult;
        }

        /// <summary>True when a command failed and the script stopped there.</summary>
        public bool ForceScriptExit { get { return forceScriptExit; } }

        public Exception LastException { get { return lastException; } }

        /// <summary>The result of the last command run, or null.</summary>
        public CommandResult LastResult { get { return lastResult; } }
    }

    /// <summary>Collects the commands sent and replies received on the engine's connection.</summary>
    public class FTPMessageListener
    {
        private readonly FtpMessageLog.MessageLog log = new FtpMessageLog.MessageLog();

        public void OnCommandSent(object sender, FTPMessageEventArgs e)
        {
            log.OnMessageSent(sender, e);
        }

        public void OnReplyReceived(object sender, FTPMessageEventArgs e)
        {
            log.OnMessageReceived(sender, e);
        }

        /// <summary>Returns the messages collected since the last call and clears them.</summary>
        public string[] TakeMessages()
        {
            string[] messages = log.GetMessages();
            log.Clear();
            return messages;
        }
    }
}
