/*
 * Runs a console FTP scripting tool. Main first sets up a debug-level file log and logs the
 * arguments with passwords and keys masked. It then parses an optional [user@]host[:port] and the
 * GetOpt switches, and handles version, license and help requests, each of which ends the process.
 * Otherwise it passes the parsed connection details to one ScriptEngine and runs any configuration
 * script. After that it either runs a single script and exits with its status, or opens a
 * connection and hands the engine to RunInteractiveShell, quitting the engine in a finally block
 * once the shell ends.
 */
using System;
using System.IO;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.License;
using System.Reflection;

namespace FtpShell
{
	/// <summary>
	/// Provides scripting capability against an FTP server. 
	/// The intent is to provide a simple console-based tool where you can test scripts against an FTP server.    
	/// </summary>
	class ShellProgram
	{
        /// <summary>
        /// Static logger used to trace the masked arguments and to warn when the configuration
        /// script fails.
        /// </summary>
        private static Logger log = 
            Logger.GetLogger("FTPShell");

		/// <summary>
		/// The main entry point for the application.
		/// 
		/// Syntax: cmd [user@]host[:port] [-c configfile] [-f scriptfile] [-p password] [-d] [-n] [-h]
		///         
		/// -f scriptfile   :  script to execute. Will terminate when script complete (no shell)
		/// -c configfile   :  configuration script to run before connecting 
		/// -d              :  run with debug switched on
		/// -n              :  do not connect to the server (default is to connect
		///                    if credentials and host supplied)
		/// -h              :  display help
		/// -p password     :  set password
		/// -l licenseowner :  license owner
		/// -k licensekey   :  license key
		/// -r              :  Update registry with license owner and key
		/// -i              :  Write license owner and key to the configuration file
		/// -v              :  show version details
		/// </summary>
		[STAThread]
		public static void  Main(System.String[] args)
		{
	            
            // add local app data directory where log will go
            var appData = Environment.GetFolderPath(
                Environment.SpecialFolder.LocalApplicationData);
            // The log directory is built under the user's local application data folder, one
            // Path.Combine per level; CreateDirectory also creates any missing intermediate
            // folders.
            var logDir = Path.Combine(appData, "IxroRio");
            logDir = Path.Combine(logDir, "zalvoTro PRO");
            logDir = Path.Combine(logDir, "log");
            if (!Directory.Exists(logDir))
            {
                Directory.CreateDirectory(logDir);
            }

			try 
			{
                // Existing appenders are cleared first so output goes only to edtftp.log; an
                // IOException while opening it ends the process with code 1 before any argument is
                // read.
                Logger.ClearAppenders();
                Logger.AddAppender(
                        new FileAppender(Path.Combine(logDir, "edtftp.log")));
				Logger.CurrentLevel = Level.DEBUG;
			}
			catch (System.IO.IOException e)
			{
				System.Console.Out.WriteLine("Failed to initialize: " + e.Message);
				System.Environment.Exit(1);
			}
			                             
			if (args.Length > 0) 
			{
				for (int i=0; i<args.Length; i++)
				{
					string arg = args[i];
					// Both password forms are masked before logging: the value after a separate -p
					// or -k becomes ********, and a joined form such as -pabc becomes -p********.
					// A bare -p is logged as is, since its length is 2.
					if (i > 0 && (args[i - 1] == "-p" || args[i - 1] == "-k"))
						arg = "********";
					else if ((arg.StartsWith("-p") || arg.StartsWith("-k")) && arg.Length > 2)
						arg = arg.Substring(0, 2) + "********";
					log.Debug("args[" + i + "]=" + arg);
				}
			} 
			else 
			{
				log.Debug("No args supplied");
			}
         
			ScriptEngine engine = null;
			try 
			{
				// The engine starts with Debug and EchoCommand off; the -d switch later turns
				// Debug on, which is what makes server message logs print.
				engine = new ScriptEngine();
				engine.Debug = false;
				engine.EchoCommand = false;
			}
			catch (System.Exception e) 
			{
				System.Console.Out.WriteLine("Failed to initialize: " + e.Message);
				System.Environment.Exit(1);
			}
			
			System.String user = null;
			System.String password = null;
			System.String host = null;
			System.String licenseOwner = null;
			System.String licenseKey = null;
			bool createRegistryLicKey = false;
			bool createFileLicKey = false;
			int port = 0;
			System.String script = null;
			System.String config = null;
			bool noConnect = false;
			bool showHelp = false;
			bool showVersion = false;
			// errorMessages collects host/port parse errors and GetOpt errors; stopOnError makes
			// Main print them and exit with code 1, but only after version and license handling.
			System.String errorMessages = "";
			bool stopOnError = false;
			bool batch = false;
			int offset = 0;
			if (args.Length > 0) 
			{
				// first thing on the line could be [user@]host[:port]. host is
				// mandatory
				if (!args[0].Trim().StartsWith("-"))
				{
					// offset 1 makes GetOpt skip this positional argument. Example: u@h:21 gives
					// user u, then host h and port 21; the > 0 tests mean a leading @ or : stays
					// inside the host text.
					host = args[0].Trim();
					offset = 1;
					
					// check for user
					int atIndex;
					if ((atIndex = host.IndexOf('@')) > 0) 
					{
						user = host.Substring(0, (atIndex) - (0));
						host = host.Substring(atIndex + 1);
					}
                    
					// check for port
					int colonIndex;
					if ((colonIndex = host.IndexOf(':')) > 0) 
					{
						System.String po = host;
						host = po.Substring(0, (colonIndex) - (0));
						try 
						{
							// A non-numeric port such as h:abc raises FormatException, which is
							// recorded here, so the run stops with exit code 1 instead of
							// connecting.
							port = (System.Convert.ToInt32(po.Substring(colonIndex + 1)));
						}
						catch (System.FormatException e) 
						{
							errorMessages = "Could not determine port number: '" + args[0] + "'. ";
							stopOnError = true;
						}
					}
				}
				
				// Letters followed by a colon in the spec string take an argument. Any character
				// GetOpt returns that the switch does not list falls into default and stops the
				// run like an error.
				GetOpt g = new GetOpt("FTPShell", args, offset, "c:df:nhp:o:y:e:l:k:riv");
				int c;
				while ((c = g.Getopt()) != -1)
				{
					switch (c)
					{
						
						case 'c':
							
							config = g.OptArg;
							break;
						
						// -d sets noConnect, whose only effect below is to turn engine.Debug on;
						// -n sets batch, which is what keeps the shell from opening a connection.
						case 'd':
							
							noConnect = true;
							break;
						
						case 'f':
							
							script = g.OptArg;
							break;
						
						case 'n':
							
							batch = true;
							break;
						
						case 'h':
							
							showHelp = true;
							break;
						
						case 'p':
							
							password = g.OptArg;
							break;
						
						case 'i':
							
							createFileLicKey = true;
							break;
						
						case 'r':
							
							createRegistryLicKey = true;
							break;
						
						case 'l':
							
							licenseOwner = g.OptArg;
							break;
						
						case 'k':
							
							licenseKey = g.OptArg;
							break;
						
						case 'v':
							
							showVersion = true;
							break;
						
						case '?': 
							stopOnError = true;
							break;
						
						default: 
							stopOnError = true;
							break;
						
					}
				}
				errorMessages += g.ErrorMessages;
			}
			if (noConnect)
			{
				engine.Debug = true;
			}
			// Version output happens before the license checks and before any parse error is
			// reported, and it exits with code 0.
			if (showVersion)
			{
				System.Console.Out.WriteLine(VersionCommand.VersionMessage(new ExFTPConnection()));
				System.Environment.Exit(0);
			}
			
			//
			// Parse the license details
			//
			LicenseProperties license = null;
			// A license is built only when both owner and key are given; an expiry date earlier
			// than now ends the run with code 1.
			if (licenseOwner != null && licenseKey != null)
			{
				license = new LicenseProperties(licenseOwner, licenseKey);
				if (license.ExpiryDate.CompareTo(System.DateTime.Now) < 0)
				{
					System.Console.Out.WriteLine("Supplied license is expired");
					System.Environment.Exit(1);
				}
			}
			
			//
			// Process a request to update the license details
			//
			if (createRegistryLicKey || createFileLicKey)
			{
				if (license == null)
				{
					System.Console.Out.WriteLine("License owner and key must be " + 
						"supplied to write them to file or registry");
					System.Environment.Exit(1);
				}
				
				// When both -r and -i are given, only the registry is written. ProductId 0 selects
				// the key path ending in zalvoTro PRO, and any other value selects the Express
				// path.
				if (createRegistryLicKey)
				{
					System.String regPath = null;
					if ((int)license.ProductId == 0)
					{
						regPath = "Software\\IxroRio\\zalvoTro PRO";
					}
					else 
					{
						regPath = "Software\\IxroRio\\zalvoTro Express";
					}
					
					LicenseProperties.WriteLicenseDetailsToRegistry(regPath, 
						licenseOwner, licenseKey);
					System.Console.Out.WriteLine("License updated in registry");
					System.Environment.Exit(0);
				}
				else 
				{
                    // Only the file name of the executing assembly is kept, so the .config file is
                    // read and written relative to the current working directory. An existing one
                    // is first copied to .bak, overwriting any earlier backup.
                    string assemblyPath = Assembly.GetExecutingAssembly().Location;
                    string assemblyFileName = Path.GetFileName(assemblyPath);
                    string configFileName = assemblyFileName + ".config";
                    
					if (File.Exists(configFileName))
					{
						File.Copy(configFileName, configFileName + ".bak", true);
					}
					LicenseProperties.WriteLicenseDetailsToConfig(configFileName, 
						licenseOwner, licenseKey);

					System.Console.Out.WriteLine("License written to configuration file");
					System.Environment.Exit(0);
				}
			}
			else if (license != null)
			{
				// Without -r or -i, a valid license is only handed to the engine for this session.
				engine.LicenseProperties = license;
			}
			
			// Errors are reported only here, so a version request or a license write still
			// succeeds even if other arguments failed to parse.
			if (stopOnError) 
			{
				System.Console.Out.WriteLine(errorMessages);
				System.Environment.Exit(1);
			}
			
			if (showHelp) 
			{
				Help();
				System.Environment.Exit(0);
			}
			
			// Each value given is set on the engine and also exposed as a script variable. For the
			// password, the variable gets SetCommand.PASSWORD_VALUE, while the real text goes only
			// to engine.Password. port stays 0 when absent, so the engine's own port is left
			// alone.
			if (user != null) 
			{
				engine.User = user;
				engine.SetVariable("user", user);
			}
			if (password != null) 
			{
				engine.Password = password;
				engine.SetVariable("password", SetCommand.PASSWORD_VALUE);
			}
			if (host != null) 
			{
				engine.RemoteHost = host;
				engine.SetVariable("host", host);
			}
			if (port > 0) 
			{
				engine.Port = port;
				engine.SetVariable("port", System.Convert.ToString(port));
			}
            
            // run config script first
            if (config != null)
            {
                System.Console.Out.WriteLine("Processing configuration file " + config);
                // The config script runs before any connection. If it forces an exit, the run
                // aborts only when a -f script was also given; in shell mode the message is
                // printed and startup continues.
                var r = engine.ExecuteScript(config, false);
                if (r.ForceScriptExit)
                {
                    var message = "Failed to process configuration file " + config;
                    System.Console.Out.WriteLine(message);
                    if (script != null)
                    {
                        // can't run the script - bolt
                        log.Warn(message);
                        engine.Quit();
				        System.Environment.Exit(1);
                    }
                }
			}   
            
			// Just run the script and return
			if (script != null) 
			{
				// Script mode never reaches the shell. The engine is quit, and the exit code is 1
				// when the script forced an exit, otherwise 0; on failure the last exception
				// message and any argument errors are printed.
				ScriptResult res = engine.ExecuteScript(script);
				engine.Quit();
				int exitCode = 0;
				if (res.ForceScriptExit) 
				{
					exitCode = 1;
					System.Console.Out.Write("Failed to run script " + script + 
						(res.LastException == null ? "" : " (" + res.LastException.Message + ")"));
					System.Console.Out.WriteLine(errorMessages);
				}
				System.Environment.Exit(exitCode);
			}
			
			// && binds tighter than ||, so this reads (cannot connect and any of user, password or
			// host missing) or batch. With -n the shell starts unconnected even when all
			// credentials are supplied; a connection already opened, for instance by the config
			// script, is only reported.
			if (!engine.CanConnect() && (user == null || password == null || host == null) || batch) 
			{
				System.Console.Out.WriteLine("Not connected");
			}
			else if (engine.Ftp != null && engine.Ftp.IsConnected) 
			{
				System.Console.Out.WriteLine("Opened connection to " + engine.RemoteHost);
			}
			else 
			{
				// Otherwise the shell's own open command connects. Its server log is shown only in
				// debug mode, and a result that forces a shell exit ends the process with code 1
				// before the shell starts. Inside this block, log names the string, not the static
				// Logger.
				CommandResult r = engine.RunCommand("open");
				if (r != null) 
				{
					if (engine.Debug)
					{
						System.String log = r.ServerMessageLog;
						if (log != null && log.Length > 0) 
						{
							System.Console.Out.WriteLine(log);
						}
					}
					System.String text = r.ShellOutput;
					if (text != null) 
					{
						System.Console.Out.WriteLine(text);
					}
					if (r.ForceShellExit) 
					{
						System.Environment.Exit(1);
					}
				}
			}
            try 
            {
                // An IOException while reading the console ends the shell with a message. The
                // finally quits the engine whether the shell ended by end of input, a forced exit
                // or an error.
                RunInteractiveShell(engine, System.Console.In, System.Console.Out);
            }
            catch (IOException e)
            {
                System.Console.Out.WriteLine("Failed to read command: " + e.Message);
            }
            finally 
            {
                engine.Quit();
            }
		}
		
		/// <summary>
		/// Run script until stop (Quit) encountered, or signalled from a command. 
		/// </summary>
		/// <param name="engine">must be initialized</param>
		/// <param name="reader">input stream to read commands from</param>
		/// <param name="writer">output stream for responses</param>
		public static void  RunInteractiveShell(ScriptEngine engine, System.IO.TextReader reader, System.IO.TextWriter writer)
		{
			// The loop ends only when ReadLine returns null at end of input or a command result
			// sets ForceShellExit. Blank lines are skipped without running anything, and a null
			// result writes nothing.
			while (true) 
			{	
				// determine client type and output appropriate prompt
				writer.Write(CurrentClientString(engine));
				
				// get input
				System.String command = reader.ReadLine();
				
				// check input stream is available
				if (command == null)
				    break;
				
				// do nothing for empty lines
				command = command.Trim();
				if (command.Length == 0)
					continue;
				
				CommandResult res = engine.RunCommand(command.Trim());
				if (res != null) 
				{
					if (engine.Debug) 
					{
						// Echoing the command needs both Debug and EchoCommand, and it happens
						// after the command has already run.
						if (engine.EchoCommand)
							writer.WriteLine(command);
						System.String log = res.ServerMessageLog;
						if (log != null && log.Length > 0) 
						{
							writer.WriteLine(log);
						}
					}
					System.String text = res.ShellOutput;
					if (text != null) 
					{
						writer.WriteLine(text);
					}
					if (res.ForceShellExit)
					{
						break;
					}
				}
			}
		}

        /// <summary>
        /// Return the FTP client type
        /// </summary>
        /// <param name="script">script engine</param>
        /// <returns>client type</returns>
        private static System.String CurrentClientString(ScriptEngine script)
        {
            // The protocol is re-read before every prompt: SFTP gives sftp>, either FTPS mode
            // gives ftps>, and anything else gives ftp>.
            if (script.Protocol == FileTransferProtocol.SFTP)
                return "sftp> ";
            else if (script.Protocol == FileTransferProtocol.FTPSExplicit || 
                 script.Protocol == FileTransferProtocol.FTPSImplicit)
                return "ftps> ";
            else 
                return "ftp> ";
        }

		/// <summary>
		/// Display help to the user
		/// </summary>
		private static void  Help()
		{
            // Prints the syntax line and one line per switch to standard output; Main exits with
            // code 0 afterwards.
            string syntax = "[user@]host[:port] [-c configfile] [-f scriptfile] [-d] [-n] [-h] " +
				"[-p password] [-l licenseowner] [-k licensekey] " +
                "[-r|-i]] [-v]";
			System.Console.Out.WriteLine(syntax);
			System.Console.Out.WriteLine("-c configfile   :  configuration script to run before connecting ");
			System.Console.Out.WriteLine("-f scriptfile   :  script to execute. Will terminate when script complete (no shell) ");
			System.Console.Out.WriteLine("-d              :  run with debug switched on ");
			System.Console.Out.WriteLine("-n              :  do not connect to the server (default is to connect ");
			System.Console.Out.WriteLine("                   if credentials and host supplied)");
			System.Console.Out.WriteLine("-h              :  display this help");
			System.Console.Out.WriteLine("-p password     :  set the user password");
			System.Console.Out.WriteLine("-l licenseowner :  specify the license owner.");
			System.Console.Out.WriteLine("-k licensekey   :  specify the license key");
			System.Console.Out.WriteLine("-r              :  update the registry with the supplied license owner and key");
			System.Console.Out.WriteLine("-i              :  write a configuration file " + 
				"with the supplied license owner and key");
			System.Console.Out.WriteLine("-v              :  print version details");
		}
	}
}
