/*
 * Implements open, which does not need an existing connection; it builds a new secure connection
 * from settings held on the interpreter. The argument may override the host and port in the form
 * host[:port], and a license must be present. The protocol selects either SSH-style setup (known
 * hosts, key or password authentication) or TLS setup (maximum SSL version, client certificate,
 * common name). Failures during setup and connect return an error result instead of throwing. On
 * success the transfer type is set to binary and the connection is stored in interpreter.Ftp.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Net.Ssh;

namespace OpenCommands
{
		/// <summary>
		/// FTPScript open command
		/// </summary>
		internal class OpenCommand : ScriptCommand
		{
				public OpenCommand()
				{
						MustBeConnected = false;
				}

				public override string HelpMessage()
				{
						return "open - Opens the connection to the remote server. The user and password" +
							   " must already be set via the set command. Can also use 'connect'. If" +
							   " the remote host is not already set, it must be supplied here (and will" +
							   " override any previous setting for this connection attempt)." +
							   " The port number can also be optionally supplied (but the host" +
							   " must be provided). e.g. open ftphost.example:21";
				}

				public override CommandResult Execute(ScriptEngine interpreter, ExFTPConnection
						ftp, string command, string argument)
				{
						// A live connection is never replaced; it must be closed before open is
						// called again.
						if (ftp != null && ftp.IsConnected)
						{
								var error = "Connection open - close before calling open";
								return new CommandResult(true, error, error);
						}
						
						var remoteHost = interpreter.RemoteHost;
						var port = interpreter.Port;
						if (argument != null && argument.Length > 0)
						{
								// "srv:2121" gives host "srv" and port 2121, while "srv" alone
								// keeps the port already stored on the interpreter.
								var h = argument.Split(':');
								remoteHost = h[0];
								if (h.Length > 1)
								{
										try
										{
												// A port that does not parse returns an error result
												// with a ScriptException attached, before any
												// connection object is created.
												port = int.Parse(h[1]);
										}
										catch (System.FormatException)
										{
												var error = "Could not determine port number: '"
														+ argument + "'";
												return new CommandResult(true, error, error,
													new ScriptException(error));
										}
								}
						}

						try
						{
								// The ftp parameter is overwritten with a new SecureFTPConnection,
								// so the instance passed in is not reused.
								ftp = new SecureFTPConnection();
								
								// The license check sits inside the try block, but it returns
								// before any connection property is set.
								if (interpreter.LicenseProperties == null)
								{
										string error = "License not found - cannot open connection";
										return new CommandResult(true, error, error);
								}
								ftp.LicenseOwner = interpreter.LicenseProperties.LicenseOwner;
								ftp.LicenseKey = interpreter.LicenseProperties.LicenseKey;
								ftp.Protocol = interpreter.Protocol;
								ftp.UserName = interpreter.User;
								ftp.Password = interpreter.Password;
								ftp.ServerAddress = remoteHost;
								// A port of zero or less leaves the connection's default port in
								// place.
								if (port > 0)
								{
										ftp.ServerPort = port;
								}
								// The interpreter holds the timeout in seconds and the connection
								// expects milliseconds, so 30 becomes 30000.
								ftp.Timeout = interpreter.Timeout * 1000;
								ftp.ConnectMode = interpreter.ConnectMode;
								// The listener's handlers are attached before Connect, so the
								// login exchange is also reported to the interpreter.
								ftp.CommandSent += interpreter.GetMessageListener().OnCommandSent;
								ftp.ReplyReceived += interpreter.GetMessageListener().OnReplyReceived;
								// The active port range is applied only when both bounds are
								// positive.
								if (interpreter.ActiveLowPort > 0 && interpreter.ActiveHighPort > 0)
								{
										ftp.ActivePortRange.LowPort = interpreter.ActiveLowPort;
										ftp.ActivePortRange.HighPort = interpreter.ActiveHighPort;
								}
								
								var sftp = (SecureFTPConnection) ftp;
								// Validation starts as Automatic or None, and the TLS branch below
								// may change it to AutomaticNoNameCheck.
								sftp.ServerValidation = interpreter.ServerValidation ? SecureFTPServerValidationType.Automatic : SecureFTPServerValidationType.None;
								
								if (interpreter.Protocol == FileTransferProtocol.SFTP
									|| interpreter.Protocol == FileTransferProtocol.SCP)
								{
										if (interpreter.ServerPublicKey != null)
										{
												// An explicitly supplied server key is registered
												// for remoteHost before any known-hosts source is
												// loaded.
												sftp.KnownHosts.AddKnownHost(remoteHost, interpreter.ServerPublicKey);
										}
										if (interpreter.KnownHosts != null)
										{
												sftp.KnownHosts.LoadKnownHosts(interpreter.KnownHosts);
										}
										// Server validation with neither a public key nor known
										// hosts fails here, before any connect attempt.
										if (interpreter.ServerValidation && interpreter.ServerPublicKey == null
												&& interpreter.KnownHosts == null)
										{
												var error = "Server public key or knownhosts must be supplied" +
														" for server validation";
												return new CommandResult(true, error, error);
										}
										// A client private key switches authentication to public
										// key, using its passphrase. Without a key, authentication
										// is by password.
										if (interpreter.ClientPrivateKey != null)
										{
												sftp.ClientPrivateKeyFile = interpreter.ClientPrivateKey;
												sftp.ClientPrivateKeyPassphrase = interpreter.ClientPrivateKeyPass;
												sftp.AuthenticationMethod = AuthenticationType.PublicKey;
										}
										else
										{
												sftp.AuthenticationMethod = AuthenticationType.Password;
										}
								}
								else
								{
										// DETECT leaves the connection's own maximum SSL version
										// unchanged.
										if (interpreter.MaxSSLVersion != SSLFTPSSLVersion.DETECT)
										{
												sftp.MaxSSLVersion = interpreter.MaxSSLVersion;
										}
										if (interpreter.ClientCertificate != null)
										{
												// A client certificate without a passphrase is
												// rejected before the certificate file is read.
												if (interpreter.ClientPassphrase == null)
												{
														var error = "Password must be supplied for client certificate";
														return new CommandResult(true, error, error);
												}
												try
												{
														sftp.ClientCertificate = SSLFTPCertificate.CreateFromFile(
															interpreter.ClientCertificate, 
															interpreter.ClientPassphrase);
												}
												catch (System.Exception e)
												{
														var error = "Failed to load client certificate: " + e.Message;
														return new CommandResult(true, error, error, new ScriptException(error));
												}
										}
										if (interpreter.CommonName != null)
										{
												sftp.ServerCommonName = interpreter.CommonName;
										}
										// Ignoring the common name only has an effect when
										// validation is switched on.
										if (interpreter.ServerValidation && interpreter.IgnoreCommonName)
										{
												sftp.ServerValidation = SecureFTPServerValidationType.AutomaticNoNameCheck;
										}
      								}   
      
								// Any exception from Connect, or from the setup above, is turned
								// into an error result that names the host and, if set, the port.
								ftp.Connect();
						}
						catch (System.Exception e)
						{
								var error = "Failed to open connection to " + remoteHost 
										 + ((port > 0) ?  ":" + System.Convert.ToString(port) : "") + "\n\r"
										 + e.Message;
								return new CommandResult(true, error, error, new ScriptException(error));
						}
						// This step and storing the connection run only after a successful
						// connect, so interpreter.Ftp is left untouched on failure.
						ftp.TransferType = FTPTransferType.BINARY;
						interpreter.Ftp = ftp;

						var message = "Opened connection to " + remoteHost + ((port > 0) ?
							":" + System.Convert.ToString(port) : "");
						return new CommandResult(message, message);
				}
		}
}
