/*
 * Handles the SITE script command. Over SFTP or SCP it returns an error result carrying a
 * ScriptException. Otherwise it passes the arguments to the connection as a SITE command and
 * reports success or failure from the reply code.
 */
using System;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Util.Debug;

namespace FtpSiteCommands
{
	/// <summary>
	/// Implementation of the SITE script command.
	/// </summary>
	class SiteCommand : ScriptCommand 
	{
		/// <summary>
		/// @see ScriptCommand#execute
		/// </summary>		
		public override CommandResult Execute (ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
		    FTPReply reply;
			// SCP is refused too, with the same message.
			if (engine.Protocol == FileTransferProtocol.SFTP || 
                engine.Protocol == FileTransferProtocol.SCP) {
				string errorMessage = "site not supported for SFTP";
				return new CommandResult (true, errorMessage, errorMessage, new ScriptException (errorMessage));
			}
				else {
					reply = connection.InvokeSiteCommand (args);
					// Only a reply code starting with "2" counts as success, so "250" gives "site
					// succeeded" when the command is "site".
					string commandResult = command + (reply.ReplyCode.StartsWith ("2") ? " succeeded" : " failed");
					return new CommandResult (commandResult, commandResult);
				}
		}
		/// <summary>
		/// @see ScriptCommand#getHelpMessage
		/// </summary>
		public override string HelpMessage() 
		{
			return "site - execute a SITE command on the server.";
		}
	}
}
