/*
 * Closes an open connection, or ends the shell session when there is none. The constructor clears
 * MustBeConnected so the command can run while unconnected.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace QuitCommands
{
	internal class QuitCommand : ScriptCommand
	{
		public QuitCommand()
		{
			base.MustBeConnected = false;
		}

		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			CommandResult result;
			if (connection != null && connection.IsConnected)
			{
				try
				{
					connection.Close();
					result = new CommandResult("Successfully closed connection", "Closed connection");
				}
				catch (Exception)
				{
					// If the normal close throws, Close(true) is called as a second attempt and
					// the original exception is dropped.
					connection.Close(true);
					result = new CommandResult("Closed connection", "Closed connection");
				}
			}
			else
			{
				result = new CommandResult("Closing session", "Closing session")
				{
					ForceShellExit = true
				};
			}
			return result;
		}

		public override string HelpMessage()
		{
			return "quit (bye,close,exit) - close the current connection, or if unconnected quit the session.";
		}
	}
}
