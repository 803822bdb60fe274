/*
 * Sends the argument text to the server unchanged as a raw command and returns the reply text as
 * both result messages.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace QuoteCommands
{
	internal class QuoteCommand : ScriptCommand
	{
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			string reply = connection.InvokeFTPCommand(args, null).ReplyText;
			return new CommandResult(reply, reply);
		}

		public override string HelpMessage()
		{
			return "quote - run the supplied command on the server.";
		}
	}
}
