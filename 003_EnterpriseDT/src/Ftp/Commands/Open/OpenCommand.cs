/*
 * Script command that opens a secure connection. It takes host and port from the engine,
 * optionally overridden by an argument such as "host:21". It then copies license, credentials,
 * timeout, mode and port-range settings into a new secure connection. SFTP gets known-host and
 * key-based or password authentication; other protocols get client certificate and common-name
 * checks. Every failure returns a result built with true and a message. On success the connection
 * is switched to binary transfers and stored on the engine for later commands.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Net.Ftp.Ssl;
using System;
namespace Ftp.Commands.Open
{
	internal class OpenCommand : ScriptCommand
	{
		public OpenCommand()
		{
			MustBeConnected = false;
		}
		public override string HelpMessage()
		{
			return "open - Opens the connection to the remote server. The user and password must already be set via the set command. Can also use 'connect'. If the remote host is not already set, it must be supplied here (and will override any previous setting for this connection attempt). The port number can also be optionally supplied (but the host must be provided). e.g. open ftphost.example:21";
		}
		public override CommandResult Execute(ScriptEngine scriptengine, ExFTPConnection exFTPConnection, string command, string args)
		{
			// An open connection is refused outright, so a second open never replaces a live one.
			if (exFTPConnection != null && exFTPConnection.IsConnected)
			{
				string message = "Connection open - close before calling open";
				return new CommandResult(true, message, message);
			}
			string host = scriptengine.RemoteHost;
			int port = scriptengine.Port;
			if (args != null && args.Length > 0)
			{
				// "ftphost.example:21" gives host "ftphost.example" and port 21. "ftphost.example"
				// alone keeps the engine's port, and "host:abc" returns the port error below.
				string[] parts = args.Split(new char[1]
				{
					':'
				});
				host = parts[0];
				if (parts.Length > 1)
				{
					try
					{
						port = int.Parse(parts[1]);
					}
					catch (FormatException)
					{
						string message = "Could not determine port number: '" + args + "'";
						return new CommandResult(true, message, message);
					}
				}
			}
			try
			{
				SecureFTPConnection connection = new SecureFTPConnection();
				// The parameter is reassigned only locally. The caller sees the new connection
				// only through scriptengine.Ftp once the connect succeeds.
				exFTPConnection = connection;
				if (scriptengine.LicenseProperties == null)
				{
					string message = "License not found - cannot open connection";
					return new CommandResult(true, message, message);
				}
				exFTPConnection.LicenseOwner = scriptengine.LicenseProperties.LicenseOwner;
				exFTPConnection.LicenseKey = scriptengine.LicenseProperties.LicenseKey;
				exFTPConnection.Protocol = scriptengine.Protocol;
				exFTPConnection.UserName = scriptengine.User;
				exFTPConnection.Password = scriptengine.Password;
				exFTPConnection.ServerAddress = host;
				// A port of 0 or less leaves the connection's own default port.
				if (port > 0)
				{
					exFTPConnection.ServerPort = port;
				}
				// The engine timeout is multiplied by 1000, so 30 becomes 30000.
				exFTPConnection.Timeout = scriptengine.Timeout * 1000;
				exFTPConnection.ConnectMode = scriptengine.ConnectMode;
				exFTPConnection.CommandSent += new FTPMessageHandler(scriptengine.GetMessageListener().TI6dQBM0M);
				exFTPConnection.ReplyReceived += new FTPMessageHandler(scriptengine.GetMessageListener().G26HuNIV6);
				// The active-mode port range is copied only when both ends are positive.
				if (scriptengine.ActiveLowPort > 0 && scriptengine.ActiveHighPort > 0)
				{
					exFTPConnection.ActivePortRange.LowPort = scriptengine.ActiveLowPort;
					exFTPConnection.ActivePortRange.HighPort = scriptengine.ActiveHighPort;
				}
				SecureFTPConnection secureConnection = (SecureFTPConnection)exFTPConnection;
				// Engine validation on means automatic checking; off means none. The non-SFTP
				// branch may narrow this further.
				secureConnection.ServerValidation = (scriptengine.ServerValidation ? SecureFTPServerValidationType.Automatic : SecureFTPServerValidationType.None);
				if (scriptengine.Protocol == FileTransferProtocol.SFTP)
				{
					if (scriptengine.ServerPublicKey != null)
					{
						// An explicit server key and a known-hosts file can both be loaded. The
						// check below needs at least one when validation is on.
						secureConnection.KnownHosts.AddKnownHost(host, scriptengine.ServerPublicKey);
					}
					if (scriptengine.KnownHosts != null)
					{
						secureConnection.KnownHosts.LoadKnownHosts(scriptengine.KnownHosts);
					}
					if (scriptengine.ServerValidation && scriptengine.ServerPublicKey == null && scriptengine.KnownHosts == null)
					{
						string message = "Server public key or knownhosts must be supplied for server validation";
						return new CommandResult(true, message, message);
					}
					// A private key switches authentication to public key and needs a passphrase.
					// Without a key, password authentication is used.
					if (scriptengine.ClientPrivateKey != null)
					{
						if (scriptengine.ClientPrivateKeyPass == null)
						{
							string message = "Passphrase must be supplied for client private key";
							return new CommandResult(true, message, message);
						}
						secureConnection.ClientPrivateKeyFile = scriptengine.ClientPrivateKey;
						secureConnection.ClientPrivateKeyPassphrase = scriptengine.ClientPrivateKeyPass;
						secureConnection.AuthenticationMethod = EnterpriseDT.Net.Ssh.AuthenticationType.PublicKey;
					}
					else
					{
						secureConnection.AuthenticationMethod = EnterpriseDT.Net.Ssh.AuthenticationType.Password;
					}
				}
				else
				{
					if (scriptengine.ClientCertificate != null)
					{
						// A certificate without a passphrase is rejected before any attempt to
						// load it.
						if (scriptengine.ClientPassphrase == null)
						{
							string message = "Password must be supplied for client certificate";
							return new CommandResult(true, message, message);
						}
						try
						{
							secureConnection.ClientCertificate = SSLFTPCertificate.CreateFromFile(scriptengine.ClientCertificate, scriptengine.ClientPassphrase);
						}
						catch (Exception ex)
						{
							string message = "Failed to load client certificate: " + ex.Message;
							return new CommandResult(true, message, message);
						}
					}
					if (scriptengine.CommonName != null)
					{
						secureConnection.ServerCommonName = scriptengine.CommonName;
					}
					// This overrides the Automatic value set earlier, so the server certificate is
					// still checked but its name is not.
					if (scriptengine.ServerValidation && scriptengine.IgnoreCommonName)
					{
						secureConnection.ServerValidation = SecureFTPServerValidationType.AutomaticNoNameCheck;
					}
				}
				exFTPConnection.Connect();
			}
			catch (Exception ex)
			{
				// Any exception from setup or Connect is reported with host, port (only when above
				// 0) and the exception text.
				string message = "Failed to open connection to " + host + ((port > 0) ? (":" + Convert.ToString(port)) : "") + "\n\r" + ex.Message;
				return new CommandResult(true, message, message);
			}
			// Binary mode is set only after a successful connect, and the connection becomes the
			// engine's current one.
			exFTPConnection.TransferType = FTPTransferType.BINARY;
			scriptengine.Ftp = exFTPConnection;
			string openedMessage = "Opened connection to " + host + ((port > 0) ? (":" + Convert.ToString(port)) : "");
			return new CommandResult(openedMessage, openedMessage);
		}
	}
}
