/*
 * Reads the SSH identification line from incoming bytes that may arrive split over several calls.
 * Bytes gather in versionBuffer until the "SSH-" prefix appears and a line feed follows, within
 * 255 characters. It then records the version without its line ending, notes a CR LF or LF
 * terminator and calls mrKotS10lQm. Bytes after the line, and all later data, go to surplusData;
 * failures, such as a reply starting with "BLOCK", are passed to OnError.
 */
using System;
using System.IO;
using System.Text;
using EnterpriseDT.Util.Debug;
using bJvr1JVvvbrLAYmg7fs;
using CnM6VI88OlcojPo3DvZ;
using gwigorNkXvckmVgQJJ;
using hZ5BiAs86n3HL1reAsc;
using ProtocolSinks;
using amQm1LEYdmIcY7LiGy;

namespace Ssh.Negotiation
{
	internal class ProtocolNegotiationHandler : ProtocolHandlerBase, IProtocolSink, IProtocolNegotiation
	{
		private static Logger log;

		private static string versionPrefix;

		private static int maxVersionLength;

		protected string serverVersion;

		protected SshConnection connection;

		private StringBuilder versionBuffer;

		protected string lineTerminator;

		private byte[] surplusData;

		private bool negotiated;

		public ProtocolNegotiationHandler(SshConnection connection)
		{
			versionBuffer = new StringBuilder();
			surplusData = new byte[0];
			this.connection = connection;
		}

		internal byte[] SurplusData()
		{
			return surplusData;
		}

		public string ServerVersion()
		{
			return serverVersion;
		}

		public string LineTerminator()
		{
			return lineTerminator;
		}

		public void OnDataReceived(byte[] data, int offset, int length)
		{
			try
			{
				log.Debug("offset=" + offset + ",length=" + length);
				string versionLine = "";
				int current = 0;
				MemoryStream input = new MemoryStream(data, offset, length);
				if (!negotiated)
				{
					// The prefix test runs on the whole buffer, so text from earlier calls counts,
					// and anything before the prefix, whole lines included, stays in the buffer.
					while ((current = input.ReadByte()) != -1 && versionBuffer.ToString().IndexOf(versionPrefix) < 0 && versionBuffer.Length < maxVersionLength)
					{
						versionBuffer.Append((char)current);
					}
					// The byte read when the loop ended was consumed but not yet stored, so it is
					// stored here unless the input ran out.
					if (current != -1)
					{
						versionBuffer.Append((char)current);
					}
					// The line feed that ends this loop is consumed but never stored, so a CR LF
					// line is kept ending in CR.
					while ((current = input.ReadByte()) != 10 && versionBuffer.Length < maxVersionLength && current != -1)
					{
						versionBuffer.Append((char)current);
					}
					if (versionBuffer.ToString().ToUpper().Trim()
						.StartsWith("BLOCK"))
					{
						log.Error("Connection actively blocked by server. Read: '" + versionBuffer.ToString() + "'");
						throw new ProtocolException("Connection actively blocked by server", versionBuffer.ToString());
					}
					int prefixIndex = versionBuffer.ToString().IndexOf(versionPrefix);
					// No prefix yet, input exhausted and room left: keep the buffered text and
					// wait for the next call.
					if (prefixIndex < 0 && current == -1 && versionBuffer.Length < maxVersionLength)
					{
						log.Debug("Waiting for rest of version line");
						return;
					}
					if (prefixIndex < 0)
					{
						log.Error("Not an SSH server. Read: '" + versionBuffer.ToString() + "'");
						throw new ProtocolException("Not an SSH server", versionBuffer.ToString());
					}
					versionLine = versionBuffer.ToString().Substring(prefixIndex);
					// Example: "SSH-2.0-x\r\n" arriving whole leaves "SSH-2.0-x\r" in the buffer
					// with current 10, giving lineTerminator "\r\n" and serverVersion "SSH-2.0-x".
					if (versionLine.Length >= versionPrefix.Length && current == 10)
					{
						negotiated = true;
						lineTerminator = (versionLine.EndsWith("\r") ? "\r\n" : "\n");
						serverVersion = versionLine.TrimEnd('\n', '\r');
						log.Info("Server version = '" + serverVersion + "'");
						ServerVersionTracker.SetServerVersion(serverVersion);
						mrKotS10lQm();
					}
					else
					{
						// Reaching exactly 255 characters without a line feed is fatal; otherwise
						// running out of input means waiting for more.
						if (versionBuffer.Length == maxVersionLength)
						{
							log.Error("Failed to find end of line. Read: '" + versionBuffer.ToString() + "'");
							throw new ProtocolException("Missing line terminator", versionBuffer.ToString());
						}
						if (current == -1)
						{
							log.Debug("Waiting for rest of version line");
							return;
						}
					}
				}
				else
				{
					log.Debug("More data arrived after protocol negotiation completed");
				}
				// Bytes left after the line feed, or every byte once negotiated, are appended to
				// surplusData.
				current = input.ReadByte();
				if (current >= 0)
				{
					using (MemoryStream surplus = new MemoryStream())
					{
						if (surplusData.Length > 0)
						{
							surplus.Write(surplusData, 0, surplusData.Length);
						}
						surplus.WriteByte((byte)current);
						while ((current = input.ReadByte()) >= 0)
						{
							surplus.WriteByte((byte)current);
						}
						surplusData = surplus.ToArray();
						log.Debug(surplusData.Length + " surplus bytes available");
					}
				}
			}
			catch (Exception ex)
			{
				log.Error(ex.Message);
				OnError(ex, ex.Message);
			}
		}

		public void OnError(Exception error, string message)
		{
			V2IotIn5CA1(error);
		}

		public void OnClosed()
		{
			NotifyClosed();
		}

		static ProtocolNegotiationHandler()
		{
			log = Logger.GetLogger("ProtocolNegotiationHandler");
			versionPrefix = "SSH-";
			maxVersionLength = 255;
		}
	}
}
