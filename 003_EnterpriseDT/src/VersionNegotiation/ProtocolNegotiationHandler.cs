/*
 * Reads the server's SSH identification line from incoming data, which may arrive split over
 * several OnData calls, then marks itself ready for waiting threads. Bytes are gathered until the
 * "SSH-" prefix and a line feed have been seen, with a cap of 255 characters. The line from the
 * prefix onward becomes the server version, and any bytes after it are kept as surplus for the
 * next protocol stage. Failures are stored as the error state instead of being thrown to the
 * caller. State is read and written under SyncRoot.
 */
using EnterpriseDT.Util.Debug;
using ReceiveState;
using Ssh.Channels;
using Ssh.Events;
using System;
using System.IO;
using System.Text;

namespace VersionNegotiation;

internal class ProtocolNegotiationHandler : ReceiveStateBase, IChannelSink, IConnectionListener
{
	internal byte[] GetSurplusBytes()
	{
		lock (SyncRoot)
		{
			return surplusBytes;
		}
	}

	internal bool IsNegotiationComplete()
	{
		lock (SyncRoot)
		{
			return negotiationComplete;
		}
	}

	public string GetServerVersion()
	{
		lock (SyncRoot)
		{
			return ServerVersion;
		}
	}

	public string GetLineTerminator()
	{
		lock (SyncRoot)
		{
			return LineTerminator;
		}
	}

	public ProtocolNegotiationHandler(SshOptions.ChannelOptions options)
	{
		ConnectionOptions = options;
	}

	public void OnData(byte[] data, int offset, int length)
	{
		lock (SyncRoot)
		{
			try
			{
				log.Debug("offset=" + offset + ",length=" + length);
				string line = "";
				int current = 0;
				MemoryStream input = new MemoryStream(data, offset, length);
				if (!versionReceived)
				{
					// Text before the prefix, line feeds included, is collected too and later
					// dropped by the Substring. Each byte becomes one char.
					while ((current = input.ReadByte()) != -1 && (versionLine.ToString().IndexOf(VersionPrefix) < 0 && versionLine.Length < MaxVersionLength))
					{
						versionLine.Append((char)current);
					}
					if (current != -1)
					{
						// The loop stops on the byte after the prefix without storing it, so that
						// byte is added here; for SSH-2.0-X, the '2' is appended at this point.
						versionLine.Append((char)current);
					}
					while ((current = input.ReadByte()) != 10 && versionLine.Length < MaxVersionLength && current != -1)
					{
						versionLine.Append((char)current);
					}
					// A leading BLOCK, in any letter case and after trimming, means the server
					// refused the connection.
					if (versionLine.ToString().ToUpper().Trim()
						.StartsWith("BLOCK"))
					{
						log.Error("Connection actively blocked by server. Read: '" + versionLine.ToString() + "'");
						throw new ProtocolErrors.BlockedConnectionException("Connection actively blocked by server", versionLine.ToString());
					}
					int prefixIndex = versionLine.ToString().IndexOf(VersionPrefix);
					if (prefixIndex < 0)
					{
						if (versionLine.Length >= MaxVersionLength)
						{
							log.Error("Failed to find version prefix. Read: '" + versionLine.ToString() + "'");
							throw new ProtocolErrors.BlockedConnectionException("Missing version prefix", versionLine.ToString());
						}
						log.Debug("Waiting for rest of version line. Read: '" + versionLine.ToString() + "'");
						return;
					}
					line = versionLine.ToString().Substring(prefixIndex);
					// The line is complete only when a line feed ended the read. For example,
					// SSH-2.0-X followed by CR LF gives the terminator CR LF and the version
					// SSH-2.0-X; the line feed itself is not stored.
					if (line.Length >= VersionPrefix.Length && current == 10)
					{
						versionReceived = true;
						LineTerminator = (line.ToString().EndsWith("\r") ? "\r\n" : "\n");
						ServerVersion = line.TrimEnd('\n', '\r');
						log.Info("Server version = '" + ServerVersion + "'");
						SshVersionTracking.VersionRegistry.RegisterServerVersion(ServerVersion);
					}
					else
					{
						if (versionLine.Length == MaxVersionLength)
						{
							log.Error("Failed to find end of line. Read: '" + versionLine.ToString() + "'");
							throw new ProtocolErrors.BlockedConnectionException("Missing line terminator", versionLine.ToString());
						}
						if (current == -1)
						{
							log.Debug("Waiting for rest of version line. Read: '" + versionLine.ToString() + "'");
							return;
						}
					}
				}
				else
				{
					log.Debug("More data arrived after protocol negotiation completed");
				}
				// Whatever follows the version line, or all of the data once the version has been
				// received, is appended to the surplus bytes kept from earlier calls.
				current = input.ReadByte();
				if (current >= 0)
				{
					using MemoryStream surplus = new MemoryStream();
					if (surplusBytes.Length != 0)
					{
						surplus.Write(surplusBytes, 0, surplusBytes.Length);
					}
					surplus.WriteByte((byte)current);
					while ((current = input.ReadByte()) >= 0)
					{
						surplus.WriteByte((byte)current);
					}
					surplusBytes = surplus.ToArray();
					log.Debug(surplusBytes.Length + " surplus bytes available");
				}
				negotiationComplete = true;
				SetReady();
			}
			catch (Exception ex)
			{
				log.Error(ex.Message);
				// OnError is entered again under the same lock, which the monitor allows, and it
				// records the exception.
				OnError(ex, ex.Message);
			}
		}
	}

	public void OnError(Exception error, string message)
	{
		lock (SyncRoot)
		{
			SetError(error);
		}
	}

	public void OnClosed()
	{
		lock (SyncRoot)
		{
			SetClosed();
		}
	}

	private static Logger log = Logger.GetLogger("ProtocolNegotiationHandler");

	private static string VersionPrefix = "SSH-";

	private static int MaxVersionLength = 255;

	protected object SyncRoot = new object();

	protected string ServerVersion;

	protected SshOptions.ChannelOptions ConnectionOptions;

	protected string LineTerminator;

	private bool versionReceived;

	private bool negotiationComplete;

	private StringBuilder versionLine = new StringBuilder();

	private byte[] surplusBytes = new byte[0];
}
