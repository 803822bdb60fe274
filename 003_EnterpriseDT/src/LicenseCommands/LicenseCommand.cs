/*
 * Implements the license command, which does not need a connection. An argument of exactly two
 * whitespace-separated parts replaces the interpreter's license. The command then reports whether
 * the current license is a trial or production one, and whether it has expired.
 */
using System.Text;
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Util.License;

namespace LicenseCommands
{
		/// <summary>
		/// FTP script license command 
		/// </summary>
		internal class LicenseCommand : ScriptCommand
		{
				public LicenseCommand()
				{
						MustBeConnected = false;
				}

				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, String command, String argument)
				{
						if (argument.Trim().Length > 0)
						{
								// Split() with no separators splits on whitespace. Any part count
								// other than two, such as one part, or three parts from a double
								// space, leaves the current license unchanged without an error.
								String[] args = argument.Split();
								if (args.Length == 2)
								{
										interpreter.LicenseProperties = new LicenseProperties(args[0], args[1]);
								}
						}
					
						StringBuilder sb = new StringBuilder();
						
						LicenseProperties license = interpreter.LicenseProperties;
						if (license != null)
						{
								String expires = license.ExpiryDate.ToString();
								String title = "Production licence";
								if (license.IsTrial())
								{
										title = "Trial licence";
								}
								sb.Append(title);										
							
								// The expiry date is compared with the local current time. A past
								// date prints "has expired" instead of the date.
								if (license.ExpiryDate.CompareTo(DateTime.Now) < 0)
								{
										sb.Append(" has expired");
								}
								else
								{
										sb.Append(" expires ").Append(expires);
								}
						}
						else
						{
								sb.Append("No license found");
						}											
			
						return new CommandResult(null, sb.ToString());						
				}
				
				public override String HelpMessage()
				{
						return "license (licence) - display license details.";
				}
		}
}
