/*
 * Re-raises the events of one ExFTPConnection on another. The connection given to the constructor
 * is the target; Attach subscribes a handler to each of the nineteen events of a source
 * connection, and Detach removes them. Each handler first stamps the event args with the sender's
 * connection instance number, then calls the matching Raise method on the target with that same
 * args object. Attach always detaches first, so it can be called repeatedly on one source.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;


namespace FtpEventForwarding
{
	internal class FtpEventRelay
	{
		/// <summary>
		/// Target connection: every relayed event is raised on this one, whichever source produced
		/// it.
		/// </summary>
		private ExFTPConnection con;
		private Logger logger = Logger.GetLogger("ExEventAggregator");

		internal FtpEventRelay(ExFTPConnection con)
		{
			this.con = con;
		}

		internal virtual void Attach(ExFTPConnection con)
		{
			// In Attach and Detach the parameter named con hides this field, so these lines change
			// the source's subscriptions, while the handlers below raise on the field. Detaching
			// first keeps a second Attach on the same source from making each event relay twice.
			Detach(con);

			con.BytesTransferred += new BytesTransferredHandler(ExBytesTransferred);
			con.CommandSent += new FTPMessageHandler(ExCommandSent);
			con.CreatedDirectory += new FTPDirectoryEventHandler(ExCreatedDirectory);
			con.CreatingDirectory += new FTPDirectoryEventHandler(ExCreatingDirectory);
			con.Deleted += new FTPFileTransferEventHandler(ExDeleted);
			con.DeletedDirectory += new FTPDirectoryEventHandler(ExDeletedDirectory);
			con.Deleting += new FTPFileTransferEventHandler(ExDeleting);
			con.DeletingDirectory += new FTPDirectoryEventHandler(ExDeletingDirectory);
			con.Downloaded += new FTPFileTransferEventHandler(ExDownloaded);
			con.Downloading += new FTPFileTransferEventHandler(ExDownloading);
			con.Error += new FTPErrorEventHandler(ExError);
			con.RenamedFile += new FTPFileRenameEventHandler(ExRenamedFile);
			con.RenamingFile += new FTPFileRenameEventHandler(ExRenamingFile);
			con.ReplyReceived += new FTPMessageHandler(ExReplyReceived);
			con.Synchronized += new FTPSyncEventHandler(ExSynchronized);
			con.Synchronizing += new FTPSyncEventHandler(ExSynchronizing);
			con.SynchronizingFile += new FTPSyncFileEventHandler(ExSynchronizingFile);
			con.Uploaded += new FTPFileTransferEventHandler(ExUploaded);
			con.Uploading += new FTPFileTransferEventHandler(ExUploading);
		}

		internal virtual void Detach(ExFTPConnection con)
		{
			// Each line builds a new delegate, which still removes the earlier subscription
			// because delegates with the same target object and method compare equal. Removing a
			// handler that was never added does nothing, so Detach also works on a source that was
			// never attached.
			con.BytesTransferred -= new BytesTransferredHandler(ExBytesTransferred);
			con.CommandSent -= new FTPMessageHandler(ExCommandSent);
			con.CreatedDirectory -= new FTPDirectoryEventHandler(ExCreatedDirectory);
			con.CreatingDirectory -= new FTPDirectoryEventHandler(ExCreatingDirectory);
			con.Deleted -= new FTPFileTransferEventHandler(ExDeleted);
			con.DeletedDirectory -= new FTPDirectoryEventHandler(ExDeletedDirectory);
			con.Deleting -= new FTPFileTransferEventHandler(ExDeleting);
			con.DeletingDirectory -= new FTPDirectoryEventHandler(ExDeletingDirectory);
			con.Downloaded -= new FTPFileTransferEventHandler(ExDownloaded);
			con.Downloading -= new FTPFileTransferEventHandler(ExDownloading);
			con.Error -= new FTPErrorEventHandler(ExError);
			con.RenamedFile -= new FTPFileRenameEventHandler(ExRenamedFile);
			con.RenamingFile -= new FTPFileRenameEventHandler(ExRenamingFile);
			con.ReplyReceived -= new FTPMessageHandler(ExReplyReceived);
			con.Synchronized -= new FTPSyncEventHandler(ExSynchronized);
			con.Synchronizing -= new FTPSyncEventHandler(ExSynchronizing);
			con.SynchronizingFile -= new FTPSyncFileEventHandler(ExSynchronizingFile);
			con.Uploaded -= new FTPFileTransferEventHandler(ExUploaded);
			con.Uploading -= new FTPFileTransferEventHandler(ExUploading);
		}
		/// <summary>
		/// Every handler below follows the same two steps in this order: stamp the instance number,
		/// then raise on the target, so the target's subscribers already see the number. The args
		/// object is passed on as it is, not rebuilt.
		/// </summary>
		private void ExUploading(object sender, FTPFileTransferEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseUploading(e);
		}
		private void ExUploaded(object sender, FTPFileTransferEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseUploaded(e);
		}
		private void ExSynchronizingFile(object sender, FTPSyncFileEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseSynchronizingFile(e);
		}
		private void ExSynchronizing(object sender, FTPSyncEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseSynchronizing(e);
		}
		private void ExSynchronized(object sender, FTPSyncEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseSynchronized(e);
		}
		private void ExReplyReceived(object sender, FTPMessageEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseReplyReceived(e);
		}
		private void ExRenamingFile(object sender, FTPFileRenameEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseRenamingFile(e);
		}
		private void ExRenamedFile(object sender, FTPFileRenameEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseRenamedFile(e);
		}
		private void ExError(object sender, FTPErrorEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseError(e);
		}
		private void ExDownloading(object sender, FTPFileTransferEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseDownloading(e);
		}
		private void ExDownloaded(object sender, FTPFileTransferEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseDownloaded(e);
		}
		private void ExDeletingDirectory(object sender, FTPDirectoryEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseDeletingDirectory(e);
		}
		private void ExDeleting(object sender, FTPFileTransferEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseDeleting(e);
		}
		private void ExDeletedDirectory(object sender, FTPDirectoryEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseDeletedDirectory(e);
		}
		private void ExDeleted(object sender, FTPFileTransferEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseDeleted(e);
		}
		private void ExCreatingDirectory(object sender, FTPDirectoryEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseCreatingDirectory(e);
		}
		private void ExCreatedDirectory(object sender, FTPDirectoryEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseCreatedDirectory(e);
		}
		private void ExCommandSent(object sender, FTPMessageEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseCommandSent(e);
		}
		private void ExBytesTransferred(object sender, BytesTransferredEventArgs e)
		{
			SetConnectionInstanceNumber(sender, e);
			con.RaiseBytesTransferred(e);
		}

		/// <summary>
		/// Adds the connection instance number to the event args
		/// </summary>
		/// <param name="sender">the sender of the event</param>
		/// <param name="ea">the event args</param>
		protected void SetConnectionInstanceNumber(object sender, FTPEventArgs ea)
		{
			// When the sender is not an ExFTPConnection, or is null, the args keep whatever
			// instance number they already carry, and the event is still relayed.
			if (sender is ExFTPConnection)
			{
				// The number comes from the sender, not from the target, so subscribers on the
				// target can tell which source connection raised the event.
				ea.ConnectionInstanceNumber = ((ExFTPConnection)sender).cpAhFyyOBa();
			}
		}
	}
}
