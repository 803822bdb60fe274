/*
 * Entry point for the command-line shell. Main sets up logging and a ScriptEngine, then parses an
 * optional [user@]host[:port] argument and getopt-style options. Requests for the version, license
 * writing or help are handled next and end the process. Connection settings are then copied into
 * the interpreter and an optional configuration script is run. Finally Main either runs a command
 * script and exits, or optionally opens a connection and enters RunCommandLoop on standard input.
 * The interpreter is quit once the script or the loop ends.
 */
using System;
using System.IO;
using ShellHost;
using FileDownloadCommands;
using HelpCommands;
using LicenseCommands;
using LocalDeleteCommands;
using LocalRenameCommands;
using MultiDeleteCommands;
using MultiGetCommands;
using MakeDirectoryCommands;
using MultiPutCommands;
using OpenCommands;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.License;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using System.Reflection;

namespace ShellHost
{
		/// <summary>
		/// Command line FTP client that can run scripts or interactively.
		/// </summary>
		internal class CommandLineHost
		{
				/// <summary>
				/// Shared logger for the shell; InitLogging directs its output to a file.
				/// </summary>
				private static Logger logger = Logger.GetLogger("FTPShell");

				[STAThread]
				public static void Main(string[] args)
				{
					// Logging is set up first so that LogArgs and later failures are recorded.
					// InitLogging exits the process if the log file cannot be opened.
					InitLogging();
					LogArgs(args);
											
					ScriptEngine interpreter = null;
					try
					{
							// If the engine cannot be created, the process exits with code 1
							// before any arguments are parsed.
							interpreter = new ScriptEngine();
							interpreter.Debug = false;
							interpreter.EchoCommand = false;
					}
					catch (Exception e)
					{
							Console.Out.WriteLine("Failed to initialize: " + e.Message);
							Environment.Exit(1);
					}

					string user = null, password = null;
					string remoteHost = null;
					string scriptFile = null;
					string confFile = null;
					string licOwner = null;
					string licKey = null;
					int port = 0;
					string connectScript = null;
					bool debug = false;
					string cmdScriptFile = null;	
					bool skipConnect = false;
					bool writeRegistry = false;
					bool writeConfig = false;
					bool displayHelp = false;
					bool outputVersion = false;

					string error = "";
					bool errors = false;
					int optindex = 0;
											
					if (args.Length > 0)
					{												
							// Only a first argument that does not start with '-' is treated as the
							// host spec, and option parsing then starts at index 1 instead of 0.
							if (!args[0].Trim().StartsWith("-"))
							{
									remoteHost = args[0].Trim();
									optindex = 1;

									int index = 0;
									// The user part needs '@' after at least one character, so
									// "u@srv:2121" gives user "u", host "srv" and port 2121.
									if ((index = remoteHost.IndexOf('@')) > 0)
									{
											user = remoteHost.Substring(0, index);
											remoteHost = remoteHost.Substring(++index);
									}
									if ((index = remoteHost.IndexOf(':')) > 0)
									{
											string hostString = remoteHost;
											remoteHost = hostString.Substring(0, index);
											try
											{
													// A bad port records an error but parsing continues.
													// The error is printed only after the version and
													// license steps.
													port = Int32.Parse(hostString.Substring(++index)); 
											}
											catch (FormatException)
											{
													error = "Could not determine port number: '"
															+ args[0] + "'. ";
													errors = true;
											}
									}
																
							}
							// In the option string, letters followed by ':' take an argument and
							// the other letters are flags.
							GetOpt getopt = new GetOpt("FTPShell", args, optindex, "c:df:nhp:o:y:e:l:k:riv");
							int nextOption;																					
							while ((nextOption = getopt.Getopt()) != -1)
							{
									switch (nextOption)
									{
											case 'c':
													confFile = getopt.OptArg;
													break;
											
											case 'd':
													debug = true;
													break;
													
											case 'f':
													cmdScriptFile = getopt.OptArg;
													break;
											
											case 'n':
													skipConnect = true;
													break;
													
											case 'h':
													displayHelp = true;
													break;
											
											case 'p':
													password = getopt.OptArg;
													break;
													
											case 'i':
													writeConfig = true;
													break;
													
											case 'r':
													writeRegistry = true;
													break;
													
											case 'l':
													licOwner = getopt.OptArg;
													break;
													
											case 'k':
													licKey = getopt.OptArg;
													break;
											
											case 'v':
													outputVersion = true;
													break;

											// This case and the default both mark the command line
											// invalid. The parser's own messages are appended to
											// error below.
											case 63:
													errors = true;
													break;

											default:
													errors = true;
													break;
									}
							}							
							error += getopt.ErrorMessages;							
					}
											
					if (debug)
					{
							interpreter.Debug = true;
					}
					
					// The -v option prints the version and exits before license checks and before
					// parse errors are reported.
					if (outputVersion)
					{
							Console.Out.WriteLine(VersionCommand.VersionMessage(new ExFTPConnection()));
							Environment.Exit(0);
					}	
					
					LicenseProperties license = null;
					// A license is built only when both an owner and a key are given. An expired
					// license ends the process with code 1.
					if (licOwner != null && licKey != null)
					{
							license = new LicenseProperties(licOwner, licKey);
							if (license.ExpiryDate.CompareTo(DateTime.Now) < 0)
							{
									Console.Out.WriteLine("Supplied license is expired");
									Environment.Exit(1);
							}
					}
					
					// When both -r and -i are given, -r wins. Either one needs a license and exits
					// after writing it.
					if (writeRegistry || writeConfig)
					{
							if (license == null)
							{
									Console.Out.WriteLine("License owner and key must be supplied to write them to file or registry" );
									Environment.Exit(1);
							}
							if (writeRegistry)
							{
									// The registry key path is chosen by whether the license's
									// product id is ENTERPRISE.
									LicenseProperties.WriteLicenseDetailsToRegistry((license.ProductId == ProductID.ENTERPRISE ? "Software\\Enterprise Distributed Technologies\\zalvoTro PRO" : "Software\\Enterprise Distributed Technologies\\zalvoTro Express"), licOwner, licKey);
									Console.Out.WriteLine("License updated in registry");
									Environment.Exit(0);
							}
							else
							{
									// The config file name is the executable's file name plus
									// ".config", relative to the current directory. An existing
									// file is first copied to a ".bak" file.
									string fileName = Path.GetFileName(Assembly.GetExecutingAssembly().Location) + ".config";
									if (File.Exists(fileName))
									{
											File.Copy(fileName, fileName + ".bak");
									}
									LicenseProperties.WriteLicenseDetailsToConfig(fileName, licOwner, licKey);
									Console.Out.WriteLine("License written to configuration file");
									Environment.Exit(0);
							}
					}
					else if (license != null)
					{
							// A license from the command line is installed on the interpreter only
							// when nothing is being written.
							interpreter.LicenseProperties = license;
					}

					// Parse errors, including a bad port, are reported here, after the version and
					// license handling.
					if (errors)
					{
							Console.Out.WriteLine(error);
							Environment.Exit(1);
					}
					
					if (displayHelp)
					{
							Console.Out.WriteLine("[user@]host[:port]" +
							" [-c configfile] [-f scriptfile] [-d] [-n] [-h]" +
							" [-p password] [-l licenseowner]" +
							" [-k licensekey] [-r|-i]] [-v]");
							Console.Out.WriteLine("-c configfile   :  configuration script to run before connecting ");
							Console.Out.WriteLine("-f scriptfile   :  script to execute. Will terminate when script complete (no shell) ");
							Console.Out.WriteLine("-d              :  run with debug switched on ");
							Console.Out.WriteLine("-n              :  do not connect to the server (default is to connect ");
							Console.Out.WriteLine("                   if credentials and host supplied)");
							Console.Out.WriteLine("-h              :  display this help");
							Console.Out.WriteLine("-p password     :  set the user password");

							Console.Out.WriteLine("-l licenseowner :  specify the license owner." );
							Console.Out.WriteLine("-k licensekey   :  specify the license key");

							Console.Out.WriteLine("-r              :  update the registry with the supplied license owner and key");
							Console.Out.WriteLine("-i              :  write a configuration file with the supplied license owner and key");
							Console.Out.WriteLine("-v              :  print version details");
							Environment.Exit(0);
					}
					
					// Each value given on the command line is stored both as an interpreter
					// property and as a script variable.
					if (user != null)
					{
							interpreter.User = user;
							interpreter.SetVariable("user", user);
					}
					
					if (password != null)
					{
							interpreter.Password = password;
							// The password variable receives SetCommand.PASSWORD_VALUE instead of
							// the password itself.
							interpreter.SetVariable("password", SetCommand.PASSWORD_VALUE);
					}
					
					if (remoteHost != null)
					{
							interpreter.RemoteHost = remoteHost;
							interpreter.SetVariable("host", remoteHost);
					}
					
					if (port > 0)
					{
							interpreter.Port = port;
							interpreter.SetVariable("port", Convert.ToString(port));
					}

					if (confFile != null)
					{
							Console.Out.WriteLine("Processing configuration file " + confFile);

							// The configuration script runs after the command-line values have
							// been copied into the interpreter.
							ScriptResult result = interpreter.ExecuteScript(confFile, false);
							if (result.ForceScriptExit)
							{
									string message = "Failed to process configuration file " + confFile;
									Console.Out.WriteLine(message);

									// A failed configuration script is fatal only when a command
									// script is also given; otherwise the shell continues.
									if (cmdScriptFile != null)
									{
											logger.Warn(message);
											interpreter.Quit();
											Environment.Exit(1);
									}
							}
					}

					if (cmdScriptFile != null)
					{
							// Script mode always quits the interpreter and exits. The exit code is
							// 1 when the script forced an exit and 0 otherwise.
							ScriptResult result = interpreter.ExecuteScript(cmdScriptFile);
							interpreter.Quit();

							int exitValue = 0;
							if (result.ForceScriptExit)
							{
									exitValue = 1;
									Console.Out.Write("Failed to run script " + cmdScriptFile);
									if (result.LastException != null)
									{
										Console.Out.Write(" (" + result.LastException.Message + ")");
									}
									Console.Out.WriteLine(error);
							}
							Environment.Exit(exitValue);
					}

					// Because && binds tighter than ||, -n always skips connecting. Otherwise
					// connecting is skipped only when CanConnect is false and the user, password
					// or host is missing from the command line.
					if (!interpreter.CanConnect() && (user == null || password == null || remoteHost == null)
							|| skipConnect)
					{
							Console.Out.WriteLine("Not connected");
					}
					else
					{
							// A connection may already have been opened by the configuration
							// script.
							if (interpreter.Ftp != null && interpreter.Ftp.IsConnected)
							{
									Console.Out.WriteLine("Opened connection to " + interpreter.RemoteHost);
							}
							else
							{
									// The open command runs through the engine, so its output is
									// printed the same way as in the command loop.
									CommandResult result = interpreter.RunCommand("open");
									if (result != null)
									{
											if (interpreter.Debug)
											{
													string serverOutput = result.ServerMessageLog;
													if (serverOutput != null && serverOutput.Length > 0)
													{
															Console.Out.WriteLine(serverOutput);
													}
											}
									
											string output = result.ShellOutput;
											if (output != null)
											{
													Console.Out.WriteLine(output);
											}
											// if failed to connect exit shell
											if (result.ForceShellExit)
											{											
													Environment.Exit(1);
											}
									}
							}
					}

					// run the main loop
					try
					{
							// An IOException while reading input ends the shell with a message.
							// Quit runs in every case.
							RunCommandLoop(interpreter, Console.In, Console.Out);
					}
					catch (IOException ex)
					{
							Console.Out.WriteLine("Failed to read command: " + ex.Message);
					}
					finally
					{
							interpreter.Quit();
					}
			}
			
			/// <summary>
			/// Reads one line per prompt until the input ends or a command result asks the shell to
			/// exit. Blank lines are skipped without calling the engine.
			/// </summary>
			public static void RunCommandLoop(ScriptEngine interpreter, TextReader reader, TextWriter writer)
			{
					while (true)
					{
							writer.Write(GetPrompt(interpreter));
							string cmd = reader.ReadLine();
							// ReadLine returns null at the end of input, such as the end of a
							// piped file.
							if (cmd == null)
							{
									break;
							}
							cmd = cmd.Trim();
							if (cmd.Length == 0)
							{
									continue;
							}
							
							CommandResult result = interpreter.RunCommand(cmd.Trim());							
							if (result != null)
							{
									if (interpreter.Debug)
									{
											// The command is echoed only when both Debug and
											// EchoCommand are on.
											if (interpreter.EchoCommand)
											{
													writer.WriteLine(cmd);
											}
											string serverOutput = result.ServerMessageLog;
											if (serverOutput != null && serverOutput.Length > 0)
											{
													writer.WriteLine(serverOutput);
											}
									}
									
									string output = result.ShellOutput;
									if (output != null)
									{
											writer.WriteLine(output);
									}
									
									// The loop ends only after this result's output has been
									// written.
									if (result.ForceShellExit)
									{
											break;
									}
							}
					}
			}
			
			/// <summary>
			/// Builds a log directory under the user's local application data folder and creates it
			/// if missing. All log output at DEBUG level and above then goes to one file there.
			/// </summary>
			private static void InitLogging()
			{
					string logDir = Path.Combine(Environment.GetFolderPath(
							Environment.SpecialFolder.LocalApplicationData),
							"Contoso Software");
					logDir = Path.Combine(logDir, "zalvoTro PRO");
					logDir = Path.Combine(logDir, "log");
					
					if (!Directory.Exists(logDir))
					{
							Directory.CreateDirectory(logDir);
					}

					try
					{
							Logger.ClearAppenders();
							Logger.AddAppender(new FileAppender(Path.Combine(logDir, "edtftp.log")));
							Logger.CurrentLevel = Level.DEBUG;
					}
					catch (IOException e)
					{
							Console.Out.WriteLine("Failed to initialize: " + e.Message);
							Environment.Exit(1);
					}				

			}

			private static void LogArgs(string[] args)
			{
					if (args.Length == 0)
					{
							logger.Debug("No args supplied");							
					}
					else
					{
							for (int i = 0; i < args.Length; i++)
							{
									string value = args[i];
									// The password is masked both when it follows "-p" as a
									// separate argument and when it is attached, so "-psecret" is
									// logged as "-p********".
									if (i > 0 && args[i - 1] == "-p")
									{
											value = "********";
									}
									else if (value != null && value.StartsWith("-p") && value.Length > 2)
									{
											value = "-p********";
									}
									logger.Debug("args[" + i + "]=" + value);
							}
					}
			}
			
			/// <summary>
			/// The protocol is read again for each prompt, so a change of protocol shows on the
			/// next prompt. SCP and plain FTP both get "ftp&gt; ".
			/// </summary>
			private static string GetPrompt(ScriptEngine interpreter)
			{					
					if (interpreter.Protocol == FileTransferProtocol.SFTP)
					{
							return "sftp> ";
					}
					else if (interpreter.Protocol == FileTransferProtocol.FTPSExplicit
							|| interpreter.Protocol == FileTransferProtocol.FTPSImplicit)
					{
							return "ftps> ";
					}
					else
					{
							return "ftp> ";
					}
			}
		}
}
