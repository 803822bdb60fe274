/*
 * Relays TLS-related events from an FTP connection to the secure connection given at construction.
 * Attach subscribes three handlers next to the base subscriptions, and Detach removes them. Each
 * handler passes the sender and arguments to PrepareEvent, then re-raises the same arguments on
 * the stored connection.
 */
namespace Ftp.Secure.Events
{
	internal class SecureFtpEventForwarder : FtpEventAggregation.FtpConnectionBase
	{
		/// <summary>
		/// Target of every forwarded event. It is set once in the constructor and may differ from
		/// the connection later passed to Attach.
		/// </summary>
		private EnterpriseDT.Net.Ftp.SecureFTPConnection secureConnection = null;

		internal SecureFtpEventForwarder( EnterpriseDT.Net.Ftp.SecureFTPConnection connection ) : base( connection )
		{
			secureConnection = connection ;
		}

		/// <summary>
		/// The casts throw InvalidCastException when the connection is not a SecureFTPConnection,
		/// which happens after the base subscriptions are made.
		/// </summary>
		internal override void Attach( EnterpriseDT.Net.Ftp.ExFTPConnection connection )
		{
			base.Attach( connection ) ;
			( ( EnterpriseDT.Net.Ftp.SecureFTPConnection ) connection ).SecuredConnection += new EnterpriseDT.Net.Ftp.Ssl.SSLFTPSecureEventHandler( this.OnSecuredConnection ) ;
			( ( EnterpriseDT.Net.Ftp.SecureFTPConnection ) connection ).SecuringConnection += new EnterpriseDT.Net.Ftp.Ssl.SSLFTPSecureEventHandler( this.OnSecuringConnection ) ;
			( ( EnterpriseDT.Net.Ftp.SecureFTPConnection ) connection ).ValidatingServer += new EnterpriseDT.Net.Ftp.ServerValidationHandler( this.OnValidatingServer ) ;
		}

		/// <summary>
		/// Removal with freshly built delegates still works, because delegates for the same method
		/// and target compare equal.
		/// </summary>
		internal override void Detach( EnterpriseDT.Net.Ftp.ExFTPConnection connection )
		{
			base.Detach( connection ) ;
			( ( EnterpriseDT.Net.Ftp.SecureFTPConnection ) connection ).SecuredConnection -= new EnterpriseDT.Net.Ftp.Ssl.SSLFTPSecureEventHandler( this.OnSecuredConnection ) ;
			( ( EnterpriseDT.Net.Ftp.SecureFTPConnection ) connection ).SecuringConnection -= new EnterpriseDT.Net.Ftp.Ssl.SSLFTPSecureEventHandler( this.OnSecuringConnection ) ;
			( ( EnterpriseDT.Net.Ftp.SecureFTPConnection ) connection ).ValidatingServer -= new EnterpriseDT.Net.Ftp.ServerValidationHandler( this.OnValidatingServer ) ;
		}

		/// <summary>
		/// PrepareEvent runs before the re-raise, so the arguments reach subscribers only after
		/// that step.
		/// </summary>
		private void OnValidatingServer( object sender, EnterpriseDT.Net.Ftp.ServerValidationEventArgs e )
		{
			this.PrepareEvent( sender, e ) ;
			secureConnection.RaiseValidatingServer( e ) ;
		}

		private void OnSecuringConnection( object sender, EnterpriseDT.Net.Ftp.Ssl.SSLFTPSecureEventArgs e )
		{
			this.PrepareEvent( sender, e ) ;
			secureConnection.RaiseSecuringConnection( e ) ;
		}

		private void OnSecuredConnection( object sender, EnterpriseDT.Net.Ftp.Ssl.SSLFTPSecureEventArgs e )
		{
			this.PrepareEvent( sender, e ) ;
			secureConnection.RaiseSecuredConnection( e ) ;
		}
	}
}
