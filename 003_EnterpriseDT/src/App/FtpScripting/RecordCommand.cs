using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace App.FtpScripting
{
    /// <summary>
    /// When executed, this command begins recording all script commands
    /// to the supplied file until stop is called.
    /// </summary>
    internal class RecordCommand : ScriptCommand
    {
        internal static string RecordCommandName;
        internal static string StopCommandName;
        
        /// <summary>
        ///  Default constructor.
        /// </summary>
        public RecordCommand()
        {
            MustBeConnected = false;
        }
        
        /// <summary>
        ///  This command is not itself recorded.
        /// </summary>
        public override bool Recordable
        {
            get { return false; }
        }

        /// <summary>
        ///  Executes the command.
        /// </summary>
        public override CommandResult Execute(ScriptEngine se, 
            ExFTPConnection connection, string command, string args)
        {
            string message = null;

            // Args are trimmed, so " log.txt " records to "log.txt". A null args is passed to
            // StartRecording as null.
            string fileName = (args == null) ? null : args.Trim();
            
            //record command
            if (command.ToUpper() == RecordCommandName.ToUpper())
            {
                try
                {
                    se.StartRecording(fileName);
                    message = "Started recording to " + fileName;
                }
                catch (IOException ex)
                {
                    message = "Failed to start recording to " + 
                        fileName + ": " + ex.Message;
                }
            }

            // stop command
            else if (command.ToUpper().Equals(StopCommandName.ToUpper()))
            {
                if (se.Recording)
                {
                    se.StopRecording();
                    message = "Stopped recording to " + se.RecordFile;                    
                }
                else
                {
                    message = "Recording was not active";                    
                }
            }

            // If the command is neither record nor stop, the result message is null.
            return new CommandResult(null, message);
        }

        /// <summary>
        ///  Returns help string for the command.
        /// </summary>
        public override string HelpMessage()
        {
            return "record/stop - start recording commands to a " +
                "supplied file until stop is called.";
        }

        /// <summary>
        /// The names are set here, and both branches of Execute compare against them.
        /// </summary>
        static RecordCommand()
        {
            RecordCommandName = "record";
            StopCommandName = "stop";
        }
    }
}
