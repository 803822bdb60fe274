/*
 * Walks remote FTP directory trees and local folders to list, delete, download and upload whole
 * hierarchies. The actual server commands (listing, changing directory, deleting, transferring,
 * setting the transfer type) are left to a derived class through the abstract members. Remote
 * traversal changes the server's working directory into each subdirectory, acts on names relative
 * to it, then changes back to the directory recorded beforehand, so every step depends on the
 * working directory being where the previous step left it. Listings, existence checks and
 * transfers bump a shared operation counter that SleepIfNeeded compares with CountBeforeSleep to
 * pause the walk, and a flag set by Cancel is checked inside the loops and raised as
 * FTPTransferCancelledException. Overloads taking a wildcard wrap it in a WildcardFilter and
 * forward to the FileFilter versions.
 */
using System;
using System.Collections;
using System.IO;
using System.Threading;

using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;

namespace EnterpriseDT.Net.Ftp
	{
    /// <summary>
    /// A base class that provides recursive directory operations.
    /// </summary>
    public abstract class AbstractRecursiveOperations
		{
			/// <summary>
			/// Names a listing can return for the directory itself and its parent; checkValidDir
			/// skips both so recursion never re-enters the same directory or climbs upwards.
			/// </summary>
			private static readonly string CURRENT_DIR = ".";
			private static readonly string PARENT_DIR = ".." ;

			/// <summary>
			/// Logging object.
			/// </summary>
			private Logger log = Logger.GetLogger("RecursiveOperations");

			/// <summary>
			/// Number of counted operations after which SleepIfNeeded pauses, when sleeping is
			/// enabled.
			/// </summary>
			private int sleepAfter = 100;
			
			/// <summary>
			/// Length of each pause in seconds; SleepIfNeeded multiplies it by 1000 for
			/// Thread.Sleep.
			/// </summary>
			private int sleepTime = 60;
			
			private bool sleepEnabled = false;
			
			/// <summary>
			/// Operations since the last pause, incremented by FileDetails, DirExists, PutFile,
			/// GetFile and IncrementOperationCount, and reset to zero only after a sleep.
			/// </summary>
			private int count=0;
			
			/// <summary>
			/// Lock object guarding the read and reset of the cancel flag in MonitorCancelStatus.
			/// </summary>
			private object cancelSync = new Object();

			/// <summary>
			/// Cancel flag.
			/// </summary>
			private bool cancel = false;

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract FTPFile[] ListFiles(string directory);

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract string[] ListDirectoryNames();

			/// <summary>
			/// Read before each transfer when the mode is detected, switched only if the detected
			/// type differs, and set back afterwards by PutFile and GetFile.
			/// </summary>
			internal abstract FTPTransferType TransferType{get;set;}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void ChangeWorkingDirectoryUp();

			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract string GetCurrentDirectory();
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void ChangeWorkingDirectory(string directory);
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void DeleteFile(string filename);
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void DeleteDirectory(string directory);
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void CreateDirectory(string directory);

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void DownloadFile(String path,
				String remotefile);

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			internal abstract void UploadFile(String path,
				String remotefile);

			/// <summary>
			/// Threshold compared with the operation count; with the default 100, the walk pauses
			/// once 100 listings or transfers have been counted.
			/// </summary>
			public int CountBeforeSleep
			{
				get{return sleepAfter;}
				set{sleepAfter = value;}
			}
			
			/// <summary>
			/// Off by default, so no pause happens unless this is set.
			/// </summary>
			public bool SleepEnabled
			{
				get{return sleepEnabled;}
				set{sleepEnabled = value;}
			}
			
			/// <summary>
			/// Pause length in seconds; the default 60 gives Thread.Sleep(60000).
			/// </summary>
			public int SleepTime
			{
				get{return sleepTime;}
				set{sleepTime = value;}
			}
			
			/**
			 * <code>DirDetails</code> returns a directory listing
			 *
			 * @param remoteDir a <code>string</code> value
			 * @return a <code>FTPFile[]</code> value
			 * @exception IOException &amp; FTPException if an error occurs
			 */
			public FTPFile[] DirDetails(String remoteDir)
			{
				log.Debug("DirDetails(" + remoteDir + ")");
				// A null wildcard becomes an empty listing argument, so the listing covers the
				// whole directory.
				return DirDetails(remoteDir, null);
			}

			/**
			 * <code>DirDetails</code> returns a directory listing, by first
			 * changing the working directory, getting directory contents and
			 * then switching back
			 *
			 * @param remoteDir a <code>string</code> value
			 * @return a <code>FTPFile[]</code> value
			 * @param wildcard a <code>string</code> value
			 * @exception IOException &amp; FTPException if an error occurs
			 */
			public FTPFile[] DirDetails(String remoteDir, String wildcard)
			{
				log.Debug("DirDetails(" + remoteDir + "," + wildcard + ")");

				// A null, blank or "." directory means the current one, so no change is made and
				// nothing needs restoring.
				bool toChdir =
					(remoteDir != null)
					&& !remoteDir.Trim().Equals("")
					&& !remoteDir.Equals(CURRENT_DIR);

				// Recorded before any change so the caller's working directory can be restored at
				// the end.
				String orig = GetCurrentDirectory();

				if(toChdir)
				{
					ChangeWorkingDirectory(remoteDir);
				}
				
				// The wildcard, or an empty string, is what gets passed to ListFiles for the
				// directory now current.
				FTPFile[] contents = FileDetails(wildcard == null? "" : wildcard);

                foreach (FTPFile file in contents)
                {
                    SleepIfNeeded();
                    MonitorCancelStatus();

                    // Subdirectories are entered by their bare name, relative to the directory
                    // just listed; the recursive call changes into it and back by itself.
                    if (file.Dir && checkValidDir(file.Name))
                    {
                        // Each directory's Size grows by the sizes of its children, which already
                        // include their own descendants; e.g. a listed size of 0 with children of
                        // 10 and 20 bytes becomes 30.
                        file.Children = DirDetails(file.Name, wildcard);
                        foreach (FTPFile child in file.Children)
                        {
                            file.Size += child.Size;
                        }
                    }
                }
				
				if(toChdir)
				{
					// Restoring here puts the server back where the caller was, which the parent
					// level relies on before it recurses into the next sibling.
					ChangeWorkingDirectory(orig);
				}
				
				return contents;
			}

			/// <summary>
			/// Same walk as DirDetailsRecursive, starting with rootDir both as the key used for
			/// errors and as the directory entered.
			/// </summary>
			internal FTPFile[] DirDetailsWithErrors(String rootDir, String dir, Hashtable errors)
			{
				return DirDetailsRecursive(rootDir, rootDir, dir, errors);
			}
			
			/// <summary>
			/// Failures do not stop the walk: each directory whose change or listing throws is
			/// recorded in errors under a path built from rootDir, and contributes an empty array
			/// in place of its contents.
			/// </summary>
			internal FTPFile[] DirDetailsRecursive(String rootDir, String remoteDir,
				String wildcard, Hashtable errors)
			{
				log.Debug("DirDetails(" + rootDir + "," + wildcard + ")");

				String orig = null;
			
				try
				{
					if(remoteDir != null && !remoteDir.Trim().Equals("")
						&& !remoteDir.Equals(CURRENT_DIR))
					{
						// orig is only set when a change is made, so the restore below runs
						// exactly for the directories that were entered.
						orig = GetCurrentDirectory();
						ChangeWorkingDirectory(remoteDir);
					}
				}
				catch(Exception e)
				{
					// If the directory cannot be entered nothing was changed, so returning without
					// a restore keeps the working directory correct.
					errors[rootDir] = e;
					return new FTPFile[0];
				}

				FTPFile[] contents;
			
				try
				{
					contents = FileDetails(wildcard == null? "" : wildcard);

					foreach(FTPFile file in contents)
					{
						SleepIfNeeded();
						MonitorCancelStatus();

						if(file.Dir && checkValidDir(file.Name))
						{
							// rootDir grows by one segment per level through PathUtil.Combine,
							// giving each error a key for the full path rather than the bare name.
							file.Children =
								DirDetailsRecursive(PathUtil.Combine(rootDir, file.Name),
								file.Name, wildcard, errors);
							foreach(FTPFile child in file.Children)
							{
								file.Size += child.Size;
							}
						}
					}
				}
				catch(Exception e)
				{					
					// This catch also takes an FTPTransferCancelledException from
					// MonitorCancelStatus, so a cancel raised inside this loop is stored in errors
					// for this directory, results gathered at this level are dropped, and the
					// parent carries on with its next entry.
					errors[rootDir] = e;
					contents = new FTPFile[0];
				}
				
				if(orig != null)
				{
					ChangeWorkingDirectory(orig);
				}
				
				return contents;
			}
			
			/// <summary>
			/// Return a listing of the contents of local dir.
			/// </summary>
			/// <param name="localDir"></param>
			/// <param name="includeSubdirectories"></param>
			/// <returns></returns>
			public FTPFile[] LocalDirDetails
				(String localDir, bool includeSubdirectories)
			{
				log.Debug("LocalDirDetails(" + localDir + ","
					+ includeSubdirectories + ")");
				
				// Files come first in the result, then subdirectories, each directory carrying its
				// children and a Size equal to their summed sizes.
				ArrayList lst = new ArrayList();

				// A relative path is resolved against the process's current directory, so results
				// carry absolute FullName values.
				if(!Path.IsPathRooted(localDir))
				{
					localDir
						= Path.Combine(Directory.GetCurrentDirectory(),
						localDir);
				}

				foreach(String file in Directory.GetFiles(localDir))
				{
					// Directory.GetFiles returns paths that already include localDir; Path.Combine
					// returns the second argument unchanged when it is rooted, so this yields the
					// same file.
					FileInfo fi
						= new FileInfo(Path.Combine(localDir, file));
					lst.Add(new FTPFile(fi.Name, fi.Length, false,
						fi.LastWriteTime, fi.FullName));
				}

				if(includeSubdirectories)
				{
					foreach(String dir in
						Directory.GetDirectories(localDir))
					{
						// Cancellation is checked once per subdirectory here; this local walk
						// neither sleeps nor touches the operation count.
						MonitorCancelStatus();

						DirectoryInfo fi
							= new DirectoryInfo(Path.Combine(localDir, dir));
						FTPFile d = new FTPFile(fi.Name, 0L, true,
							fi.LastWriteTime, fi.FullName);
						// Once includeSubdirectories is true, every level below is included as
						// well.
						d.Children = LocalDirDetails(fi.FullName, true);
						foreach(FTPFile f in d.Children)
						{
							d.Size += f.Size;
						}
						lst.Add(d);	
					}
				}

				return (FTPFile[])lst.ToArray(typeof(EnterpriseDT.Net.Ftp.FTPFile));
			}

			/**
			 * <code>Delete</code> a remote directory and all its contents
			 *
			 * @param remoteDir a <code>string</code> value
			 * @exception IOException &amp; FTPException if an error occurs
			 */
			public void Delete(String remoteDir)
			{
				log.Debug("Delete(" + remoteDir + ")");
				// The listing is taken from the caller's directory, with remoteDir as the
				// argument, before changing into it.
				FTPFile[] dir = FileDetails(remoteDir);
				
				String orig = GetCurrentDirectory();
				// Entries are then deleted by bare name relative to remoteDir.
				ChangeWorkingDirectory(remoteDir);

				for(int i=0; i < dir.Length; i++)
				{
					MonitorCancelStatus();

					if(checkValidDir(dir[i].Name))
					{
						if(dir[i].Dir)
						{
							// Subdirectories are emptied and removed depth first, so every
							// directory is empty by the time DeleteDirectory is called on it.
							DeleteRecurse(dir[i].Name);
						}
						else
						{
							DeleteFile(dir[i].Name);
						}
					}
				}
				
				// Going back first means remoteDir, given relative to the original directory,
				// names the right directory for the removal, and the server is no longer inside
				// the directory being removed.
				ChangeWorkingDirectory(orig);
				DeleteDirectory(remoteDir);
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			private void DeleteRecurse(String dir)
			{
				// Same steps as Delete for one nested level: list by name, enter, delete children,
				// return to the parent and remove the now empty directory.
				FTPFile[] fdir = FileDetails(dir);
				
				String orig = GetCurrentDirectory();
				ChangeWorkingDirectory(dir);
				
				for(int i=0; i < fdir.Length; i++)
				{
					MonitorCancelStatus();

					if(checkValidDir(fdir[i].Name))
					{
						if(fdir[i].Dir)
						{
							DeleteRecurse(fdir[i].Name);
						}
						else
						{
							DeleteFile(fdir[i].Name);
						}
					}
				}
				
				ChangeWorkingDirectory(orig);
				DeleteDirectory(dir);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void DeleteFilesCurrentDir(String wildcard)
			{
				log.Debug("DeleteFilesCurrentDir(" + wildcard + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				DeleteFilesCurrentDir(new FileFilter(wcf.Accept));
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void DeleteFilesCurrentDir(FileFilter filter)
			{
				// Only plain files in the current directory are candidates; directories are never
				// passed to the filter, so "." and ".." need no separate check.
				FTPFile[] dir = FileDetails("");

				for(int i = 0; i < dir.Length; i++)
				{
					MonitorCancelStatus();

					if(!dir[i].Dir && filter(dir[i]))
					{
						DeleteFile(dir[i].Name);
					}
				}
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void DeleteFiles(String remoteDir,
				String wildcard, bool recurse)
			{
				log.Debug("DeleteFiles(" + remoteDir + "," + wildcard + ","
					+ recurse + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				DeleteFiles(remoteDir, new FileFilter(wcf.Accept), recurse);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void DeleteFiles
				(String remoteDir, FileFilter filter, bool recurse)
			{
				log.Debug("DeleteFiles(" + remoteDir + ","
					+ filter + "," + recurse + ")");
				
				bool toChdir =
					(remoteDir != null)
					&& !remoteDir.Trim().Equals("")
					&& !remoteDir.Equals(CURRENT_DIR);
				
				// Without recursion only files directly in remoteDir are filtered and deleted;
				// with it every subdirectory is visited as well.
				if(!recurse)
				{
					String orig = GetCurrentDirectory();
					
					if(toChdir)
					{
						ChangeWorkingDirectory(remoteDir);
					}
					
					DeleteFilesCurrentDir(filter);
					
					if(toChdir)
					{
						ChangeWorkingDirectory(orig);
					}
				}
				else
				{
					DeleteFiles(remoteDir, filter);
				}
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void DeleteFiles(String remoteDir, String wildcard)
			{
				log.Debug("DeleteFiles(" + remoteDir + "," + wildcard + ")");
				
				WildcardFilter wcf = new WildcardFilter(wildcard);
				DeleteFiles(remoteDir, new FileFilter(wcf.Accept));
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void DeleteFiles(String remoteDir, FileFilter filter)
			{
				log.Debug("DeleteFiles(" + remoteDir + "," + filter + ")");
				
				bool toChdir =
					(remoteDir != null)
					&& !remoteDir.Trim().Equals("")
					&& !remoteDir.Equals(CURRENT_DIR);

				String orig = GetCurrentDirectory();
				
				if(toChdir)
				{
					ChangeWorkingDirectory(remoteDir);
				}
				
				FTPFile[] dir = FileDetails("");

				for(int i = 0; i < dir.Length; i++)
				{
					MonitorCancelStatus();

					// Directories are not filtered: every subdirectory is descended into and only
					// matching files are removed, so the directory tree itself stays in place.
					if(checkValidDir(dir[i].Name))
					{
						if(dir[i].Dir)
						{
							DeleteFilesRecurse(dir[i].Name, filter);
						}
						else
						{
							if(filter(dir[i]))
							{
								DeleteFile(dir[i].Name);
							}
						}
					}
				}

				if(toChdir)
				{
					ChangeWorkingDirectory(orig);
				}
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			private void DeleteFilesRecurse(String fdir, FileFilter wildcard)
			{
				// Unlike DeleteRecurse, this enters the directory before listing it, lists with an
				// empty argument, and removes no directories.
				String orig = GetCurrentDirectory();
				ChangeWorkingDirectory(fdir);
				FTPFile[] dir = FileDetails("");
				
				for(int i = 0; i < dir.Length; i++)
				{
					MonitorCancelStatus();

					if(checkValidDir(dir[i].Name))
					{
						if(dir[i].Dir)
						{
							DeleteFilesRecurse(dir[i].Name, wildcard);
						}
						else
						{
							if(wildcard(dir[i]))
							{
								DeleteFile(dir[i].Name);
							}
						}
					}
				}
				
				// Returning to the parent keeps the parent's loop working with names relative to
				// it.
				ChangeWorkingDirectory(orig);
				return;
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void GetFilesFromCurrentDir(String localDir,
				String wildcard, bool detectTransferMode)
			{
				log.Debug("GetFilesFromCurrentDir(" + localDir
					+ "," + wildcard + "," + detectTransferMode + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				GetFilesFromCurrentDir(localDir,
					new FileFilter(wcf.Accept), detectTransferMode);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void GetFilesFromCurrentDir(String localDir,
				FileFilter filter, bool detectTransferMode)
			{
				log.Debug("GetFilesFromCurrentDir(" + localDir
					+ "," + filter + "," + detectTransferMode + ")");

				// DirectoryInfo.Create does nothing when the folder already exists, so repeated
				// downloads into the same folder are allowed.
				DirectoryInfo newdir = new DirectoryInfo(localDir);
				newdir.Create();
				
				FTPFile[] dir = FileDetails("");
				

				for(int i = 0; i < dir.Length; i++)
				{
					SleepIfNeeded();
					MonitorCancelStatus();

					// Only files that pass the filter are fetched; subdirectories of the remote
					// directory are ignored.
					if(!dir[i].Dir && filter(dir[i]))
					{
						GetFile(newdir.FullName, dir[i].Name,
							detectTransferMode);
					}
				}
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Get(String localDir, String remoteDir,
				bool detectTransferMode)
			{
				log.Debug("Get(" + localDir
					+ "," + remoteDir + "," + detectTransferMode + ")");

				DirectoryInfo lDir = new DirectoryInfo(localDir); 
				// localDir is split into its parent and last segment so GetDir recreates the last
				// segment under the parent and checks it stays inside it; e.g. C:\out\site gives
				// parent C:\out and folder site, and a null filter takes every file and
				// subdirectory.
				String ldir = lDir.Parent.FullName;

				GetDir(ldir, lDir.Name, remoteDir, null, detectTransferMode);
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Get(String localDir, String remoteDir,
				String wildcard, bool detectTransferMode)
			{
				log.Debug("Get(" + localDir + "," + remoteDir + ","
					+ wildcard + "," + detectTransferMode + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				Get(localDir, remoteDir, new FileFilter(wcf.Accept),
					detectTransferMode);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Get(String localDir, String remoteDir,
				FileFilter filter, bool detectTransferMode)
			{
				log.Debug("Get(" + localDir + "," + remoteDir + ","
					+ filter + "," + detectTransferMode + ")");

				DirectoryInfo lDir = new DirectoryInfo(localDir); 
				String ldir = lDir.Parent.FullName;

				GetDir(ldir, lDir.Name, remoteDir, filter, detectTransferMode);
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Get(String localDir,
				String remoteDir,
				String wildcard,
				bool detectTransferMode,
				bool recurse)
			{
				log.Debug("Get(" + localDir + "," + remoteDir + ","
					+ wildcard +  "," + detectTransferMode
					+ "," + recurse + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				Get(localDir, remoteDir, new FileFilter(wcf.Accept),
					detectTransferMode, recurse);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Get(String localDir,
				String remoteDir,
				FileFilter filter,
				bool detectTransferMode,
				bool recurse)
			{
				log.Debug("Get(" + localDir + "," + remoteDir + ","
					+ filter +  "," + detectTransferMode
					+ "," + recurse + ")");

				bool toChdir =
					(remoteDir != null)
					&& !remoteDir.Trim().Equals("")
					&& !remoteDir.Equals(CURRENT_DIR);

				// Non-recursive downloads take only the matching files of remoteDir into localDir
				// itself; the recursive branch mirrors the whole tree, and there the filter also
				// decides which subdirectories are entered.
				if(!recurse)
				{

					String orig = GetCurrentDirectory();
										
					if(toChdir)
					{
						ChangeWorkingDirectory(remoteDir);
					}
					
					
					GetFilesFromCurrentDir(localDir, filter,
						detectTransferMode);
					
					if(toChdir)
					{
						ChangeWorkingDirectory(orig);
					}
				}
				else
				{
					Get(localDir, remoteDir, filter, detectTransferMode);
				}
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void PutFilesIntoCurrentDir(String localDir,
				String wildcard, bool detectTransferMode)
			{
				log.Debug("PutFilesIntoCurrentDir(" + localDir
					+ "," + wildcard + "," + detectTransferMode + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				PutFilesIntoCurrentDir(localDir, new FileFilter(wcf.Accept), 
					detectTransferMode);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void PutFilesIntoCurrentDir(String localDir,
				FileFilter filter, bool detectTransferMode)
			{
				log.Debug("PutFilesIntoCurrentDir(" + localDir
					+ "," + filter + detectTransferMode + ")");

				DirectoryInfo lDir = new DirectoryInfo(localDir); 
				
				// Files are filtered by wrapping each in an FTPFile, and each is uploaded under
				// its own name into whatever the current remote directory is.
				FileInfo[] files = GetFileList(lDir, filter);

				for(int i = 0; i < files.Length; i++)
				{
					SleepIfNeeded();
					MonitorCancelStatus();

					PutFile(files[i], detectTransferMode);
				}
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Put(String localDir, String remoteDir,
				bool detectTransferMode)
			{
				log.Debug("Put(" + localDir
					+ "," + remoteDir + "," + detectTransferMode + ")");
				DirectoryInfo lDir = new DirectoryInfo(localDir); 
				
				// A null filter uploads every file and subdirectory of localDir.
				PutDir(lDir, remoteDir, null, detectTransferMode);
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Put(String localDir, String remoteDir,
				String wildcard, bool detectTransferMode)
			{
				log.Debug("Put(" + localDir
					+ "," + remoteDir + "," + wildcard + ","
					+ detectTransferMode + ")");

				WildcardFilter wcf = new WildcardFilter(wildcard);
				Put(localDir, remoteDir, new FileFilter(wcf.Accept),
					detectTransferMode);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Put(String localDir, String remoteDir,
				FileFilter filter, bool detectTransferMode)
			{
				log.Debug("Put(" + localDir
					+ "," + remoteDir + "," + filter + ","
					+ detectTransferMode + ")");

				DirectoryInfo lDir = new DirectoryInfo(localDir); 
				
				PutDir(lDir, remoteDir, filter, detectTransferMode);
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Put(String localDir,
				String remoteDir,
				String wildcard,
				bool detectTransferMode,
				bool recurse)
			{
				log.Debug("Put(" + localDir + "," + remoteDir + ","
					+ wildcard +  "," + detectTransferMode
					+ "," + recurse + ")");
				

				WildcardFilter wcf = new WildcardFilter(wildcard);
				Put(localDir, remoteDir, new FileFilter(wcf.Accept),
					detectTransferMode, recurse);
			}

			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			/// <exception cref="FTPTransferCancelledException"></exception>
			public void Put(String localDir,
				String remoteDir,
				FileFilter filter,
				bool detectTransferMode,
				bool recurse)
			{
				log.Debug("Put(" + localDir + "," + remoteDir + ","
					+ filter +  "," + detectTransferMode
					+ "," + recurse + ")");

				// Non-recursive uploads send only the matching files of localDir into remoteDir;
				// the recursive branch recreates localDir's subdirectories on the server.
				if(!recurse)
				{

					bool toChdir =
						(remoteDir != null)
						&& !remoteDir.Trim().Equals("")
						&& !remoteDir.Equals(CURRENT_DIR);

					String orig = GetCurrentDirectory();
					
					if(toChdir)
					{
						ChangeWorkingDirectory(remoteDir);
					}
					
					PutFilesIntoCurrentDir(localDir, filter,
						detectTransferMode);
					
					if(toChdir)
					{
						ChangeWorkingDirectory(orig);
					}
				}
				else
				{
					Put(localDir, remoteDir, filter, detectTransferMode);
				}
			}

			/// <summary>
			/// Only sets a flag; the running operation stops at its next MonitorCancelStatus check,
			/// which happens per entry inside the loops, so a transfer already under way completes
			/// first.
			/// </summary>
			public void Cancel()
			{
				cancel = true;
			}
			
			/// <summary>
			/// The count can pass the threshold between checks, since several operations may be
			/// counted per loop entry; the pause happens at the next loop step and then resets the
			/// count to zero.
			/// </summary>
			internal void SleepIfNeeded()
			{
				if(sleepEnabled && count >= sleepAfter)
				{
					log.Debug("Sleeping for " + sleepTime
						+ " seconds during recursive operation");
					
					Thread.Sleep(sleepTime * 1000);
					
					log.Debug("Resuming recursive operation");
					count = 0;
				}
			}

			
			/// <summary>
			/// Lets the derived class count operations of its own toward the sleep threshold.
			/// </summary>
			internal void IncrementOperationCount()
			{
				count++;
			}
			
			/**
			 * 
			 *
			 * @param start a <code>FileInfo</code> value
			 * @param remoteDir a <code>string</code> value
			 * @exception IOException &amp; FTPException if an error occurs
			 */
			private void PutDir(DirectoryInfo start, 
				String remoteDir,
				FileFilter filter,
				bool detectTransferMode)
			{
				bool toChdir = 
					(remoteDir != null)
					&& !remoteDir.Equals("")
					&& !remoteDir.Equals(CURRENT_DIR);

				// The remote directory is created if missing, entered, filled with subdirectories
				// first and then files, and left again, so each recursive call starts and ends in
				// its parent's directory.
				String orig = GetCurrentDirectory();
				
				if(toChdir)
				{
					// don't bother trying to create a dir that already exists
					// as it may/will cause problems for ftp servers that deny
					// this request
					
					if(!DirExists(remoteDir))
					{
						CreateDirectory(remoteDir);
					}
					else
					{
						log.Debug("'" + remoteDir + "' "
							+ "already exists - not creating");
					}
					
					ChangeWorkingDirectory(remoteDir);
				}

				// The filter applies to directory names too, so a subdirectory whose name does not
				// match is not uploaded at all.
				DirectoryInfo[] dirs = GetDirectoryList(start, filter);

				for(int i = 0; i < dirs.Length; i++)
				{
					SleepIfNeeded();
					MonitorCancelStatus();

					// Each local subdirectory becomes a remote one of the same name, created and
					// entered relative to the directory entered above.
					if(checkValidDir(dirs[i].Name))
						PutDir(dirs[i], dirs[i].Name, filter,
							detectTransferMode);
				}
				
				FileInfo[] files = GetFileList(start, filter);

				for(int i = 0; i < files.Length; i++)
				{
					SleepIfNeeded();
					MonitorCancelStatus();

					PutFile(files[i], detectTransferMode);
				}

				if(toChdir)
				{
					ChangeWorkingDirectory(orig);
				}
			}
			
			private FileInfo[] GetFileList
				(DirectoryInfo dir, FileFilter filter)
			{
				ArrayList lst = new ArrayList();
				FileInfo[] all = dir.GetFiles();
				
				for(int i = 0; i < all.Length; i++)
				{
					MonitorCancelStatus();

					// Each file is wrapped in an FTPFile so the same FileFilter delegates used for
					// remote listings can judge local files.
					FTPFile ff = new FTPFile(all[i].Name,
						all[i].Length, false,
						all[i].LastWriteTime);
					// A null filter accepts everything.
					if(filter == null || filter(ff))
					{
						lst.Add(all[i]);
					}
				}
				
				return (FileInfo[])lst.ToArray(typeof(System.IO.FileInfo));
			}

			private DirectoryInfo[] GetDirectoryList
				(DirectoryInfo dir, FileFilter filter)
			{
				ArrayList lst = new ArrayList();
				DirectoryInfo[] all = dir.GetDirectories();
				
				for(int i = 0; i < all.Length; i++)
				{
					MonitorCancelStatus();

					// Directories are presented to the filter with size 0 and the directory flag
					// set.
					FTPFile ff = new FTPFile(all[i].Name,
						0, true, all[i].LastWriteTime);
					if(filter == null || filter(ff))
					{
						lst.Add(all[i]);
					}
				}
				
				return (DirectoryInfo[])lst.ToArray(typeof(System.IO.DirectoryInfo));
			}

			/// <summary>
			/// Determine whether directory exists on the server.
			/// </summary>
			/// <param name="dir"></param>
			/// <returns></returns>
			private bool DirExists(String dir)
			{
				// Names come from the current remote directory, so dir must be a bare name
				// relative to it; the match is exact and case sensitive.
				String[] dirs = ListDirectoryNames();
				count++;
				for(int i = 0; i < dirs.Length; i++)
				{
					if(dir.Equals(dirs[i])) return true;
				}
				return false;
			}

			 /// <exception cref="IOException"></exception>
			 /// <exception cref="FTPException"></exception>
			 private void PutFile(FileInfo file, bool detectTransferMode)
			{
				// With detection off, newTransferType stays BINARY but is never applied, so the
				// upload uses whatever type is already set.
				FTPTransferType origTransferType = TransferType;
				FTPTransferType newTransferType = FTPTransferType.BINARY;

                if (detectTransferMode)
                {
                    // ASCII when FileTypes judges the file to be text, binary otherwise; the type
                    // is switched only when it differs from the current one.
                    if (FileTypes.IsASCII(file))
                    {
                        newTransferType = FTPTransferType.ASCII;
                    }

                    if (!origTransferType.Equals(newTransferType))
                    {
                        TransferType = newTransferType;
                    }
                }

				UploadFile(file.FullName, file.Name); 
				// One transfer counts as one operation toward the sleep threshold.
				count++;
                if (detectTransferMode)
                {
                    // Restoring the previous type keeps one file's detected type from carrying
                    // over into later transfers made through this object.
                    if (!origTransferType.Equals(newTransferType))
                    {
                        TransferType = origTransferType;
                    }
                }
			}

			/**
			 * 
			 *
			 * @param localDir a <code>string</code> path to dir containing files
			 * @param localFile a <code>string</code> file name
			 * @param remotePath a <code>string</code> remote file path
			 * @exception IOException &amp; FTPException if an error occurs
			 */
			private void GetDir(String localDir,
				String localFile, String remotePath,
				FileFilter filter, bool detectTransferMode)
			{
				log.Debug("GetDir(" + localDir
					+ "," + localFile + "," + remotePath + ")");

				// With localDir null the folder is localFile alone, taken relative to the
				// process's current directory, and no containment check is made.
				DirectoryInfo newdir = new DirectoryInfo(localDir != null? 
					localDir + "\\" + localFile : localFile);
				// Remote names become local path segments, so a name such as .. or one containing
				// separators could resolve outside localDir; such a name aborts the whole download
				// with an IOException.
				if(localDir != null && !IsWithinDirectory(localDir, newdir.FullName))
				{
					throw new IOException("Directory name '" + localFile
						+ "' resolves outside of '" + localDir + "'");
				}
				log.Debug("mkdir=" + newdir.FullName);
				newdir.Create();
				
				String orig = GetCurrentDirectory();
				// remotePath is entered relative to the current remote directory; nested calls
				// pass the bare subdirectory name, and the change back at the end restores the
				// parent for the caller's loop.
				ChangeWorkingDirectory(remotePath);
				
				FTPFile[] dir = FileDetails("");

				for(int i = 0; i < dir.Length; i++)
				{
					SleepIfNeeded();
					MonitorCancelStatus();

					if(checkValidDir(dir[i].Name))
					{
						// The filter is applied to directories as well as files here, so a
						// subdirectory is only downloaded if its own entry matches.
						if(filter == null || filter(dir[i]))
						{
							if(dir[i].Dir)
							{
								GetDir(newdir.FullName, dir[i].Name, dir[i].Name,
									filter, detectTransferMode);
							}
							else
							{
								GetFile(newdir.FullName, dir[i].Name,
									detectTransferMode);
							}
						}
					}
				}

				ChangeWorkingDirectory(orig);
			}
			
			/// <exception cref="IOException"></exception>
			/// <exception cref="FTPException"></exception>
			private void GetFile(String localDir, String remotefile,
				bool detectTransferMode)
			{
				log.Debug("GetFile(" + localDir + "," + remotefile
					+ "," + detectTransferMode + ")");

				// The local name is remotefile joined to localDir with a backslash separator.
				FileInfo localFile  = new FileInfo(localDir + "\\" + remotefile);
				if(!IsWithinDirectory(localDir, localFile.FullName))
				{
					throw new IOException("File name '" + remotefile
						+ "' resolves outside of '" + localDir + "'");
				}
				FTPTransferType origTransferType = TransferType;
				FTPTransferType newTransferType = FTPTransferType.BINARY;

                if (detectTransferMode)
                {
                    // The type is decided and applied the same way as in PutFile, judged from the
                    // local target file.
                    if (FileTypes.IsASCII(localFile))
                    {
                        newTransferType = FTPTransferType.ASCII;
                    }
                    log.Debug("Current type: " + origTransferType
                        + ". Detected required type: " + newTransferType);

                    if (!origTransferType.Equals(newTransferType))
                    {
                        TransferType = newTransferType;
                    }
                }

				DownloadFile(localFile.FullName, remotefile);
				count++;
                if (detectTransferMode)
                {
                    if (!origTransferType.Equals(newTransferType))
                    {
                        TransferType = origTransferType;
                    }
                }
			}

			private static bool IsWithinDirectory(String baseDir, String path)
			{
				// A trailing separator is forced onto the base so a sibling sharing a prefix does
				// not match: base C:\data gives C:\data\, which C:\data2\f does not start with,
				// while C:\data\..\x normalises to C:\x and is rejected too.
				String basePath = Path.GetFullPath(baseDir).TrimEnd(
					Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
					+ Path.DirectorySeparatorChar;
				// The comparison ignores case, matching file systems that treat names
				// case-insensitively.
				return Path.GetFullPath(path).StartsWith(basePath,
					StringComparison.OrdinalIgnoreCase);
			}

			/**
			 *
			 * @param dir a <code>string</code> value
			 * @return an <code>FTPFile[]</code> value
			 * @exception IOException &amp; FTPException if an error occurs
			 */
			private FTPFile[] FileDetails(String dir)
			{	
				// A null argument is listed as the current directory; each call counts as one
				// operation toward the sleep threshold.
				if(dir == null)
					dir = "";
				FTPFile[] files =
					ListFiles(dir);

				count++;
				return files;
			}

			/**
			 * Simple test for whether dir is either "." or ".." and return false
			 * if it is
			 * @param dir folder name
			 * @return true is the dir not "." or ".."
			 */
			private bool checkValidDir(String dir)
			{
				// Names are trimmed before the comparison, so an entry like " . " is skipped too.
				String s = dir.Trim();
				if(!s.Equals(CURRENT_DIR) && !s.Equals(PARENT_DIR))
				{
					return true;
				}
				else
				{
					log.Debug("Invalid dir '" + dir + "'");
					return false;
				}
				
			}
			
			/// <exception cref="FTPTransferCancelledException"></exception>
			private void MonitorCancelStatus()
			{
				lock(cancelSync)
				{
					// The flag is cleared as the cancellation is raised, so a later operation on
					// this object starts without a pending cancel.
					if(cancel)
					{
						cancel = false;
						throw new FTPTransferCancelledException
							("Synchronize operation cancelled.", 0);
					}
					cancel = false;
				}
			}
		}
}
