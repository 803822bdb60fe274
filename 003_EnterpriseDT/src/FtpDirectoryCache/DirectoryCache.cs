using System;
using System.Collections;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util;

namespace FtpDirectoryCache
{
	/// <summary>
	/// Caches directory listings and keeps them in step with changes made through the connection.
	/// </summary>
    internal class DirectoryCache
    {
        private ExFTPConnection conn;
        /// <summary>
        /// Cache for directory listings, keyed against the directory name.
        /// ArrayList of FTPFile
        /// </summary>
        private Hashtable dirCache = new Hashtable();

        /// <summary>
        /// Constructor
        /// </summary>
        public DirectoryCache(ExFTPConnection conn)
        {
            // Handlers are attached before the field is set; every handler reads the cache or the
            // connection only when an event fires, so this order has no effect on construction.
            conn.CreatedDirectory += new FTPDirectoryEventHandler(CreatedDirectoryHandler);
            conn.DirectoryListed += new FTPDirectoryListEventHandler(DirListingHandler);
            conn.Deleted += new FTPFileTransferEventHandler(DeletedHandler);
            conn.Uploaded += new FTPFileTransferEventHandler(UploadedHandler);
            conn.RenamedFile += new FTPFileRenameEventHandler(RenamedFileHandler);
            conn.DeletedDirectory += new FTPDirectoryEventHandler(DeletedDirectoryHandler);

            this.conn = conn;
        }

        /// <summary>
		/// Returns the directory listing cache for the given directory path, or null
		/// if not present in the cache.
		/// </summary>
		/// <returns>The FTPFile[] of &lt;file&gt; instances</returns>
		public FTPFile[] this[String dirPath]
		{
			get 
			{
				// Only directories that have been listed, or created through this connection, have
				// an entry; anything else gives null rather than an empty array.
				if (!dirCache.ContainsKey(dirPath))
					return null;
				// Returns a fresh array, so callers can alter it without changing the cached
				// listing.
				return (FTPFile[])((ArrayList)dirCache[dirPath]).ToArray(typeof(FTPFile));
			}
		}

		/// <summary>
		/// Clear the cached file listings
		/// </summary>
		public void Clear()
		{
			dirCache.Clear();
		}

		/// <summary>
		/// Deregisters this instance.
		/// </summary>
		/// <remarks>After this method has been called this instance should not be used.</remarks>
		public void Detach()
		{
			// Removing a newly built delegate works because delegates on the same target and
			// method compare equal, so each handler registered in the constructor is removed.
			conn.CreatedDirectory -= new FTPDirectoryEventHandler(CreatedDirectoryHandler);
			conn.DirectoryListed -= new FTPDirectoryListEventHandler(DirListingHandler);
			conn.Deleted -= new FTPFileTransferEventHandler(DeletedHandler);
			conn.Uploaded -= new FTPFileTransferEventHandler(UploadedHandler);
			conn.RenamedFile -= new FTPFileRenameEventHandler(RenamedFileHandler);
			conn.DeletedDirectory -= new FTPDirectoryEventHandler(DeletedDirectoryHandler);
		}

        /// <summary>
        /// Clear out all child directories in the cache.
        /// </summary>
        public void RemoveListingsUnder(String oldPath)
        {
             ArrayList keysToRemove = new ArrayList();
             foreach (string key in dirCache.Keys)
             {
                 // Plain prefix match: removing "/a" also drops "/ab" and "/abc", not just "/a"
                 // and its subfolders.
                 if (key.StartsWith(oldPath))
                     keysToRemove.Add(key);
             }
             // Keys are collected first because removing entries while enumerating the Hashtable
             // would throw.
             foreach(string key in keysToRemove)
             {
                 dirCache.Remove(key);
             }
        }

        private void DeletedDirectoryHandler(Object source, FTPDirectoryEventArgs e)
		{
			if (e.Succeeded) 
			{
				// Listings of the directory and of everything under it go first, then the
				// directory's own entry in its parent listing.
				RemoveListingsUnder(PathUtil.GetAbsolutePath(this.conn.ServerDirectory, e.OldDirectoryPath));
				RemoveFileRecord(e.OldDirectoryPath);
			}		
		}
		
		/// <summary>
		/// A file has been renamed
		/// </summary>
		private void RenamedFileHandler(Object source, FTPFileRenameEventArgs e)
		{
			if (e.Succeeded) 
			{
				RenameFileRecord(e.OldFilePath, e.NewFilePath);
			}
		}

		/// <summary>
		/// A file has been uploaded
		/// </summary>
		private void UploadedHandler(Object source, FTPFileTransferEventArgs e)
		{
			if (e.Succeeded) 
			{ 
				// add a new file record, this allows us keep the cache having
				// the contents of a file upload.
				AddFileRecord(e.RemotePath, e.RemoteFileSize, e.LastWriteTime);
			}
		}
		
		/// <summary>
		/// A directory/folder has been created
		/// </summary>
		private void CreatedDirectoryHandler(Object source, FTPDirectoryEventArgs e)
		{
			if (e.Succeeded) 
			{ 
				// add new folder to parent folder.
				AddDirectoryRecord(e.NewDirectoryPath, e.CreationTime);
			}
		}

		/// <summary>
		/// A file has been deleted, remove its record from the cache.
		/// </summary>
		private void DeletedHandler(Object source, FTPFileTransferEventArgs e)
		{
			if (e.Succeeded) 
			{ 
				RemoveFileRecord(e.RemotePath);	
			}	
		}

		/// <summary>
		/// Cache the result of a directory listing.
		/// </summary>
		private void DirListingHandler(Object source, FTPDirectoryListEventArgs e)
		{			
			// A null listing leaves any earlier cached listing in place; a non-null one replaces
			// it wholesale.
			if (e.FileInfos != null) 
				this.dirCache[e.DirectoryPath] = new ArrayList(e.FileInfos);
		}

        /// <summary>
        /// Renames a file record in the cache.
        /// </summary>
        /// <param name="oldFilePath">full path to old file name</param>
        /// <param name="newFilePath">full path to the new file name</param>
        private void RenameFileRecord(string oldFilePath, string newFilePath)
        {
            // With nothing cached there is nothing to keep in step, so path resolution is skipped.
            if (dirCache.Count == 0)
                return;
            // Paths are made absolute against the current server directory so they match the keys
            // used for listings.
            string absOldFilePath = PathUtil.GetAbsolutePath(this.conn.ServerDirectory, oldFilePath);
            string oldFileName = PathUtil.GetFileName(absOldFilePath);
            string oldParentFolderPath = PathUtil.GetFolderPath(absOldFilePath);

            string absNewFilePath = PathUtil.GetAbsolutePath(this.conn.ServerDirectory, newFilePath);
            string newFileName = PathUtil.GetFileName(absNewFilePath);;
            string newParentFolderPath = PathUtil.GetFolderPath(absNewFilePath);
			
            // replace mapping in folder cache
            if (dirCache.ContainsKey(absOldFilePath))
            {
                // replace with new dir path
                this.dirCache[absNewFilePath] = this.dirCache[absOldFilePath];
                // remove old dir path
                this.dirCache.Remove(absOldFilePath);
            }
            
            // Both parents are looked up before either listing is changed, so a rename within one
            // folder finds the old and new records in the same list.
            ArrayList oldParentFolderListing = null;
            FTPFile oldParentFile = null;
            if (this.dirCache.ContainsKey(oldParentFolderPath)) 
            {
                oldParentFolderListing = (ArrayList) this.dirCache[oldParentFolderPath];
                oldParentFile = getFile(oldFileName, oldParentFolderListing);
            }
            ArrayList newParentFolderListing = null;
            FTPFile newParentFile = null;
            if (this.dirCache.ContainsKey(newParentFolderPath)) 
            {
                newParentFolderListing = (ArrayList)this.dirCache[newParentFolderPath];
                newParentFile = getFile(newFileName, newParentFolderListing);
            }

            // if old file record present remove it from the file listings
            if (oldParentFile != null) 
                oldParentFolderListing.Remove(oldParentFile);

            // if new file record present remove it from the file listings
            if (newParentFile != null) 
                newParentFolderListing.Remove(newParentFile);

            // If the new parent is not cached, the moved record is simply dropped; a later listing
            // of that folder supplies it.
            if (newParentFolderListing != null) 
            {
                // The old record object is reused, keeping its size and times, with its name and
                // path changed.
                if (oldParentFile != null) 
                {
                    oldParentFile.Name = newFileName;
                    oldParentFile.Path = absNewFilePath;	
                    newParentFolderListing.Add(oldParentFile);
                } 
                else 
                {
                    // make the assumption that a rename will maintain the same file type, 
                    // ie remoteFile to new remote file location or 
                    // remore dir to new remote dir. 
                    RemoveListingsUnder(newParentFolderPath);	
                }
            }
        }

        /// <summary>
        /// Return the file object from the folder listings. If not found return null
        /// </summary>
        /// <param name="fileName">file name to search for.</param>
        /// <param name="folderListing">the listing to search within.</param>
        /// <returns>FTPFile or null.</returns>
        private FTPFile getFile(string fileName, ArrayList folderListing)
        {
            // Matches by exact, case-sensitive name and returns the first hit, so a duplicate name
            // leaves later entries untouched.
            foreach (FTPFile file in folderListing) 
                if (file.Name == fileName) 
                    return file;
            return null;
        }

        /// <summary>
        /// Adds a file record for a newly uploaded file to the file cache
        /// As a user may upload a file which already exists, check this too.
        /// </summary>
        /// <param name="filePath">remote file path</param>
        /// <param name="fileSize">size of the file in bytes.</param>
        /// <param name="creationTime">creation timestamp of file in UTC</param>
        private void AddFileRecord(string filePath, long fileSize, DateTime creationTime)
        {
            // Without any cached listing the upload needs no record.
            if (dirCache.Count == 0) 
                return;
			
            string absFilePath = PathUtil.GetAbsolutePath(this.conn.ServerDirectory, filePath);
            string fileName = PathUtil.GetFileName(absFilePath);
            string folderPath = PathUtil.GetFolderPath(absFilePath);

            if (dirCache.ContainsKey(folderPath)) 
            { 
                ArrayList folderListing = (ArrayList)dirCache[folderPath];                    
                FTPFile file = getFile(fileName, folderListing);
                // Uploading over an existing name updates that record in place instead of adding a
                // duplicate.
                if (file != null) 
                {
                    // update file
                    file.Size = fileSize;
                    file.LastModified = creationTime;
                } 
                else 
                {
                    // create and add a new file record to the cache
                    folderListing.Add(new FTPFile(fileName, fileSize, false, creationTime));
                }
            } 
        }

        /// <summary>
        /// Add the latest directory to the cache
        /// </summary>
        /// <param name="folderPath">remote directory path</param>
        /// <param name="creationTime">creation timestamp of the directory in UTC</param>
        private void AddDirectoryRecord(string folderPath, DateTime creationTime)
        {
            // Returns early only when the cache is empty; otherwise an empty listing is stored
            // even if the parent is not cached.
            if (dirCache.Count == 0) 
                return;
			
            string absFolderPath = PathUtil.GetAbsolutePath(this.conn.ServerDirectory, folderPath);
            string fileName = PathUtil.GetFileName(absFolderPath);
            string parentFolderPath = PathUtil.GetFolderPath(absFolderPath);

            if (dirCache.ContainsKey(parentFolderPath)) 
            {
                ArrayList parentFolderListing = (ArrayList)dirCache[parentFolderPath];
                parentFolderListing.Add(new FTPFile(fileName, 0, true, creationTime));
            }

            // create folder listing for latest added directory
            this.dirCache[absFolderPath] = new ArrayList();
        }

        /// <summary>
        /// removes a file record from its parent folder cache.
        /// </summary>
        private void RemoveFileRecord(string filePath)
        {
            if (dirCache.Count == 0) 
                return;
			
			string absFilePath = PathUtil.GetAbsolutePath(this.conn.ServerDirectory, filePath);
            string fileName = PathUtil.GetFileName(absFilePath);
            string folderPath = PathUtil.GetFolderPath(absFilePath);

            // Only a cached parent listing is changed; an uncached one has nothing to remove.
            if (dirCache.ContainsKey(folderPath)) 
            {
                ArrayList folderListing = (ArrayList)dirCache[folderPath];
                FTPFile file = getFile(fileName, folderListing);
                if (file != null) 
                {
                    folderListing.Remove(file);
                }
            }
        }
    }
}
