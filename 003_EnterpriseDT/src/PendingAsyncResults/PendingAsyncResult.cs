/*
 * Tracks one pending asynchronous operation and hands its result to callers. The result is
 * delivered either through a callback or by blocking on a lazily created wait handle.
 * NotifyCompleted records the outcome and runs the callback with the caller's lock released. It
 * then signals the handle, which WaitForCompletion blocks on. Both methods, and the handle getter,
 * lock on the instance. An error can be staged with SetException and delivered later by
 * CompleteWithStoredException.
 */
using System;

using EnterpriseDT.Util.Debug;

using System.Threading;

namespace PendingAsyncResults
{
    internal class PendingAsyncResult : IAsyncResult
    {
        private bool completed;
        private object asyncState;
        /// <summary>
        /// When set, the completing thread must already hold this lock, because NotifyCompleted
        /// exits it around the callback and re-enters it afterwards.
        /// </summary>
        private object callerLock;
        private ManualResetEvent waitHandle;
        private Exception asyncException;
        private AsyncCallback callback;
        /// <summary>
        /// Stays null unless debug logging was enabled when the instance was built, so every log
        /// call below is skipped otherwise.
        /// </summary>
        private Logger log = null;
        private static object idLock;
        private static long nextId;
        private long id;

        internal PendingAsyncResult(AsyncCallback callback, object state, object callerLock)
        {
            asyncState = state;
            completed = false;
            this.callerLock = callerLock;
            this.callback = callback;
            lock (idLock)
            {
                // The shared counter is read and advanced under a static lock, so concurrent
                // constructors get distinct ids counting up from 0.
                id = nextId++;
            }
            if (Logger.CurrentLevel.GetLevel() >= Level.DEBUG.GetLevel()) { log = Logger.GetLogger("AsyncResult"); }
        }

        public void CompleteWithStoredException()
        {
            NotifyCompleted(GetException());
        }

        public void NotifyCompleted(Exception exception)
        {
            bool notify = false;
            lock (this)
            {
                // The callback runs only on the first completion, but every call still replaces
                // the stored exception.
                notify = callback != null && !completed;
                if (log != null) { log.Log(Level.ALL, "Notify setting completed: {0} {1}", new object[] { exception == null ? "null" : exception.Message, id }); }
                asyncException = exception;
                completed = true;
            }
            try
            {
                if (notify)
                {
                    if (log != null) { log.Log(Level.ALL, "Notify callback: {0}", new object[] { id }); }
                    if (callerLock != null)
                    {
                        // Releasing the caller's lock lets the callback take it or start follow-up
                        // work without deadlocking against the completing thread.
                        System.Threading.Monitor.Exit(callerLock);
                    }
                    // Callback exceptions are logged and swallowed, so the handle below is still
                    // signalled.
                    try { callback(this); }
                    catch (Exception ex) { if (log != null) { log.Error("Exception thrown by receive callback", ex); } }
                }
            }
            finally
            {
                if (notify && callerLock != null)
                {
                    // Re-acquired in the finally block so the caller holds its lock again even if
                    // the callback path throws.
                    Monitor.Enter(callerLock);
                }
                lock (this)
                {
                    if (log != null) { log.Log(Level.ALL, "Notify setting wait: {0}", new object[] { id }); }
                    ((ManualResetEvent)AsyncWaitHandle).Set();
                }
            }
        }

        public bool WaitForCompletion(int timeout)
        {
            bool signalled;
            lock (this)
            {
                if (completed)
                {
                    if (log != null) { log.Log(Level.ALL, "WaitOne completed: {0}", new object[] { id }); }
                    return true;
                }
                // A timeout of 0 means wait without limit, since it becomes -1 for WaitOne.
                if (timeout == 0) { timeout = -1; }
                if (log != null) { log.Log(Level.ALL, "WaitOne begin: {0} {1}", new object[] { timeout, id }); }
                // The instance lock is released during the wait, because NotifyCompleted needs it
                // to set the handle.
                Monitor.Exit(this);
                signalled = AsyncWaitHandle.WaitOne(timeout, false);
                Monitor.Enter(this);
                if (log != null) { log.Log(signalled ? Level.ALL : Level.DEBUG, "WaitOne end: {0} {1}", new object[] { signalled, id }); }
                return signalled;
            }
        }

        public WaitHandle AsyncWaitHandle
        {
            get
            {
                WaitHandle handle;
                lock (this)
                {
                    // The handle starts in the current completion state, so one created after
                    // completion is already signalled.
                    if (waitHandle == null) { waitHandle = new ManualResetEvent(completed); }
                    handle = waitHandle;
                }
                return handle;
            }
        }

        public Exception GetException()
        {
            return asyncException;
        }

        public void SetException(Exception exception)
        {
            if (log != null) { log.Log(Level.ALL, "Setting AsyncException: {0}", new object[] { exception != null ? exception.Message : "null" }); }
            asyncException = exception;
        }

        public bool IsCompleted => completed;
        public bool CompletedSynchronously => false;
        public object AsyncState => asyncState;

        public long GetId()
        {
            return id;
        }

        static PendingAsyncResult()
        {
            idLock = new object();
            nextId = 0L;
        }
    }
}
