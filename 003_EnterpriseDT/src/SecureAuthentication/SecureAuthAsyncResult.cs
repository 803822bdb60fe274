/*
 * Carries the state of one asynchronous server-certificate check. It holds the session, host name,
 * auth type and verification flags to check against. The outcome is recorded with Complete, and
 * the accept decision with SetAccepted.
 */
using System;

using EnterpriseDT.Mentalis.Security.Certificates;
using AuthType = EnterpriseDT.Mentalis.Security.Certificates.AuthType;

using System.Threading;

namespace SecureAuthentication
{
    internal class SecureAuthAsyncResult : IAsyncResult
    {
        private bool completed;
        private object asyncState;
        private SecureFtpSessions.FtpSession connection;
        private string hostName;
        private AuthType authType;
        private VerificationFlags verificationFlags;
        private ManualResetEvent waitHandle;
        private AsyncCallback callback;
        /// <summary>
        /// Starts false and changes only through SetAccepted.
        /// </summary>
        private bool accepted;
        private Exception exception;
        private CertificateStatus certificateStatus;

        public SecureAuthAsyncResult(SecureFtpSessions.FtpSession connection, string hostName, AuthType authType, VerificationFlags verificationFlags, AsyncCallback callback, object state)
        {
            this.connection = connection;
            this.hostName = hostName;
            this.authType = authType;
            this.verificationFlags = verificationFlags;
            asyncState = state;
            this.callback = callback;
            waitHandle = null;
            accepted = false;
        }

        public bool CompletedSynchronously => false;

        public bool IsCompleted { get => completed; }
        /// <summary>
        /// Created unsignalled on first access, with no locking.
        /// </summary>
        public WaitHandle AsyncWaitHandle { get { if (waitHandle == null) { waitHandle = new ManualResetEvent(false); } return waitHandle; } }
        public object AsyncState { get => asyncState; }

        /// <summary>
        /// Results are stored before the callback runs, so the callback can read them. The handle
        /// is signalled only after the callback returns, and only if some caller has already asked
        /// for it.
        /// </summary>
        internal void Complete(Exception exception, CertificateStatus status)
        {
            this.exception = exception;
            certificateStatus = status;
            completed = true;
            if (callback != null) { callback(this); }
            if (waitHandle != null) { waitHandle.Set(); }
        }

        public SecureFtpSessions.FtpSession GetConnection()
        {
            return connection;
        }

        public string GetHostName()
        {
            return hostName;
        }

        public EnterpriseDT.Mentalis.Security.Certificates.AuthType Type { get => authType; }

        public VerificationFlags GetVerificationFlags()
        {
            return verificationFlags;
        }

        public bool GetAccepted()
        {
            return accepted;
        }

        public void SetAccepted(bool value)
        {
            accepted = value;
        }

        public Exception GetException()
        {
            return exception;
        }

        public CertificateStatus GetCertificateStatus()
        {
            return certificateStatus;
        }
    }
}
