/*
 * Implements protect and its aliases. It is allowed only when the product supports FTPS and the
 * protocol is explicit FTPS. The protection level comes from the command name ("private" or
 * "clear") or from the argument (private/p or clear/c, case-insensitive). It is then sent through
 * the active SSL client's Prot call.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Net.Ftp.Script;

namespace ProtectCommands
{
		/// <summary>
		/// Prot command
		/// </summary>
		internal class ProtectCommand : ScriptCommand
		{
				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						if (!interpreter.IsFtpsSupported()) 
						{
								var error = "protect is not supported in this product";
								return new CommandResult(true, error, error);
						}

						if (interpreter.Protocol != FileTransferProtocol.FTPSExplicit) 
						{
								var error = "protect can only be called for the ftps protocol";
								return new CommandResult( true, error, error);
						}
																
						// Every branch that continues past this point overwrites this initial
						// value.
						var level = SSLFTPDataProtectionType.Private;
						// The command name is compared case-sensitively, while the argument is
						// upper-cased on both sides, so "prot P" and "prot p" both select Private.
						if (command.Equals("private") || argument.ToUpper().Equals("private".ToUpper()) || argument.ToUpper().Equals("p".ToUpper())) 
						{
								level = SSLFTPDataProtectionType.Private;
						}
						else if (command.Equals("clear") || argument.ToUpper().Equals("clear".ToUpper()) || argument.ToUpper().Equals("c".ToUpper()))
						{
								level = SSLFTPDataProtectionType.Clear;
						}
						else 
						{
								// Any other input returns an error, and the connection's
								// protection level stays unchanged.
								var error = "'" + argument + "' is not 'private' or 'clear'";
								return new CommandResult(true, error, error);
						}
						((SSLFTPClient) ftp.ActiveClient).Prot(level);        
						// The success text uses the command name as typed, so "prot c" reports
						// "prot succeeded".
						return new CommandResult(command + " succeeded", command + " succeeded");
				}

				public override string HelpMessage()
				{
						return "protect (prot) - Change the protection level of the data channel. Supported options are 'clear' (or 'c') to set data channels to unencrypted and "
								+ " 'private' (or 'p') to set data channels to encrypted. e.g. 'protect clear' or 'prot c'. "
								+ "Alternatively 'private' has the same effect as 'protect private', and 'clear' has the same effect as 'protect clear'. ";
				}
		}
}
