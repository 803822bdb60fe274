/*
 * Holds SFTP response messages keyed by request id, so a thread that sends requests can block
 * until the matching response arrives from another thread. Producers call AddMessage2,
 * SetException or SetDisconnected, each under the object lock, and each signals an auto-reset
 * event. Readers call TakeMessage or WaitForMessage, which check for a stored failure and the open
 * state before looking up the id. A stored exception or disconnection is thrown to one reader only
 * and then cleared. After Close, every retrieval throws SFTPClosedException.
 */
namespace SftpMessaging
{
    using EnterpriseDT.Net.Ftp.Ssh;
    using EnterpriseDT.Util;
    using EnterpriseDT.Util.Debug;
    using SshDisconnection;
    using System;
    using System.Collections;
    using System.Threading;
		using System.Security;

    /// <summary>
    /// MessageStore is a thread safe way of sending data to and then waiting to read
    /// the response asynchronously
    /// </summary>
    internal class IResponseReader
    {
        private const int DefaultTimeout = 120000;

        private static Logger log;

        /// <summary>
        /// Not assigned in the constructor, so a new store starts OPEN, the enum's first value;
        /// only Close changes it.
        /// </summary>
        private MessageStoreState state;
        private AutoResetEvent messageEvent;
        private Hashtable messages;
        private Exception storedException;
        private int timeout;
        private DisconnectInfo disconnectInfo;

        internal enum MessageStoreState
        {
            OPEN,
            CLOSED
        }

        static IResponseReader()
        {
            log = Logger.GetLogger("SFTPMessageStore");
        }

        internal IResponseReader(int timeout) {
            messageEvent = new AutoResetEvent(false);
            this.timeout = DefaultTimeout;
            this.timeout = timeout;

            messages = new Hashtable();
        }

        /// <summary>
        /// Gets the current state of the message store
        /// </summary>
        /// <returns></returns>
        internal MessageStoreState GetState() {
            return state;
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

        internal void AddMessage2(SFTPMessage msg) {
            lock (this)
            {
                // Hashtable.Add throws ArgumentException if a response with the same request id is
                // still stored.
                messages.Add(msg.RequestId(), msg);
                log.Debug("AddMessage(" + msg.RequestId() + ") - added to store");

                // Wakes a waiter early; waiters also poll every 10 ms, so a signal consumed by
                // another waiter only delays them.
                messageEvent.Set();
            }
        }

        internal void SetException(Exception e) {
            lock (this) {
                storedException = e;
                messageEvent.Set();
            }
        }

				internal void SetDisconnected(DisconnectInfo e) {
					lock (this) {
						disconnectInfo = e;
						messageEvent.Set();
					}
				}

        /// <summary>
        /// Non-blocking lookup: returns null when the response has not arrived yet, but still
        /// throws a pending failure or the closed state first.
        /// </summary>
        internal SFTPMessage TakeMessage(int id) {
            lock (this)
            {
                // make sure the message store can receive a message
                // checked here too so we dont have to wait for the msg
                CheckState();
                var msg = (SFTPMessage)messages[id];
                if (msg != null)
                {
                    messages.Remove(id);
                    return msg;
                }
            }
            return null;
        }

        /// <summary>
        /// Takes no lock itself; TakeMessage and WaitForMessage call it while holding the lock. A
        /// stored exception takes priority over a disconnection, which takes priority over the
        /// closed state.
        /// </summary>
        internal void CheckState() {
            if (storedException != null)
            {
                Exception e = storedException;
                storedException = null; // we have thrown it now
                log.Debug("GetMessage - throwing stored exception");
                throw e;
            }
            if (disconnectInfo != null) {
                log.Debug("Disconnected unexpectedly (" + disconnectInfo.ToString() + ")");
                var e = new SFTPException(disconnectInfo.ToString());
                disconnectInfo = null; // we have thrown it now
                throw e;
            }
            if (state != MessageStoreState.OPEN)
            {
                string msg = "Message store not open for retrieving messages";
                log.Debug(msg);
                throw new SFTPClosedException(msg);
            }
        }

        internal SFTPMessage WaitForMessage(int id) {
            DateTime startTime = DateTime.Now;
            try
            {
                while (true)
                {
                    SFTPMessage msg;
                    lock (this)
                    {
                        CheckState();
                        msg = (SFTPMessage)messages[id];
                        if (msg != null)
                        {
                            messages.Remove(id);
                            return msg;
                        }
                    }
                    // Returns after at most 10 ms even without a signal, so the timeout below is
                    // checked regularly.
                    messageEvent.WaitOne(10, false);

                    // check for timeout
                    TimeSpan delta = DateTime.Now - startTime;
                    // A timeout of zero or less disables the limit; with 120000, for example, the
                    // call throws once more than two minutes pass without a matching response.
                    if ((delta.TotalMilliseconds > timeout) && (timeout > 0))
                    {
                        string s = "GetMessage timed out (request id=" + id + ")";
                        log.Error(s);
                        throw new SFTPException(s);
                    }
                }
            }
            catch (SFTPClosedException)
            {
                // pass these exceptions up
                throw;
            }
            catch (Exception ex)
            {
                // Other failures, including stored exceptions, disconnections and the timeout, are
                // logged before being rethrown; closed-store exceptions are rethrown above without
                // logging.
                log.Error(ex);
                throw;
            }
        }

        internal void Close() {
            lock (this)
            {
                state = MessageStoreState.CLOSED;
                // Pending responses are discarded, and waiting readers fail through CheckState on
                // their next poll.
                messages.Clear();
            }
        }
    }
}
