using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace QuitCommands
{
	/// <summary>
	///  Terminate the current connection. This is similar to "disconnect"
	/// </summary>
	/// <title>Quit</title>
	/// <version>FTPScript 9.6.0</version>
	/// <syntax>quit
	/// bye
	/// close
	/// exit
	/// </syntax>  
	/// <output>Closed connection
	/// </output>        
	class QuitCommand:ScriptCommand
	{
		/// <summary>
		/// Constructor. No connection is required to execute this
		/// command, so that it can be used to exit the shell/script
		/// </summary>
		public QuitCommand()
		{
			// Cleared so quit can run with no connection, which is how an unconnected shell or
			// script ends.
			MustBeConnected = false;
		}

		/// <summary>
		/// Closes the current connection
		/// </summary>
		/// <param name="engine">the parent ScriptEngine</param>
		/// <param name="ftp">a connection to the server (may be null)</param> 
		/// <param name="command">the command name</param>
		/// <param name="remainder">the remainder of the command statement</param> 
		/// <returns>the result of the operation</returns>
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection ftp, System.String command, System.String remainder)
		{
			// A connected session is only closed and the shell keeps running; only when no
			// connection is open does quit set ForceShellExit, so a second quit is needed to leave
			// a connected shell.
			if (ftp != null)
			{
				if (ftp.IsConnected)
				{
					try 
					{
						ftp.Close();
						return new CommandResult("Successfully closed connection",
							"Closed connection");
					}
					catch (System.Exception)
					{
						// If the orderly close fails, the connection is closed again using the
						// true overload, and the command still reports it as closed.
						ftp.Close(true);
						return new CommandResult("Closed connection",
							"Closed connection");						
					}
				}
				else
				{
					return new CommandResult("Closing session", 
						"Closing session")
						{ForceShellExit = true};
				}
			}
			else
			{
				return new CommandResult("Closing session",
					"Closing session")
					{ForceShellExit = true};
			}
		}
	
		/// <summary>
		/// Help message for the user
		/// </summary>
		/// <returns>help text</returns> 
		public override System.String HelpMessage()
		{
			return "quit (bye,close,exit) - close the current connection, or if unconnected quit the session.";
		}
	}
}
