/*
 * Implements the help command, which does not need a connection. With no argument it lists every
 * key of the interpreter's command map. With an argument it looks up the lowercased name and
 * returns that command's own HelpMessage. An unknown name yields an error followed by the full
 * list, which ConnectionListHelpMsg builds by walking the map's entries.
 */
using System;
using System.Text;
using System.Collections;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;

namespace HelpCommands
{
		/// <summary>
		/// FTP script shell help command
		/// </summary>
		internal class HelpCommand : ScriptCommand
		{
				public HelpCommand()
				{
						MustBeConnected = false;
				}

				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
					ftp, String command, String argument)
				{					
						Hashtable commandMap = interpreter.CommandMap;
						StringBuilder sb = new StringBuilder();
						String error = null;
						// A null argument and an empty argument both select the full command list.
						if (argument == null || argument.Length == 0)
						{
								sb.Append(ConnectionListHelpMsg(commandMap));
						}
						else
						{              										
								// The argument is lowercased before the lookup, so "Echo" and
								// "echo" find the same map entry.
								ScriptCommand helpedCommand = (ScriptCommand) commandMap[argument.ToLower()];
		        			    
								if (helpedCommand != null)
								{
										sb.Append(helpedCommand.HelpMessage());
								}
								else
								{
										error = "Unknown command '" + argument + "'";
										sb.Append(error).Append("\n\r");
										sb.Append(ConnectionListHelpMsg(commandMap));
								}
						}
						
						// When an error is set, its text goes in the first CommandResult slot and
						// the help text in the second; on success the first slot is null.
						return new CommandResult(error, sb.ToString());
				}
				
				public override String HelpMessage()
				{
						return "help - print a general help message listing commands, " +
								"or a specific message if a command name is supplied," +
								" e.g. help echo";
				}
				
				private String ConnectionListHelpMsg(Hashtable commandMap)
				{
				StringBuilder sb = new StringBuilder();
				sb.Append("Supported commands are ");								
								
						// Hashtable enumeration order is unspecified, so the order of names in the
						// list can vary. A comma is added only when another entry follows, so
						// three keys give "a,b,c".
						IDictionaryEnumerator list = commandMap.GetEnumerator();
						bool more = list.MoveNext();
						while (more)
				{                                       										
										string cmdText = (string)list.Key;
        			        
										sb.Append(cmdText);										
        			        
										more = list.MoveNext();
										if (more) sb.Append(",");
								}
                                        
								sb.Append(".\n\rFor detailed help on each command type " +
										   "'help command'.");								
			
				return sb.ToString();
				}
		}
}
