#region Using directives
using System;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp.Ssh;
#endregion

namespace ScpChannel {
	/// <summary>
	/// A channel which receives data in SCP and passes it on to
	/// the buffer that has been set, recording whether the operation
	/// completed cleanly.
	/// </summary>
	internal class ScpChannelReceiver : ChannelReceivers.IChannelReceiver {
	
		private static EnterpriseDT.Util.Debug.Logger log;
		/// <summary>
		/// Null until a buffer is assigned, and reset to null once the channel closes.
		/// </summary>
		private ScpBuffers.ScpDataBuffer sink = null;

		/// <summary>
		/// Only set by MarkEof; closing the channel alone never marks success.
		/// </summary>
		private bool eofReached = false;

		private ScpSessions.ScpSession session;
		public ScpChannelReceiver(ScpSessions.ScpSession session) {
			this.session = session;
		}

		/// <summary>
		/// The buffer that received data is written to
		/// </summary>
		internal ScpBuffers.ScpDataBuffer Sink {
			get {
				return sink;
			}
			set {
				sink = value;
			}
		}

		/// <summary>
		/// Returns the type of the session.
		/// </summary>
		/// <value>"SCP".</value>
		public string ChannelType {
			
			get {
				return "SCP";
			}
		}
		
		/// <summary>
		/// We are receiving data from the server.
		/// </summary>
		/// <param name="data">An array holding the requested data.</param>
		/// <param name="offset">The offset of the data in the array.</param>
		/// <param name="msglen">The length in bytes of the data.</param>
		public void ReceiveData(byte[] data, int offset, int msglen) {
			log.Debug("OnData(len=" + msglen + ")");
			if (sink != null) {
				// Data arriving after close, or before a buffer is set, is dropped with a warning.
				sink.Write(data, offset, msglen);
			} else {
                log.Warn("Null buffer!");
			}
		}

		/// <summary>
		/// Return whether the operation succeeded
		/// </summary>
		internal bool IsEofReached {
			get {
				// Locks on this to pair with MarkEof so the flag is read consistently across
				// threads.
				lock(this) {
					// A closed session is reported as an exception even when the flag was set, so
					// callers cannot mistake a dropped connection for completion.
					if (session.IsClosed()) {
						throw new SFTPException("Connection closed unexpectedly");
					}
					return eofReached;
				}
			}
		}
		
		/// <summary>
		/// The channel has closed. 
		/// </summary>
		public void OnChannelClosed() {
			log.Debug("Channel closed");

			// send EOF event signal into buffer so that the reader
			// of it will see it in time
			if (sink != null) {
				// The end signal must reach the buffer before the reference is cleared, or a
				// reader waiting on it would never be released.
				sink.SignalEnd();

				// so that no other OnData events etc are
				// sent any consumer of this data
				sink = null;
			}
		}
		
		/// <summary>
		/// The EOF of the data in the channel has been reached. No more data will be sent later
		/// on.
		/// </summary>
		public void OnChannelEof() {
			log.Debug("Channel EOF");
		}

		/// <summary>
		/// Extended data in SSH
		/// </summary>
		/// <param name="datatype">The type of data present</param>
		/// <param name="data">An array holding the extended data.</param>
		public void OnExtendedData(int datatype, byte[] data) {
			log.Debug("Extended data received");
		}

		/// <summary>
		/// Records that the operation completed cleanly.
		/// </summary>
		public void MarkEof() {
			lock(this) {
				eofReached = true;
			}
		}

		/// <summary>
		/// The channel reported an error.
		/// </summary>
		/// <param name="e">Thrown exception.</param>
		/// <param name="reason">The error message received from the server.</param>
		public void OnChannelError(Exception e, string reason) {
			log.Error("Received channel error: " + reason);
			if (sink != null) {
				// The error is attached to the buffer so its reader can raise it; after close the
				// error is only logged.
				sink.Exception = e;
			}
		}

        public void OnChannelRequest(byte id, byte[] data, int offset, int length)
        {
        }

	    static ScpChannelReceiver() {
			log = EnterpriseDT.Util.Debug.Logger.GetLogger("SCPChannelReceiver");
		}
	}
}
