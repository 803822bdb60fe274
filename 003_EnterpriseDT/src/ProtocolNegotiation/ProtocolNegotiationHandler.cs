using System;
using EnterpriseDT.Util.Debug;
using YiqxLe0Z3vBfXchlHv9;
using ProtocolNegotiation;
using System.Text;
using NQtIuX0DD4jT4IpucvJ;
using FhWEdP0X89gI0l7fPje;
using TransportStreams;
using fANgBZ0JL3qk4U9kD9d;
using HAIhWHrkStr7ir3v2tO;
using System.IO;

namespace ProtocolNegotiation {
	/// <summary>
	/// Reads the server version line during protocol negotiation.
	/// </summary>
	internal class ProtocolNegotiationHandler : ConnectionBase, TransportStream, IVersionNegotiator {

		private static Logger     log            = 
			Logger.GetLogger("ProtocolNegotiationHandler");
		private static string     versionPrefix             = "SSH-";
		//Check the length to avoid reading the entire SSH output and
		//not finding the version string.
		private static int        maxVersionLength   = 255;
		// Used for synchronized access to the server version string,
		// the line terminator and the surplus bytes, and protects the
		// method which is used to read data from the server.
		protected object          SyncLock        = new object();
		protected string          ServerVersion            = null;
		protected ITransport Transport = null;
		private StringBuilder     versionBuffer       = new StringBuilder();
		protected string          LineTerminator    = null;
		private byte[]            surplusBytes     = new byte[0];
		private bool              versionLineRead = false;
		private bool              negotiationComplete   = false;
		// Two internal functions which are used to read information
		// about protocol negotiation from multiple threads.
		internal byte[] GetSurplusBytes() {
			// Returns the array itself, not a copy; callers share it with this handler.
			lock( SyncLock ) {
				return surplusBytes;
			}
		}
		internal bool GetNegotiationComplete() { 
			lock( SyncLock ) {
				return negotiationComplete;
			}
		}
		// Those functions read the server version and the line terminator
		// in a thread safe manner from multiple threads.
		public string GetServerVersion() {
			lock( SyncLock ) {
				return ServerVersion;
			}
		}
		public string GetLineTerminator() {
			lock( SyncLock ) {
				return LineTerminator;
			}
		}
		/// <summary>
		/// Create a ProtocolNegotiationHandler for a transport.
		/// </summary>
		public ProtocolNegotiationHandler(ITransport s) {
			Transport = s;
		}

		/// <summary>
		/// Processes data received from the server.
		/// <br>
		/// Pre: None<br>
		/// Post: Data has been handled according to the protocol
		/// </summary>
		/// <param name="data">Array containing data</param>
		/// <param name="offset">Start of data to process</param>
		/// <param name="length">Length of data to process</param>
		public void ReceiveData(byte[] data, 
							    int offset, int length) {
			lock( SyncLock ) {
				try {
					log.Debug("offset=" + offset
						+ "," + "length=" + length);
					string serverVersion = "";
					int c=0;
					MemoryStream ms = 
						new MemoryStream(data, offset, length);
					
					// The prefix scan stops once "SSH-" is in the buffer or 255 chars are held, so
					// preamble lines before the version are kept too; only the text from the
					// prefix onward becomes the version.
					if (!versionLineRead) {
					    while ((c = ms.ReadByte()) != -1 && 
							    (versionBuffer.ToString().IndexOf(versionPrefix) < 0
							    && versionBuffer.Length < maxVersionLength))
						    versionBuffer.Append((char)c);
											
						// Append the rest until we get EOL.
						if (c != -1)
							versionBuffer.Append((char)c);
						// Reads up to the newline, which is consumed and not appended; c stays
						// '\n' only when the line ended inside this chunk.
						while ((c = ms.ReadByte()) != '\n' && 
							    (versionBuffer.Length < maxVersionLength 
							    && c != -1))
							versionBuffer.Append((char)c);
						
						// Check for block.
						if (versionBuffer.ToString().ToUpper().Trim().StartsWith("BLOCK")) {
							log.Error("Connection actively blocked by server. Read: '" + versionBuffer.ToString() + "'");
							throw new ProtocolException("Connection actively blocked by server", versionBuffer.ToString());
						}

						// Check if version line received.
						int pos = versionBuffer.ToString().IndexOf(versionPrefix);
						// No prefix yet in this chunk: keep the partial buffer and wait for the
						// next ReceiveData call.
						if ( pos < 0 ) {
							if (versionBuffer.Length >= maxVersionLength) {
								log.Error("Failed to find version prefix. Read: '" + versionBuffer.ToString() + "'");
								throw new ProtocolException("Missing version prefix", versionBuffer.ToString());
							}
							log.Debug("Waiting for rest of version line. Read: '" + versionBuffer.ToString() + "'");
							return;
						}
				
						serverVersion = versionBuffer.ToString().Substring( pos );
				
						// Ensure that we read the server version line.
						if (serverVersion.Length >= versionPrefix.Length && c == '\n') {
							versionLineRead = true;
					
							// The terminator is inferred from a trailing '\r' before the consumed
							// '\n', e.g. "SSH-2.0-x\r" gives "\r\n", "SSH-2.0-x" gives "\n".
							LineTerminator = 
								serverVersion.ToString().EndsWith("\r")
								? "\r\n"
								: "\n";
					
							ServerVersion = serverVersion.TrimEnd(new char[] { '\n', '\r' });
							log.Info("Server version = '"+ServerVersion+"'");
							
							// Register the server version.
							VersionRegistry.RegisterServerVersion(ServerVersion);
						} else {
							// Hitting exactly 255 characters without a newline means the line can
							// never complete within the limit.
							if ( versionBuffer.Length == maxVersionLength) {
								log.Error("Failed to find end of line. Read: '" + versionBuffer.ToString() + "'"); 
								throw new ProtocolException("Missing line terminator", versionBuffer.ToString());
							}
					
							// If End of File then we should wait for the rest
							// because it could be sent later.
							if (c == -1) {
								log.Debug("Waiting for rest of version line. Read: '" + versionBuffer.ToString() + "'");
								return;
							}
						}
					} else {
						log.Debug("More data arrived after protocol negotiation completed");
					}
				
					// Any bytes after the version line belong to the next protocol stage, so they
					// are appended to earlier surplus rather than dropped.
					c = ms.ReadByte();
					if (c >= 0) {
						// There are further bytes in buffer!
						MemoryStream surplusStream = new MemoryStream();
						try {
							if (this.surplusBytes.Length > 0)
								surplusStream.Write(this.surplusBytes, 0, 
									surplusBytes.Length);
						
							surplusStream.WriteByte((byte)c);
							while ((c = ms.ReadByte()) >= 0)
								surplusStream.WriteByte((byte)c);
								surplusBytes = surplusStream.ToArray();
								log.Debug(this.surplusBytes.Length 
								+ " surplus bytes available");
						}
						finally {
							if (surplusStream != null) ((IDisposable)surplusStream).Dispose();
						}
					}
											
					// Reached only after the version line was read, or on later calls; early
					// returns above leave this false.
					negotiationComplete = true;
					this.NotifyNegotiationComplete();
										
				} catch ( Exception e ) {
					// Errors are not rethrown; they go to OnError so the receiving thread keeps
					// its loop.
					log.Error(e.Message);
					OnError(e, e.Message);
				}
			}
		}

		/// <summary>
		/// Passes an error on to the connection.
		/// </summary>
		/// <param name="e">The exception.</param>
		/// <param name="msg">The detail message.</param>
		public void OnError(Exception e, string msg) {
			lock( SyncLock ) {
				NotifyError(e);
			}
		}

		/// <summary>
		/// Tells the connection that it has been closed.
		/// </summary>
		public void OnClosed() {
			lock( SyncLock ) {
				NotifyClosed();
			}
		}
	}
}
