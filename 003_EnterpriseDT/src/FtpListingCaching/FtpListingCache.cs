/*
 * Keeps an in-memory copy of FTP directory listings, filled from the connection's DirectoryListed
 * event and kept in step with the server by the create, upload, delete, rename and
 * remove-directory events it subscribes to in its constructor. Each cached listing is an ArrayList
 * of FTPFile entries keyed by directory path; the other handlers resolve paths against the
 * connection's ServerDirectory and edit the parent folder's list in place. Handlers act only when
 * the event reports success, and the edit helpers do nothing while the cache is empty. Detach must
 * be called to stop the connection from holding and calling this object.
 */
using System;
using System.IO;
using System.Reflection;

namespace FtpListingCaching
{
    [System.Reflection.DefaultMember("Item")]
    internal class FtpListingCache
    {
        /// <summary>
        /// Also read later for ServerDirectory, so relative paths in events are resolved against
        /// the connection's current directory at the time each event fires.
        /// </summary>
        private EnterpriseDT.Net.Ftp.ExFTPConnection connection;
        /// <summary>
        /// Maps a directory path string to an ArrayList of FTPFile; a missing key means "not
        /// cached", while an empty list means a known empty directory.
        /// </summary>
        private System.Collections.Hashtable listingCache = new System.Collections.Hashtable();

        public FtpListingCache(EnterpriseDT.Net.Ftp.ExFTPConnection ftpConnection)
        {
            this.connection = ftpConnection;
            #region Events
            ftpConnection.CreatedDirectory += new EnterpriseDT.Net.Ftp.FTPDirectoryEventHandler(this.OnCreatedDirectory);
            ftpConnection.DirectoryListed += new EnterpriseDT.Net.Ftp.FTPDirectoryListEventHandler(this.OnDirectoryListed);
            ftpConnection.Deleted += new EnterpriseDT.Net.Ftp.FTPFileTransferEventHandler(this.OnDeleted);
            ftpConnection.Uploaded += new EnterpriseDT.Net.Ftp.FTPFileTransferEventHandler(this.OnUploaded);
            ftpConnection.RenamedFile += new EnterpriseDT.Net.Ftp.FTPFileRenameEventHandler(this.OnRenamedFile);
            ftpConnection.DeletedDirectory += new EnterpriseDT.Net.Ftp.FTPDirectoryEventHandler(this.OnDeletedDirectory);
            #endregion events
        }

        /// <summary>
        /// Returns a fresh array copy of the cached entries, or null when the path has no listing,
        /// so callers must fall back to a real listing on null.
        /// </summary>
        public EnterpriseDT.Net.Ftp.FTPFile[] GetCachedListing(string directoryPath)
        {
            if (!listingCache.ContainsKey(directoryPath))
            {
                return null;
            }
            return (EnterpriseDT.Net.Ftp.FTPFile[])((System.Collections.ArrayList)listingCache[directoryPath]).ToArray(typeof(EnterpriseDT.Net.Ftp.FTPFile));
        }

        #region Event Handlers

        /// <summary>
        /// The directory's own listing and any key beginning with its absolute path are dropped,
        /// and then its entry is taken out of its parent's listing.
        /// </summary>
        private void OnDeletedDirectory(object sender, EnterpriseDT.Net.Ftp.FTPDirectoryEventArgs e)
        {
            if (e.Succeeded)
            {
                // Keys are matched by plain string prefix, so this also clears cached listings of
                // nested subdirectories.
                RemoveCachedPathsUnder(EnterpriseDT.Util.PathUtil.GetAbsolutePath(this.connection.ServerDirectory, e.OldDirectoryPath));
                RemoveCachedFile(e.OldDirectoryPath);
            }
        }

        private void OnRenamedFile(object sender, EnterpriseDT.Net.Ftp.FTPFileRenameEventArgs e)
        {
            if (e.Succeeded)
            {
                RenameCachedEntry(e.OldFilePath, e.NewFilePath);
            }
        }

        private void OnUploaded(object sender, EnterpriseDT.Net.Ftp.FTPFileTransferEventArgs e)
        {
            if (e.Succeeded)
            {
                UpdateCachedFile(e.RemotePath, e.RemoteFileSize, e.LastWriteTime);
            }
        }

        private void OnCreatedDirectory(object sender, EnterpriseDT.Net.Ftp.FTPDirectoryEventArgs e)
        {
            if (e.Succeeded)
            {
                AddCachedDirectory(e.NewDirectoryPath, e.CreationTime);
            }
        }

        private void OnDeleted(object sender, EnterpriseDT.Net.Ftp.FTPFileTransferEventArgs e)
        {
            if (e.Succeeded)
            {
                RemoveCachedFile(e.RemotePath);
            }
        }

        /// <summary>
        /// A fresh listing replaces any earlier one for the same key; a null file list leaves the
        /// cache untouched.
        /// </summary>
        private void OnDirectoryListed(object sender, EnterpriseDT.Net.Ftp.FTPDirectoryListEventArgs e)
        {
            if (e.FileInfos != null)
            {
                // The key is the path as the event reports it, not run through GetAbsolutePath, so
                // later lookups by absolute path only hit when the two forms agree.
                listingCache[e.DirectoryPath] = new System.Collections.ArrayList((System.Collections.ICollection)e.FileInfos);
            }
        }
        #endregion Event Handlers

        /// <summary>
        /// Removing a newly built delegate works because delegate equality compares target and
        /// method, matching the handlers added in the constructor.
        /// </summary>
        public void Detach()
        {
            #region Events
            connection.CreatedDirectory -= new EnterpriseDT.Net.Ftp.FTPDirectoryEventHandler(this.OnCreatedDirectory);
            connection.DirectoryListed -= new EnterpriseDT.Net.Ftp.FTPDirectoryListEventHandler(this.OnDirectoryListed);
            connection.Deleted -= new EnterpriseDT.Net.Ftp.FTPFileTransferEventHandler(this.OnDeleted);
            connection.Uploaded -= new EnterpriseDT.Net.Ftp.FTPFileTransferEventHandler(this.OnUploaded);
            connection.RenamedFile -= new EnterpriseDT.Net.Ftp.FTPFileRenameEventHandler(this.OnRenamedFile);
            connection.DeletedDirectory -= new EnterpriseDT.Net.Ftp.FTPDirectoryEventHandler(this.OnDeletedDirectory);
            #endregion events
        }

        public void ClearCache()
        {
            listingCache.Clear();
        }

        /// <summary>
        /// Collects matching keys first and removes them afterwards, because a Hashtable cannot be
        /// changed while its Keys are being enumerated.
        /// </summary>
        public void RemoveCachedPathsUnder(string directoryPath)
        {
            System.Collections.ArrayList arrayList = new System.Collections.ArrayList();
            foreach (String text in listingCache.Keys)
            {
                if (text.StartsWith(directoryPath))
                {
                    arrayList.Add(text);
                }
            }
            foreach (object obj in arrayList)
            {
                string key = (string)obj;
                listingCache.Remove(key);
            }
        }

        /// <summary>
        /// The parent listing gains a directory entry with size 0, and the new directory is
        /// registered with an empty listing, since a just-created directory has no contents.
        /// </summary>
        private void AddCachedDirectory(string directoryPath, DateTime creationTime)
        {
            // With nothing cached there is no listing to keep current, so the event is ignored;
            // this also means the new directory is not recorded.
            if (listingCache.Count == 0)
            {
                return;
            }
            string absolutePath = EnterpriseDT.Util.PathUtil.GetAbsolutePath(this.connection.ServerDirectory, directoryPath);
            string fileName = EnterpriseDT.Util.PathUtil.GetFileName(absolutePath);
            string folderPath = EnterpriseDT.Util.PathUtil.GetFolderPath(absolutePath);
            if (listingCache.ContainsKey(folderPath))
            {
                ((System.Collections.ArrayList)listingCache[folderPath]).Add(new EnterpriseDT.Net.Ftp.FTPFile(fileName, 0L, true, creationTime));
            }
            listingCache[absolutePath] = new System.Collections.ArrayList();
        }

        private void UpdateCachedFile(string remotePath, long size, DateTime lastModified)
        {
            if (listingCache.Count == 0)
            {
                return;
            }
            string remoteFilePath = EnterpriseDT.Util.PathUtil.GetAbsolutePath(this.connection.ServerDirectory, remotePath);
            string fileName = EnterpriseDT.Util.PathUtil.GetFileName(remoteFilePath);
            string folderPath = EnterpriseDT.Util.PathUtil.GetFolderPath(remoteFilePath);
            if (listingCache.ContainsKey(folderPath))
            {
                System.Collections.ArrayList arrayList = (System.Collections.ArrayList)this.listingCache[folderPath];
                // An upload over an existing name updates that entry's size and time in place;
                // otherwise a new non-directory entry is appended.
                EnterpriseDT.Net.Ftp.FTPFile fileInfo = FindFile(fileName, arrayList);
                if (fileInfo != null)
                {
                    fileInfo.Size = size;
                    fileInfo.LastModified = lastModified;
                    return;
                }
                arrayList.Add(new EnterpriseDT.Net.Ftp.FTPFile(fileName, size, false, lastModified));
            }
        }

        private void RemoveCachedFile(string remotePath)
        {
            if (listingCache.Count == 0)
            {
                return;
            }
            // Only the parent's listing is edited; if the parent is not cached there is nothing to
            // change.
            string remoteFilePath = EnterpriseDT.Util.PathUtil.GetAbsolutePath(this.connection.ServerDirectory, remotePath);
            string fileName = EnterpriseDT.Util.PathUtil.GetFileName(remoteFilePath);
            string folderPath = EnterpriseDT.Util.PathUtil.GetFolderPath(remoteFilePath);
            if (listingCache.ContainsKey(folderPath))
            {
                System.Collections.ArrayList arrayList = (System.Collections.ArrayList)listingCache[folderPath];
                EnterpriseDT.Net.Ftp.FTPFile value = FindFile(fileName, arrayList);
                if (value != null)
                {
                    arrayList.Remove(value);
                }
            }
        }

        /// <summary>
        /// Moves an entry between cached listings so they match a server rename, covering both
        /// files and directories.
        /// </summary>
        private void RenameCachedEntry(string oldRemotePath, string newRemotePath)
        {
            if (listingCache.Count == 0)
            {
                return;
            }
            string oldPath = EnterpriseDT.Util.PathUtil.GetAbsolutePath(this.connection.ServerDirectory, oldRemotePath);
            string fileName = EnterpriseDT.Util.PathUtil.GetFileName(oldPath);
            string folderPath = EnterpriseDT.Util.PathUtil.GetFolderPath(oldPath);
            string newPath = EnterpriseDT.Util.PathUtil.GetAbsolutePath(this.connection.ServerDirectory, newRemotePath);
            string fileName2 = EnterpriseDT.Util.PathUtil.GetFileName(newPath);
            string folderPath2 = EnterpriseDT.Util.PathUtil.GetFolderPath(newPath);
            // When the renamed item is itself a cached directory, its listing moves to the new
            // key; keys of deeper subdirectories stay under the old path.
            if (listingCache.ContainsKey(oldPath))
            {
                listingCache[newPath] = listingCache[oldPath];
                listingCache.Remove(oldPath);
            }
            System.Collections.ArrayList arrayList = null;
            EnterpriseDT.Net.Ftp.FTPFile fileInfo = null;
            if (listingCache.ContainsKey(folderPath))
            {
                arrayList = (System.Collections.ArrayList)listingCache[folderPath];
                fileInfo = FindFile(fileName, arrayList);
            }
            System.Collections.ArrayList arrayList2 = null;
            EnterpriseDT.Net.Ftp.FTPFile fileInfo2 = null;
            if (listingCache.ContainsKey(folderPath2))
            {
                arrayList2 = (System.Collections.ArrayList)listingCache[folderPath2];
                fileInfo2 = FindFile(fileName2, arrayList2);
            }
            // Both old and target entries are removed before re-adding, so a rename over an
            // existing name leaves one entry; for example renaming a.txt to b.txt in one folder
            // drops a.txt and any old b.txt, then adds the renamed a.txt as b.txt.
            if (fileInfo != null)
            {
                arrayList.Remove(fileInfo);
            }
            if (fileInfo2 != null)
            {
                arrayList2.Remove(fileInfo2);
            }
            // If the destination folder is not cached, removing the old entry is all that is
            // needed.
            if (arrayList2 == null)
            {
                return;
            }
            // The same FTPFile object is reused, so its Name and Path are rewritten to the new
            // location before it joins the destination list.
            if (fileInfo != null)
            {
                fileInfo.Name = fileName2;
                fileInfo.Path = newPath;
                arrayList2.Add(fileInfo);
                return;
            }
            // The source entry was not cached, so the destination listing cannot be completed
            // correctly; it and every key beginning with its path are discarded to force a fresh
            // listing.
            RemoveCachedPathsUnder(folderPath2);
        }

        /// <summary>
        /// Linear scan returning the first entry whose name equals the given one exactly,
        /// case-sensitively, or null when none does.
        /// </summary>
        private EnterpriseDT.Net.Ftp.FTPFile FindFile(string name, System.Collections.ArrayList files)
        {
            foreach (EnterpriseDT.Net.Ftp.FTPFile fileInfo in files)
            {
                if (fileInfo.Name == name)
                {
                    return fileInfo;
                }
            }
            return null;
        }
    }
}
