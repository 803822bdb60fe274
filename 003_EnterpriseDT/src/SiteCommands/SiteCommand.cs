/*
 * Sends the script parameter to the server as a SITE command and reports success or failure from
 * the reply code. Under SFTP or SCP it returns an error result carrying a ScriptException instead.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace SiteCommands
{
	/// <summary>
	/// Script command that sends a SITE command to the server.
	/// </summary>
	internal class SiteCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine scriptEngine, ExFTPConnection conn, String cmdString, String param)
		{
			if (scriptEngine.Protocol == FileTransferProtocol.SFTP || scriptEngine.Protocol == FileTransferProtocol.SCP)
			{
				String error = "site not supported for SFTP";
				return new CommandResult(true, error, error, new ScriptException(error));
			}

			FTPReply response = conn.InvokeSiteCommand(param);
			String status = cmdString;
			// Any reply code starting with 2, such as 200, counts as success, while 500 gives the
			// command text followed by failed.
			status += response.ReplyCode.StartsWith("2") ? " succeeded" : " failed";

			return new CommandResult(status, status);
		}

		public override String HelpMessage()
		{
			return "site - execute a SITE command on the server.";
		}
	}
}
