// Missing core of 003, written from its callers: the logging classes of EnterpriseDT.Util.Debug
// (Logger, Level, the appenders). Only the members that the files in the build call.
using System;
using System.Collections.Generic;
using System.IO;

namespace EnterpriseDT.Util.Debug
{
    /// <summary>A logging level; higher values are more verbose.</summary>
    public class Level
    {
        /// <summary>
        /// Values run from 0 for OFF to 6 for ALL. A message is written when the current level's
        /// value is at least the message level's value.
        /// </summary>
        public static readonly Level OFF = new Level(0, "OFF");
        public static readonly Level FATAL = new Level(1, "FATAL");
        public static readonly Level ERROR = new Level(2, "ERROR");
        public static readonly Level WARN = new Level(3, "WARN");
        public static readonly Level INFO = new Level(4, "INFO");
        public static readonly Level DEBUG = new Level(5, "DEBUG");
        public static readonly Level ALL = new Level(6, "ALL");

        private readonly int level;
        private readonly string name;

        /// <summary>
        /// Private, so these seven static instances are the only levels, which lets Logger compare
        /// against Level.OFF by reference.
        /// </summary>
        private Level(int level, string name)
        {
            this.level = level;
            this.name = name;
        }

        internal int Value { get { return level; } }

        /// <summary>Is a message at the given level written when this level is current?</summary>
        public bool IsGreaterOrEqual(Level other)
        {
            // With the current level at INFO (4), a DEBUG (5) message fails 4 >= 5 and is dropped,
            // while a WARN (3) message passes.
            return level >= other.level;
        }

        /// <summary>The level named (case-insensitive), or null if there is none.</summary>
        public static Level GetLevel(string name)
        {
            // Searches the seven levels in order, ignoring case, so "debug" returns DEBUG.
            foreach (Level l in new Level[] { OFF, FATAL, ERROR, WARN, INFO, DEBUG, ALL })
            {
                if (string.Equals(l.name, name, StringComparison.OrdinalIgnoreCase))
                    return l;
            }
            // An unknown name such as "verbose" gives null. If null were set as CurrentLevel,
            // IsEnabledFor would throw.
            return null;
        }

        public override string ToString()
        {
            return name;
        }
    }

    /// <summary>Where log lines go.</summary>
    public interface Appender
    {
        void Log(string message);
        void Close();
    }

    /// <summary>Appends log lines to a file, creating it if needed.</summary>
    public class FileAppender : Appender
    {
        private readonly string fileName;
        private readonly object sync = new object();

        public FileAppender(string fileName)
        {
            this.fileName = fileName;
            // Opened once here so that a file that cannot be written fails at set-up (IOException).
            using (new FileStream(fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)) { }
        }

        public string FileName { get { return fileName; } }

        /// <summary>
        /// Opens, appends and closes the file for every line, so no handle is held between calls.
        /// The lock keeps lines logged through this appender from interleaving.
        /// </summary>
        public void Log(string message)
        {
            lock (sync)
            {
                File.AppendAllText(fileName, message + Environment.NewLine);
            }
        }

        /// <summary>
        /// There is nothing to release, since no file handle is kept between lines.
        /// </summary>
        public void Close()
        {
        }
    }

    /// <summary>Writes log lines to the console.</summary>
    public class StandardOutputAppender : Appender
    {
        public void Log(string message)
        {
            Console.Out.WriteLine(message);
        }

        public void Close()
        {
        }
    }

    /// <summary>
    /// A named logger. The level and the appenders are shared by all loggers.
    /// </summary>
    public class Logger
    {
        /// <summary>
        /// Static, so every logger writes to the same appenders. Access is locked on the list
        /// itself.
        /// </summary>
        private static readonly List<Appender> appenders = new List<Appender>();
        /// <summary>
        /// Starts at OFF, so nothing is written until CurrentLevel is raised.
        /// </summary>
        private static Level currentLevel = Level.OFF;
        private readonly string name;

        private Logger(string name)
        {
            this.name = name;
        }

        /// <summary>
        /// Returns a new logger on every call. The name only labels its lines; the level and the
        /// appenders are shared.
        /// </summary>
        public static Logger GetLogger(string name)
        {
            return new Logger(name);
        }

        public static Logger GetLogger(Type type)
        {
            return new Logger(type.Name);
        }

        public static Level CurrentLevel
        {
            get { return currentLevel; }
            // A change takes effect for all loggers at once.
            set { currentLevel = value; }
        }

        public static void AddAppender(Appender appender)
        {
            lock (appenders) appenders.Add(appender);
        }

        public static void RemoveAppender(Appender appender)
        {
            lock (appenders) appenders.Remove(appender);
        }

        public static void ClearAppenders()
        {
            lock (appenders)
            {
                // Each appender is closed before the list is emptied.
                foreach (Appender a in appenders) a.Close();
                appenders.Clear();
            }
        }

        public bool IsEnabledFor(Level level)
        {
            // A message at OFF is never written, even when the current level is ALL.
            return level != Level.OFF && currentLevel.IsGreaterOrEqual(level);
        }

        public bool DebugEnabled { get { return IsEnabledFor(Level.DEBUG); } }
        public bool InfoEnabled { get { return IsEnabledFor(Level.INFO); } }
        public bool IsDebugEnabled() { return DebugEnabled; }

        public void Log(Level level, string message, Exception e)
        {
            if (!IsEnabledFor(level)) return;
            // A line holds the local time to milliseconds, the level name, the logger name in
            // brackets and the message.
            string line = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " " + level + " [" + name + "] " + message;
            // The exception's ToString text, including its stack trace, follows on its own line.
            if (e != null) line += Environment.NewLine + e;
            lock (appenders)
            {
                // Appenders are called while the list is locked, so lines from different threads
                // reach them one at a time and in the same order for every appender.
                foreach (Appender a in appenders) a.Log(line);
            }
        }

        public void Debug(string message) { Log(Level.DEBUG, message, null); }
        public void Debug(string message, Exception e) { Log(Level.DEBUG, message, e); }
        /// <summary>
        /// The arguments are formatted before Log checks the level, so the formatting is done even
        /// when DEBUG is off.
        /// </summary>
        public void Debug(string format, params object[] args) { Log(Level.DEBUG, string.Format(format, args), null); }
        public void Info(string message) { Log(Level.INFO, message, null); }
        public void Info(string message, Exception e) { Log(Level.INFO, message, e); }
        public void Warn(string message) { Log(Level.WARN, message, null); }
        public void Warn(string message, Exception e) { Log(Level.WARN, message, e); }
        public void Error(string message) { Log(Level.ERROR, message, null); }
        public void Error(string message, Exception e) { Log(Level.ERROR, message, e); }
        /// <summary>
        /// Uses the exception's message as the log message and also appends the exception itself.
        /// </summary>
        public void Error(Exception e) { Log(Level.ERROR, e.Message, e); }
        public void Fatal(string message) { Log(Level.FATAL, message, null); }
        public void Fatal(string message, Exception e) { Log(Level.FATAL, message, e); }
    }
}
