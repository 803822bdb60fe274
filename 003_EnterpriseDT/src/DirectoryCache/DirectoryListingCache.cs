using System;
using System.Collections;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util;

namespace DirectoryCache
{
	/// <summary>
	/// Maintains a virtual server-side cache of remote directories.
	/// </summary>
	/// <remarks>
	/// <para>
	/// The file list commands cause a large amount of traffic. In many cases,
	/// a large fraction of this traffic is redundant, because the file list is
	/// already in cache. This class reduces the amount of network traffic, by
	/// remembering the directories that have already been listed, and modifying
	/// the cache on the fly instead of relisting after a modification.
	/// </para>
    /// <para>
    /// <b>Note:</b> This cache is maintained on the last file list generated 
    /// with the client for each directory, and it assumes that the files 
    /// list format of the server is the same for all the directories. 
    /// </para>
	/// </remarks>
	[System.Reflection.DefaultMember("Item")]
	internal class DirectoryListingCache
	{
		private ExFTPConnection connection;
		//! Contains a hashtable of directories and files that have been listed
		private Hashtable cache;

		/// <summary>
		/// Subscribes to the connection's events at once; call Detach to stop updates, since the
		/// connection keeps this object reachable through its handlers.
		/// </summary>
		public DirectoryListingCache( ExFTPConnection parent )
		{
			cache=new Hashtable();
			connection=parent;
			parent.CreatedDirectory+=new FTPDirectoryEventHandler(OnCreatedDirectory);
			parent.DirectoryListed+=new FTPDirectoryListEventHandler(OnDirectoryListed);
			parent.Deleted+=new FTPFileTransferEventHandler(OnDeleted);
			parent.Uploaded+=new FTPFileTransferEventHandler(OnUploaded);
			parent.RenamedFile+=new FTPFileRenameEventHandler(OnRenamedFile);
			parent.DeletedDirectory+=new FTPDirectoryEventHandler(OnDeletedDirectory);
		}

		public FTPFile[] GetListing(String idx)
		{
			// Returns null for a directory never listed, which is distinct from an empty array for
			// a directory known to be empty.
			if (!cache.ContainsKey(idx))
				return null;
			// Returns a fresh array, so callers cannot alter the cached list, but the FTPFile
			// entries themselves are shared with the cache.
			return (FTPFile[]) ((ArrayList) cache[idx]).ToArray(typeof(FTPFile));
		}

		private void OnDeletedDirectory( object source, FTPDirectoryEventArgs e )
		{
			if (e.Succeeded)
			{
				// Drops the listings of the deleted directory and everything beneath it, then
				// removes its entry from the parent listing.
				RemoveCachedTree(PathUtil.GetAbsolutePath(
					connection.ServerDirectory, e.OldDirectoryPath));
				RemoveFile(e.OldDirectoryPath);
			}
		}

		private void OnRenamedFile( object source, FTPFileRenameEventArgs e )
		{
			if (e.Succeeded)
			{
				RenameFile(e.OldFilePath, e.NewFilePath);
			}
		}

		private void OnUploaded( object source, FTPFileTransferEventArgs e )
		{
			if (e.Succeeded)
			{
				UpdateFile(e.RemotePath, e.RemoteFileSize,
					e.LastWriteTime);
			}
		}

		private void OnCreatedDirectory(object source, FTPDirectoryEventArgs e )
		{
			if (e.Succeeded)
			{
				AddDirectory(e.NewDirectoryPath, e.CreationTime);
			}
		}

		private void OnDeleted( object source, FTPFileTransferEventArgs e )
		{
			if (e.Succeeded)
			{
				RemoveFile(e.RemotePath);
			}
		}

		private void OnDirectoryListed( 
			object source, FTPDirectoryListEventArgs e )
		{
			// A listing with null file info is ignored, so a failed list leaves any earlier cached
			// listing in place.
			if (e.FileInfos!=null) 
				cache[e.DirectoryPath]=
					new ArrayList(e.FileInfos);
		}

		public void Detach()
		{
			connection.CreatedDirectory-=new FTPDirectoryEventHandler(OnCreatedDirectory);
			connection.DirectoryListed-=new FTPDirectoryListEventHandler(OnDirectoryListed);
			connection.Deleted-=new FTPFileTransferEventHandler(OnDeleted);
			connection.Uploaded-=new FTPFileTransferEventHandler(OnUploaded);
			connection.RenamedFile-=new FTPFileRenameEventHandler(OnRenamedFile);
			connection.DeletedDirectory-=new FTPDirectoryEventHandler(OnDeletedDirectory);
		}

		/// <summary> Clear the file cache. </summary>
		public void ClearCache() 
		{
			cache.Clear();
		}

		/// <summary> Remove all the files that starts with path </summary>
		public void RemoveCachedTree(String path)
		{
			ArrayList list=new ArrayList();
			// Keys are collected first and removed afterwards because a Hashtable cannot be
			// changed while its keys are enumerated.
			foreach(String key in cache.Keys)
			{
				// Plain prefix match: removing "/a/b" also removes "/a/bc", and cases must match
				// exactly.
				if (key.StartsWith(path)) list.Add(key);
			}
			foreach(Object item in list)
			{
				String key=(String) item;
				cache.Remove(key);
			}
		}

		private void AddDirectory(String path, DateTime time)
		{
			// With nothing cached there is no listing to update, so the event is ignored.
			if (cache.Count==0) return;
			String absPath=PathUtil.GetAbsolutePath(
				connection.ServerDirectory, path);
			String fileName=PathUtil.GetFileName(absPath);
			String folderPath=PathUtil.GetFolderPath(absPath);
			if (cache.ContainsKey(folderPath))
			{
				ArrayList info=(ArrayList)cache[folderPath];
				// The parent listing gains an entry only if it is cached; a new directory gets
				// size 0 and the directory flag.
				info.Add(new FTPFile(fileName, 0, true, time));
			}
			// The new directory is recorded as listed and empty, so a later GetListing returns an
			// empty array without asking the server.
			cache[absPath]=new ArrayList();
		}

		private void UpdateFile(String path, long size, DateTime time)
		{
			if (cache.Count==0) return;
			String absPath=PathUtil.GetAbsolutePath(
				connection.ServerDirectory, path);
			String fileName=PathUtil.GetFileName(absPath);
			String folderPath=PathUtil.GetFolderPath(absPath);
			if (cache.ContainsKey(folderPath))
			{
				ArrayList info=(ArrayList)cache[folderPath];
				FTPFile file=FindFile(fileName, info);
				// An existing entry keeps its other fields and only gets the new size and time; a
				// missing one is added as a regular file.
				if (file!=null)
				{
					file.Size=size;
					file.LastModified=time;
				}
				else    
					info.Add(new FTPFile(fileName, size, false, time));
			}
		}

		private void RemoveFile(String path)
		{
			if (cache.Count==0) return;
			String absPath=PathUtil.GetAbsolutePath(
				connection.ServerDirectory, path);
			String fileName=PathUtil.GetFileName(absPath);
			String folderPath=PathUtil.GetFolderPath(absPath);
			if (cache.ContainsKey(folderPath))
			{
				ArrayList list=(ArrayList)cache[folderPath];
				FTPFile file=FindFile(fileName, list);
				if (file!=null)
				{
					list.Remove(file);
				}
			}
		}

		private void RenameFile(String oldPath, String newPath)
		{
			if (cache.Count==0) return;
			String oldAbsPath=PathUtil.GetAbsolutePath(
				connection.ServerDirectory, oldPath);
			String oldFileName=PathUtil.GetFileName(oldAbsPath);
			String oldFolderPath=PathUtil.GetFolderPath(oldAbsPath);
			String newAbsPath=PathUtil.GetAbsolutePath(
				connection.ServerDirectory, newPath);
			String newFileName=PathUtil.GetFileName(newAbsPath);
			String newFolderPath=PathUtil.GetFolderPath(newAbsPath);
			// Rename the cached directory
			if (cache.ContainsKey(oldAbsPath))
			{
				cache[newAbsPath]=cache[oldAbsPath];
				cache.Remove(oldAbsPath);
			}
			ArrayList oldFT=null;
			FTPFile oldFF=null;
			// Find old file
			if (cache.ContainsKey(oldFolderPath))
			{
				oldFT=(ArrayList)cache[oldFolderPath];
				oldFF=FindFile(oldFileName, oldFT);
			}
			ArrayList newFT=null;
			FTPFile newFF=null;
			// Find new file
			if (cache.ContainsKey(newFolderPath))
			{
				newFT=(ArrayList)cache[newFolderPath];
				newFF=FindFile(newFileName, newFT);
			}
			// Remove overwritten new file
			if (oldFF!=null) oldFT.Remove(oldFF);
			if (newFF!=null) newFT.Remove(newFF);
			// Change the file path, or remove the folder
			// from cache if old folder is not loaded
			if (newFT!=null)
			{
				if (oldFF!=null)
				{
					oldFF.Path=newAbsPath;
					newFT.Add(oldFF);
				}
				else
				{
					RemoveCachedTree(newFolderPath);
				}
			}
		}

		private FTPFile FindFile(String fileName, ArrayList infos)
		{
			foreach(FTPFile file in infos)
			{
				// Names are compared exactly and the first match wins; duplicate names after that
				// are not found.
				if (file.Name==fileName) return file;
			}
			return null;
		}
	}
}
