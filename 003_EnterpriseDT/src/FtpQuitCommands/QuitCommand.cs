/*
 * Runs the script quit command. It closes an open connection, or, when none is open, tells the
 * shell to exit.
 */
namespace FtpQuitCommands;

using System;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Net.Ftp;

internal class QuitCommand : ScriptCommand
{
    public QuitCommand()
    {
        // The command may run without a connection, which makes the exit branch reachable.
        this.MustBeConnected = false;
    }

    public override CommandResult Execute(ScriptEngine se, ExFTPConnection pc, string ic, string cm)
    {
        if (pc != null && pc.IsConnected)
        {
            try
            {
                pc.Close();
                return new CommandResult("Successfully closed connection", "Closed connection");
            }
            catch (Exception)
            {
                // If the normal close throws, Close(true) is called instead and a plain result is
                // returned.
                pc.Close(true);
                return new CommandResult("Closed connection", "Closed connection");
            }
        }
        else
        {
            CommandResult res = new CommandResult("Closing session", "Closing session");
            // Only the unconnected branch sets ForceShellExit; closing a live connection leaves
            // the session running.
            res.ForceShellExit = true;
            return res;
        }
    }

    public override string HelpMessage()
    {
        return "quit (bye,close,exit) - close the current connection, or if unconnected quit the session.";
    }
}
