/*
 * Holds SFTP responses, keyed by request id, until the thread that sent each request collects
 * them. AddMessage2, SetException and SetDisconnected each store their value and signal
 * messageEvent. Callers use GetMessage to wait or TryTakeMessage to check once. Before any lookup,
 * ThrowIfFaulted turns a stored exception, a disconnect reason or a closed state into a thrown
 * exception. All shared state is guarded by locking on the instance.
 */
using System;
using System.Collections;
using System.Threading;

using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Util.Debug;

namespace SftpMessageStore
{

	internal class MessageStore
	{
		private static Logger log = Logger.GetLogger("SFTPMessageStore");

		internal MessageStore(int timeout)
		{
			this.timeout = timeout;
		}

		private MessageStoreState state;

		private AutoResetEvent messageEvent = new AutoResetEvent(false);
		private Hashtable messages = new Hashtable();
		private Exception storedException;
		/// <summary>
		/// The constructor body runs after this initializer, so the value passed to the constructor
		/// replaces 120000.
		/// </summary>
		private int timeout = 120000;
		private SshDisconnectReasons.DisconnectReason disconnectReason;

		internal MessageStoreState State
		{
			get
			{
				return state;
			}
		}

		internal int Timeout
		{
			get
			{
				return timeout;
			}
			set
			{
				timeout = value;
				log.Debug("Set timeout=" + timeout);
			}
		}

		internal enum MessageStoreState
		{
			OPEN = 0,
			
			CLOSED = 1
		}

		internal void AddMessage2(SFTPMessage message)
		{
			lock (this)
			{
				// Hashtable.Add throws if a message with the same request id is still waiting in
				// the store.
				messages.Add(message.RequestId(), message);
				log.Debug("AddMessage(" + message.RequestId() + ") - added to store");
				messageEvent.Set();
			}
		}

		internal void SetException(Exception ex)
		{
			lock (this)
			{
				storedException = ex;
				messageEvent.Set();
			}
		}

		internal void SetDisconnected(SshDisconnectReasons.DisconnectReason reason)
		{
			lock (this)
			{
				disconnectReason = reason;
				messageEvent.Set();
			}
		}

		internal SFTPMessage TryTakeMessage(int requestId)
		{
			lock (this)
			{
				ThrowIfFaulted();
				SFTPMessage sFTPMessage = (SFTPMessage)messages[requestId];
				if (sFTPMessage != null)
				{
					messages.Remove(requestId);
					return sFTPMessage;
				}
			}
			return null;
		}

		/// <summary>
		/// Callers hold the lock. A stored exception or disconnect reason is cleared as it is
		/// thrown, so each surfaces once, and both take precedence over the closed check. The state
		/// starts as OPEN because that is the enum's zero value.
		/// </summary>
		internal void ThrowIfFaulted()
		{
			if (storedException != null)
			{
				Exception ex;
				ex = storedException;
				storedException = null;
				log.Debug("GetMessage - throwing stored exception");
				throw ex;
			}
			else
			{
				if (disconnectReason != null)
				{
					log.Debug("Disconnected unexpectedly (" + disconnectReason.ToString() + ")");
					SFTPException exception;
					exception = new SFTPException(disconnectReason.ToString());
					disconnectReason = null;
					throw exception;
				}
				else
				{
					if (State != MessageStoreState.OPEN)
					{
						string error;
						error = "Message store not open for retrieving messages";
						log.Debug(error);
						throw new SFTPClosedException(error);
					}
				}
			}
		}

		internal SFTPMessage GetMessage(int requestId)
		{
			DateTime start = DateTime.Now;
			try
			{
				do
				{
					lock (this)
					{
						ThrowIfFaulted();
						SFTPMessage message = (SFTPMessage)messages[requestId];
						if (message != null)
						{
							messages.Remove(requestId);
							return message;
						}
					}
					// The wait lasts at most 10 ms, so elapsed time and faults are rechecked even
					// when no signal arrives.
					messageEvent.WaitOne(10, false);
				} while ((DateTime.Now - start).TotalMilliseconds <= timeout || !(timeout > 0));
				string error;
				error = "GetMessage timed out (request id=" + requestId + ")";
				log.Error(error);
				throw new SFTPException(error);
			}
			catch (SFTPClosedException)
			{
				// Closed-store errors are rethrown without the error logging that other failures,
				// the timeout included, receive below.
				throw;
			}
			catch (Exception ex)
			{
				log.Error(ex);
				throw;
			}
		}

		internal void Close()
		{
			lock (this)
			{
				state = MessageStoreState.CLOSED;
				messages.Clear();
			}
		}
	}
}
