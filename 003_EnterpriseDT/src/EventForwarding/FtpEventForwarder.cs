/*
 * Relays events from one or more ExFTPConnection objects onto a parent ExFTPConnection.
 * AttachHandlers subscribes one private handler per event on a source connection, and Disconnect
 * unsubscribes the same set. Each handler takes the same two steps. First it copies the sender's
 * ConnectionInstanceNumber into the event args. Then it calls the matching Raise method on the
 * parent, so the parent's subscribers can tell which connection an event came from.
 */
namespace EventForwarding
{
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Util.Debug;

    internal class FtpEventForwarder
    {
        /// <summary>
        /// Receives every forwarded event; set once in the constructor and shared by all
        /// connections this forwarder is attached to.
        /// </summary>
        private ExFTPConnection _parent;
        private Logger log;

        internal FtpEventForwarder(ExFTPConnection _parent)
        {
            this.log = Logger.GetLogger("ExEventAggregator");
            this._parent = _parent;
        }

        /// <summary>
        /// Call once per source connection; the same forwarder can serve several connections
        /// because the sender is identified per event.
        /// </summary>
        internal virtual void AttachHandlers(ExFTPConnection cn)
        {
            // Removing first means a repeated AttachHandlers call replaces the subscriptions
            // rather than adding a second copy, which would make the parent raise each event
            // twice.
            this.Disconnect(cn);
            cn.BytesTransferred += new BytesTransferredHandler(this.OnBytesTransferred);
            cn.CommandSent += new FTPMessageHandler(this.OnCommandSent);
            cn.CreatedDirectory += new FTPDirectoryEventHandler(this.OnCreatedDirectory);
            cn.CreatingDirectory += new FTPDirectoryEventHandler(this.OnCreatingDirectory);
            cn.Deleted += new FTPFileTransferEventHandler(this.OnDeleted);
            cn.DeletedDirectory += new FTPDirectoryEventHandler(this.OnDeletedDirectory);
            cn.Deleting += new FTPFileTransferEventHandler(this.OnDeleting);
            cn.DeletingDirectory += new FTPDirectoryEventHandler(this.OnDeletingDirectory);
            cn.Downloaded += new FTPFileTransferEventHandler(this.OnDownloaded);
            cn.Downloading += new FTPFileTransferEventHandler(this.OnDownloading);
            cn.Error += new FTPErrorEventHandler(this.OnError);
            cn.RenamedFile += new FTPFileRenameEventHandler(this.OnRenamedFile);
            cn.RenamingFile += new FTPFileRenameEventHandler(this.OnRenamingFile);
            cn.ReplyReceived += new FTPMessageHandler(this.OnReplyReceived);
            cn.Synchronized += new FTPSyncEventHandler(this.OnSynchronized);
            cn.Synchronizing += new FTPSyncEventHandler(this.OnSynchronizing);
            cn.SynchronizingFile += new FTPSyncFileEventHandler(this.OnSynchronizingFile);
            cn.Uploaded += new FTPFileTransferEventHandler(this.OnUploaded);
            cn.Uploading += new FTPFileTransferEventHandler(this.OnUploading);
        }

        /// <summary>
        /// The new delegate instances still match the ones added in AttachHandlers because delegate
        /// equality compares target object and method, not instance identity.
        /// </summary>
        internal virtual void Disconnect(ExFTPConnection cn)
        {
            cn.BytesTransferred -= new BytesTransferredHandler(this.OnBytesTransferred);
            cn.CommandSent -= new FTPMessageHandler(this.OnCommandSent);
            cn.CreatedDirectory -= new FTPDirectoryEventHandler(this.OnCreatedDirectory);
            cn.CreatingDirectory -= new FTPDirectoryEventHandler(this.OnCreatingDirectory);
            cn.Deleted -= new FTPFileTransferEventHandler(this.OnDeleted);
            cn.DeletedDirectory -= new FTPDirectoryEventHandler(this.OnDeletedDirectory);
            cn.Deleting -= new FTPFileTransferEventHandler(this.OnDeleting);
            cn.DeletingDirectory -= new FTPDirectoryEventHandler(this.OnDeletingDirectory);
            cn.Downloaded -= new FTPFileTransferEventHandler(this.OnDownloaded);
            cn.Downloading -= new FTPFileTransferEventHandler(this.OnDownloading);
            cn.Error -= new FTPErrorEventHandler(this.OnError);
            cn.RenamedFile -= new FTPFileRenameEventHandler(this.OnRenamedFile);
            cn.RenamingFile -= new FTPFileRenameEventHandler(this.OnRenamingFile);
            cn.ReplyReceived -= new FTPMessageHandler(this.OnReplyReceived);
            cn.Synchronized -= new FTPSyncEventHandler(this.OnSynchronized);
            cn.Synchronizing -= new FTPSyncEventHandler(this.OnSynchronizing);
            cn.SynchronizingFile -= new FTPSyncFileEventHandler(this.OnSynchronizingFile);
            cn.Uploaded -= new FTPFileTransferEventHandler(this.OnUploaded);
            cn.Uploading -= new FTPFileTransferEventHandler(this.OnUploading);
        }

        /// <summary>
        /// Only an ExFTPConnection sender is stamped; for any other sender the args keep whatever
        /// ConnectionInstanceNumber they already had.
        /// </summary>
        protected void SetConnectionNumber(object sender, FTPEventArgs args)
        {
            if (sender is ExFTPConnection)
            {
                // Example: a connection whose ConnectionInstanceNumber is 3 raises Downloaded, so
                // args.ConnectionInstanceNumber becomes 3 before the parent raises it.
                args.ConnectionInstanceNumber = ((ExFTPConnection) sender).ConnectionInstanceNumber;
            }
        }

        private void OnBytesTransferred(object sender, BytesTransferredEventArgs args)
        {
            // Stamping happens before raising so the parent's handlers already see the source
            // connection's number.
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseBytesTransferred(args);
        }

        private void OnCommandSent(object sender, FTPMessageEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseCommandSent(args);
        }

        private void OnCreatedDirectory(object sender, FTPDirectoryEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseCreatedDirectory(args);
        }

        private void OnCreatingDirectory(object sender, FTPDirectoryEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseCreatingDirectory(args);
        }

        private void OnDeleted(object sender, FTPFileTransferEventArgs args)
        {
            // The same args object is passed on, so the parent's subscribers see this connection's
            // number in it.
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseDeleted(args);
        }

        private void OnDeletedDirectory(object sender, FTPDirectoryEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseDeletedDirectory(args);
        }

        private void OnDeleting(object sender, FTPFileTransferEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseDeleting(args);
        }

        private void OnDeletingDirectory(object sender, FTPDirectoryEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseDeletingDirectory(args);
        }

        private void OnDownloaded(object sender, FTPFileTransferEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseDownloaded(args);
        }

        private void OnDownloading(object sender, FTPFileTransferEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseDownloading(args);
        }

        private void OnError(object sender, FTPErrorEventArgs args)
        {
            // Errors follow the same path, so an error from any attached connection surfaces on
            // the parent tagged with its source.
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseError(args);
        }

        private void OnRenamedFile(object sender, FTPFileRenameEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseRenamedFile(args);
        }

        private void OnRenamingFile(object sender, FTPFileRenameEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseRenamingFile(args);
        }

        private void OnReplyReceived(object sender, FTPMessageEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseReplyReceived(args);
        }

        private void OnSynchronized(object sender, FTPSyncEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            // Sync events carry the connection number too, letting listeners on the parent
            // separate concurrent synchronizations.
            this._parent.RaiseSynchronized(args);
        }

        private void OnSynchronizing(object sender, FTPSyncEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseSynchronizing(args);
        }

        private void OnSynchronizingFile(object sender, FTPSyncFileEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseSynchronizingFile(args);
        }

        private void OnUploaded(object sender, FTPFileTransferEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            this._parent.RaiseUploaded(args);
        }

        private void OnUploading(object sender, FTPFileTransferEventArgs args)
        {
            this.SetConnectionNumber(sender, args);
            // Like every handler here, this one forwards unconditionally; filtering, if any, is
            // left to the parent's Raise method.
            this._parent.RaiseUploading(args);
        }
    }
}
