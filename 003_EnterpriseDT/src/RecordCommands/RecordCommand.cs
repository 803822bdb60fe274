/*
 * Starts or stops the engine's recording of commands to a file. The command name is compared
 * case-insensitively with the record and stop keywords to pick the action.
 */
using System;
using System.IO;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace RecordCommands
{
	internal class RecordCommand : ScriptCommand
	{
		internal static string RecordKeyword = "record";

		internal static string StopKeyword = "stop";

		public override bool Recordable => false;

		public RecordCommand()
		{
			base.MustBeConnected = false;
		}

		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string message = null;
			// A null argument stays null and is passed as the file name.
			string fileName = args?.Trim();
			if (command.ToUpper() == RecordKeyword.ToUpper())
			{
				try
				{
					engine.StartRecording(fileName);
					message = "Started recording to " + fileName;
				}
				catch (IOException ex)
				{
					message = "Failed to start recording to " + fileName + ": " + ex.Message;
				}
			}
			else if (command.ToUpper().Equals(StopKeyword.ToUpper()))
			{
				if (engine.Recording)
				{
					engine.StopRecording();
					message = "Stopped recording to " + engine.RecordFile;
				}
				else
				{
					message = "Recording was not active";
				}
			}
			// A command matching neither keyword reaches this point with message still null.
			return new CommandResult(null, message);
		}

		public override string HelpMessage()
		{
			return "record/stop - start recording commands to a supplied file until stop is called.";
		}
	}
}
