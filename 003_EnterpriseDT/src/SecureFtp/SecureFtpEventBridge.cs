
/*
 * Relays the security events of an inner secure FTP connection to the outer connection given at
 * construction. AttachEvents and DetachEvents add and remove the three handlers on top of the base
 * bridge's own events. Each handler first stamps the event arguments with the connection instance
 * number, then raises the matching event on the outer connection.
 */
using FtpEventBridging;

using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Util.Debug;

using SecureFTPConnection = EnterpriseDT.Net.Ftp.SecureFTPConnection;

namespace SecureFtp
{
    internal class SecureFtpEventBridge : FtpEventBridgeBase
    {
        private SecureFTPConnection secureConnection;

        internal SecureFtpEventBridge(SecureFTPConnection connection) : base(connection)
        {
            secureConnection = connection;
        }

        /// <summary>
        /// The connection must be a SecureFTPConnection, because the cast throws otherwise.
        /// </summary>
        internal override void AttachEvents(EnterpriseDT.Net.Ftp.ExFTPConnection connection)
        {
            base.AttachEvents(connection);
            ((SecureFTPConnection)connection).SecuredConnection += OnSecuredConnection;
            ((SecureFTPConnection)connection).SecuringConnection += OnSecuringConnection;
            ((SecureFTPConnection)connection).ValidatingServer += OnValidatingServer;
        }

        /// <summary>
        /// Removes exactly the handlers AttachEvents added, so calls should be paired.
        /// </summary>
        internal override void DetachEvents(EnterpriseDT.Net.Ftp.ExFTPConnection connection)
        {
            base.DetachEvents(connection);
            ((SecureFTPConnection)connection).SecuredConnection -= OnSecuredConnection;
            ((SecureFTPConnection)connection).SecuringConnection -= OnSecuringConnection;
            ((SecureFTPConnection)connection).ValidatingServer -= OnValidatingServer;
        }

        private void OnValidatingServer(object sender, EnterpriseDT.Net.Ftp.ServerValidationEventArgs e)
        {
            // SetConnectionInstanceNumber sees the original sender and arguments first. The same arguments
            // instance is then passed on to the outer handlers.
            SetConnectionInstanceNumber(sender, e);
            secureConnection.RaiseValidatingServer(e);
        }

        private void OnSecuringConnection(object sender, SSLFTPSecureEventArgs e)
        {
            SetConnectionInstanceNumber(sender, e);
            // The event is raised on the connection held since construction, not on the sender.
            secureConnection.RaiseSecuringConnection(e);
        }

        private void OnSecuredConnection(object sender, SSLFTPSecureEventArgs e)
        {
            SetConnectionInstanceNumber(sender, e);
            secureConnection.RaiseSecuredConnection(e);
        }
    }
}
