/*
 * Script command that sends the whole input line, not only args, to the server as a raw command
 * and returns the reply text as both result values.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Util;

namespace Ftp.Script.Commands
{
	internal class QuoteCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection ftp, string args, string inputLine)
		{
			string code = ftp.InvokeFTPCommand(inputLine, null).ReplyText;
			return new CommandResult(code, code);
		}

		public override string HelpMessage()
		{
			return "quote - run the supplied command on the server.";
		}
	}
}
