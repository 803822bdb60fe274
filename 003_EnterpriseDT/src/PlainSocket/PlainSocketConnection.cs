using System;
using System.Net.Sockets;
using System.Threading;
using System.Timers;
using EnterpriseDT.Util.Debug;
using TransportStreams;
using tCdtXY0v53goUVoeWPY;
namespace PlainSocket {
	/// <summary>
	/// Defines plain connection to SSH server
	/// </summary>
	internal class PlainSocketConnection : StreamBase {
		// Logger used by the PlainSocket class.
		private static Logger  log = 
			Logger.GetLogger("PlainSocket");
		// Socket used to connect with remote SSH server.
		private Socket         socket  =  null;
		// Flag which describe the state of socket.
		private bool           closed       =  false;
		// Reading thread ( connection management thread ).
		Thread                 receiveThread  =  null;
		// Socket connection timeout.
		private int            timeout   =  0;
		// Used to stop polling.
		private System.Timers.Timer pollTimer = null;

		/// <summary>
		/// Creates socket and initilizes SSh connection
		/// </summary>
		/// <param name="socket">existing connected socket</param>
		/// <param name="handler">protocol handler to dispatch received data</param>
		/// <param name="timeout">socket timeout in ms</param>
		/// <param name="logTag">tag used for logging</param>
		internal PlainSocketConnection(Socket socket, 
			TransportStream handler, int timeout,
			ILogTag logTag) : base(handler, logTag) {
			// A timeout of zero or less means no poll timer, so a receive can wait forever.
			this.socket = socket;
			closed  = false;
			this.timeout = timeout;
			if (timeout > 0) {
				pollTimer = new System.Timers.Timer(timeout);
				// One-shot timer: it fires once per started wait, and ReceiveLoop restarts it
				// before each poll.
				pollTimer.AutoReset = false;
				pollTimer.Elapsed += new 
					System.Timers.ElapsedEventHandler(OnPollTimeout);
			}
		}

		/// <summary>
		/// Closes the socket when the poll times out
		/// </summary>
		private void  OnPollTimeout(object source,
			ElapsedEventArgs e) {
			// Runs on a timer thread; Close makes the blocked Poll or Receive fail, which ends
			// ReceiveLoop through its catch blocks.
			try {
				Logger.SetTag(Yw4AFUlX8aw);
				log.Warn("Closing socket as poll timed out");
				pollTimer.Stop();
				Close();
			} finally {
				Logger.ClearTag();
			}
		}
		
		/// <summary>
		/// Write buffer down the socket
		/// </summary>
		/// <param name="data">byte buffer</param>
		/// <param name="offset">offset in buffer</param>
		/// <param name="length">length of data</param>
		internal override void Write(byte[] data, 
			int offset, int length) {
			socket.Send(data,offset,length, SocketFlags.None);
			log.Debug("Sent {0} bytes (NoDelay={1}, SendBufferSize={2}, ReceiveBufferSize={3})", length, 
				socket.NoDelay, socket.SendBufferSize, 
				socket.ReceiveBufferSize);
		}

		/// <summary>
		/// Write byte down the socket
		/// </summary>
		/// <param name="data">byte to send</param>
		internal override void WriteByte(byte data) {
			byte[] txData = new byte[1];
			txData[0] = data;
			socket.Send(txData,0,1, SocketFlags.None);
			log.Debug("Sent 1 byte "
				+ "(NoDelay={0}, SendBufferSize={1}, ReceiveBufferSize={2})",
				socket.NoDelay, socket.SendBufferSize, 
				socket.ReceiveBufferSize);
		}
		
		internal override void Flush() {}

		internal override void Close() {
			// The flag is set before closing so ReceiveLoop does not start another wait.
			closed = true;
			socket.Close();
			if (pollTimer != null)
				pollTimer.Dispose();
		}
		
		internal void StartReceiving() {
			receiveThread  = new Thread(new 
				ThreadStart(ReceiveLoop));
			receiveThread.Start();
		}

		/// <summary>
		/// Thread which receives data from server
		/// </summary>
		private void ReceiveLoop() {
			byte [] buf = new byte[65536];
			try {
				Logger.SetTag(Yw4AFUlX8aw);
				log.Debug("Starting Receive thread");
				// Each pass arms the timer, blocks with no limit in Poll, then stops the timer
				// once data or an error arrives.
				while (!closed) {
					try {
						// Start the timer.	
						if (pollTimer != null)
							pollTimer.Start();
						// Wait for data.
						socket.Poll(-1, SelectMode.SelectRead);
						int read = socket.Receive(buf);
						
						// Stop the timer.
						if (pollTimer != null)
							pollTimer.Stop();
			
						log.Debug("Receive received " + read
							+ " bytes");
						if (read > 0) {
							vd7AFGlhgGG.ReceiveData(buf,0,read);
						}
						else {
							// Zero bytes read means the peer closed; closed is not set here, so
							// the loop keeps going until Receive throws.
							vd7AFGlhgGG.OnClosed();
						}
					}
					catch(ObjectDisposedException) {
						// Raised when Close disposed the socket, including after a poll timeout.
						closed = true;
						vd7AFGlhgGG.OnClosed();
					}
					catch(Exception e)	{
						log.Warn("Socket error: " + e.Message);
						closed = true;
						vd7AFGlhgGG.OnClosed();
					}
				}
				log.Debug("Receive thread finished.");
			}
			finally {
				Logger.ClearTag();
			}
		}
			
		/// <summary>
		/// Socket Timeout.
		/// </summary>
		internal int Timeout {
			set {
				// Only the stored value changes; a timer made in the constructor keeps its
				// original interval.
				timeout = value;
			}
			get {
				return timeout;
			}
		}

		/// <summary>
		/// Returns true if there is
		/// data available to be read.
		/// </summary>
		internal override bool HasPendingData() {
			// Counts only bytes already buffered by the socket and does not block.
			return socket.Available > 0;
		}

	}
}
