using System;
using System.Collections;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace FtpSynchronization
{
	/// <summary>
	/// Utility class that executes a synchronize, comparing the local contents
	/// to those of a remote directory and updating as specified by the rules.
	/// </summary>
	class FtpSynchronizer
	{
	    private ExFTPConnection connection;
		private Logger log = Logger.GetLogger("FTPSynchronizer");
		private ILogTag logTag;
		
		private object cancelLock = new object();
		/// True when the operation is cancelled
        private bool cancelled;
        
		/// <summary>List of async results for transfer operations as they are started
		/// and completed.
		/// </summary>
		public ArrayList activeTransfers = new ArrayList();

		Synchronization.CountingSemaphore semaphore = new Synchronization.CountingSemaphore(1);

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="conn">The connection over which we are performing the operation</param>
		/// <param name="tag">The tag used when logging</param>
		public FtpSynchronizer(ExFTPConnection conn, ILogTag tag)
		{
			this.connection = conn;
			this.logTag = tag;
		}
		
		public ILogTag LogTag
		{
			get { return this.logTag; }
			set { this.logTag = value; }
		}

		/// Background operation that prepares for synchronization.
		public IAsyncResult BeginSynchronize(FTPSyncRules rules, string localDirectory, string serverDirectory, AsyncCallback asyncCallback, object asyncState)
		{
			log.Info($"Synchronize {localDirectory} with {serverDirectory}");
			
			// The arguments are validated on the caller's thread, so bad input throws here rather
			// than inside the background work.
			if (rules.FilterType == FTPFilterType.Callback && rules.FilterCallback == null)
			{
				throw new ArgumentNullException("SyncRules.FilterCallback");
			}
			if (localDirectory == null)
			{
				throw new ArgumentNullException("localDirectory");
			}
			if (serverDirectory == null)
			{
				throw new ArgumentNullException("serverDirectory");
			}
			
			//reset the cancel flag
			cancelled = false;
			
			var syncTask = new SyncTask(this, connection, asyncCallback, asyncState, MethodIdentifier.Synchronize, rules, localDirectory, serverDirectory);
			syncTask.Rules = rules;
			syncTask.LocalDirectory = ResolveLocalDirectory(connection.LocalDirectory, localDirectory);
			syncTask.RemoteDirectory = ResolveRemoteDirectory(connection.ServerDirectory, serverDirectory);
			log.Debug($"Local directory: {syncTask.LocalDirectory}, Server directory: {syncTask.RemoteDirectory}");
			
			syncTask.Results = new FTPSyncResults();
			syncTask.Counter = new TransferCounter(new AsyncCallback(OnTransfersComplete), syncTask);
			
			// We get the remote file listing in the background. The results of that
			// will be passed back from here to OnGetFileInfos.
            ThreadPool.QueueUserWorkItem(
                s =>
                    {
                        try
                        {
                            Logger.SetTag(this.LogTag);
                            
                            semaphore.TryAcquire(0);
                            
                            // An upload with TransferAlways skips the remote listing. With an
                            // empty remote side there are no remote-only pairs, so
                            // DeleteIfSourceAbsent can never delete anything in this mode.
                            if (rules.Direction == TransferDirection.UPLOAD && rules.TransferAlways)
                            {
                                QueueSynchronize(syncTask, new FTPFile[0]);
                            }
                            else
                            {
                                connection.BeginDirectoryExists(
                                    syncTask.RemoteDirectory,
                                    OnDirectoryExists,
                                    syncTask);
                            }
                        }
                        catch (Exception ex)
                        {
                            this.log.Error(ex);
                        }
                        finally
                        {
                            Logger.ClearTag();
                        }
                    });

            return syncTask;
		}

		/// Completes a call to <see cref="BeginSynchronize"/>
		public FTPSyncResults EndSynchronize(IAsyncResult asyncResult)
		{
            connection.CheckAsyncResult(asyncResult, new MethodIdentifier[] { MethodIdentifier.Synchronize });
			return (FTPSyncResults)((FTPTask)asyncResult).GetResult();
		}

		/// Synchronize a local folder with a remote folder. The <paramref name="rules"/> parameter specifies which
		/// files are to be transferred, depending on how the match between files 
		/// in each directory.
		[MethodIdentifier(MethodIdentifier.Synchronize, typeof(FTPSyncRules), typeof(string), typeof(string))]
		public FTPSyncResults Synchronize(FTPSyncRules rules, string localDirectory, string serverDirectory)
		{
			return EndSynchronize(this.BeginSynchronize(rules, localDirectory, serverDirectory, null, null));
		}

		/// Cancels any recursive operation currently executing
		public void Cancel()
		{
			lock (cancelLock)
			{
				cancelled = true;
				CancelTransfers();
			}
		}
		/// <summary>Call this to cancel any and all transfer operations</summary>
		private void CancelTransfers()
		{
			if (activeTransfers != null) 
			{
				lock(activeTransfers.SyncRoot)
				{
					log.Debug("Cancelling {0} tasks", activeTransfers.Count);
					// The list is copied and cleared while the lock is held. Cancelling works on
					// the copy, and an exception from one task is only logged so the remaining
					// tasks are still cancelled.
					FTPTask[] tasks = (FTPTask[])activeTransfers.ToArray(typeof(FTPTask));
					activeTransfers.Clear();
					foreach (FTPTask pendingTransfer in tasks)
					{
						try
						{
							pendingTransfer.Cancel();
						}
						catch (Exception e)
						{
							log.Error(e);
						}
					}
					log.Debug("All tasks cancelled");
				}
			}
		}
		
		/// <summary>Called back when DirectoryExists() completes. Will invoke
		/// the remote file listing operation.</summary>
		private void OnDirectoryExists(IAsyncResult asyncResult)
		{
            try
            {
                Logger.SetTag(this.logTag);
                SyncTask syncTask = (SyncTask)asyncResult.AsyncState;
                ExFTPConnection conn = syncTask.Connection;
                try
                {
                    if (conn.EndDirectoryExists(asyncResult))
                    {
                        this.log.Debug("Remote directory exists - get listing");
                        string fileNameFilter = syncTask.Rules.FilterOnServer ?
                            syncTask.Rules.FileNameFilter : null;
                        if (syncTask.Rules.StopOnError)
                        {
                            conn.BeginGetFileInfos(
                                syncTask.RemoteDirectory,
                                fileNameFilter,
                                syncTask.Rules.IncludeSubdirectories,
                                OnGetFileInfos,
                                syncTask);
                        }
                        else
                        {
                            conn.BeginGetFileInfos(
                                syncTask.RemoteDirectory,
                                fileNameFilter,
                                syncTask.Rules.IncludeSubdirectories,
                                syncTask.FileInfoCache,
                                OnGetFileInfos,
                                syncTask);
                        }
                    }
                    else
                    {
                        this.log.Debug("Remote directory does not exist");
                        QueueSynchronize(syncTask, new FTPFile[0]);
                    }
                }
                catch (Exception e)
                {
                    try
                    {
                        this.Cancel();
                        conn.TaskProcessor.A82pvAj2Su(syncTask, e);
                        CompleteTask(syncTask, conn);
                    }
                    catch(Exception e2)
                    {
                        log.Error(e2);
                    }
                }
            }
            finally
            {
                Logger.ClearTag();
            }
		}
		
		private void CompleteTask(SyncTask syncTask, ExFTPConnection conn)
		{
			conn.TaskProcessor.oxDpexDKgU(syncTask, conn);
			this.semaphore.Release();
		}

		/// <summary>Called back when GetFileInfos() completes. Get the local
		/// file listing and process any directories. Then get the files and 
		/// synchronize each in turn.</summary>
		private void OnGetFileInfos(IAsyncResult asyncResult)
		{
            try
            {
                Logger.SetTag(this.logTag);
                SyncTask syncTask = (SyncTask)asyncResult.AsyncState;
                ExFTPConnection conn = syncTask.Connection;
                try
                {
                    FTPFile[] remoteFiles = syncTask.Connection.EndGetFileInfos(asyncResult);
                    log.Debug("OnGetFileInfos: " + remoteFiles.Length + " remote files");
                    syncTask.Results.GoCpPBSFfA(
                        remoteFiles, syncTask.RemoteDirectory, syncTask.FileInfoCache);

                    QueueSynchronize(syncTask, remoteFiles);
                }
                catch (Exception e)
                {
                    try
                    {
                        this.Cancel();
                        conn.TaskProcessor.A82pvAj2Su(syncTask, e);
                        CompleteTask(syncTask, conn);
                    }
                    catch(Exception e2)
                    {
                        log.Error(e2);
                    }
                }
            }
            catch (Exception ex)
            {
                log.Error(ex);
            }
            finally
            {
                Logger.ClearTag();
            }
		}
		
		private void QueueSynchronize(SyncTask syncTask, FTPFile[] remoteFiles)
		{
            // Spawn new thread to synch to avoid blocking notification thread.
            ThreadPool.QueueUserWorkItem(
                state =>
                    {
                        try
                        {
                            Logger.SetTag(this.LogTag);
                            Synchronize(syncTask, remoteFiles);
                        }
                        catch (Exception ex)
                        {
                            this.log.Error(ex);
                        }
                        finally
                        {
                            Logger.ClearTag();
                        }
                    });
		}

		/// <summary>Called by background thread that performs the matching of local
		/// and remote files and then executes the transfer operations.</summary>
		private void Synchronize(SyncTask syncTask, FTPFile[] remoteFiles)
		{
			log.Debug("Synchronize() - entry");
            
			ExFTPConnection conn = syncTask.Connection;
			
            try
            {
                ArrayList remoteDirectories = new ArrayList();
                ArrayList localDirectories = new ArrayList();
                
                FTPFile[] localFiles = GetLocalFileListing(conn, syncTask.LocalDirectory, syncTask.Rules.IncludeSubdirectories);
                Hashtable actions = MatchDirectories(syncTask, localFiles, remoteFiles, remoteDirectories, localDirectories);
                // When the OnSynchronizing notification returns false, nothing is created or
                // transferred, and completion is reported with the cancelled flag set.
                if (conn.OnSynchronizing(syncTask.LocalDirectory, syncTask.RemoteDirectory))
                {
                    Hashtable failures = new Hashtable();
                    CreateDirectoryTree(conn, syncTask, localDirectories, actions, failures);
                    SynchronizeFiles(syncTask, remoteDirectories, actions, failures);
                }
                else
                {
                	conn.OnSynchronized(
                		syncTask.LocalDirectory, syncTask.RemoteDirectory,
                		true, syncTask.dSU1nO7M4I(), syncTask.Results);
                	CompleteTask(syncTask, conn);
                }
            }
            catch (Exception e)
            {
                try
                {
                    this.Cancel();
                    conn.TaskProcessor.A82pvAj2Su(syncTask, e);
                    CompleteTask(syncTask, conn);
                }
                catch(Exception e2)
                {
                    log.Error(e2);
                }
            }
            finally
            {
            	log.Debug("Synchronize() - exit");
            }
		}
		
		private void OnTransfersComplete(IAsyncResult asyncResult)
		{
            try
            {
                Logger.SetTag(this.logTag);
                SyncTask syncTask = (SyncTask)asyncResult;
                ExFTPConnection conn = syncTask.Connection;
                if (syncTask.Results.FailureCount > 0)
                {
                    string msg = string.Format("{0} out of {1} transfers failed", 
                        syncTask.Results.FailureCount,
                        syncTask.Results.TotalCount);
                    // Produces, for example, "2 out of 10 transfers failed" when 2 of 10 recorded
                    // results failed.
                    syncTask.eHX1vxaSPE(new FTPSyncException(msg, syncTask.Results));
                }
                // The cancelled flag passed here reflects any Cancel made during the run.
                conn.OnSynchronized(syncTask.LocalDirectory, syncTask.RemoteDirectory, this.cancelled, syncTask.dSU1nO7M4I(), syncTask.Results);
                CompleteTask(syncTask, conn);
            }
            catch(Exception ex)
            {
                log.Error(ex);
            }
            finally
            {
                Logger.ClearTag();
            }
		}
		
		/// <summary>Match local and remote folders, returning a list of
		/// local-remote pairs. Also returns the list of remote directories,
		/// sorted in creation order, ie top to bottom.</summary>
		private Hashtable MatchDirectories(SyncTask syncTask, FTPFile[] localFiles, FTPFile[] remoteFiles, ArrayList remoteDirectories, ArrayList localDirectories)
		{
			log.Debug("MatchDirectories() - entry");
			if (remoteFiles.Length != 0)
			{
				// Filter the extra directories, either . -> current and .. -> up
				remoteFiles = FilterDotDirectories(syncTask.Rules.IncludeSubdirectories, remoteFiles);
			}
			
			PairFiles(
				syncTask.LocalDirectory, localFiles, syncTask.RemoteDirectory,
				remoteFiles, remoteDirectories, localDirectories);
                
			Hashtable actions = new Hashtable();
			
			foreach(FTPFileSyncPair p in remoteDirectories)
			{
				// Cancellation is checked before each pair is evaluated, so a Cancel during rule
				// evaluation aborts before any transfer starts.
				lock(cancelLock)
				{
					if (this.cancelled)
					{
						throw new FTPTransferCancelledException("Synchronize operation cancelled.", 0);
					}
				}
				FTPSyncFileAction action = GetFileAction(syncTask.Rules, p, syncTask.Connection.TimeIncludesSeconds);
				actions[p] = action;
			}
			
			log.Debug("MatchDirectories() - exit");
			
			return actions;
		}
		
		/// <summary>Returns a list of paired files, unmatched files, and also a list of matched
		/// directories, in path sorted ascending (ie creation order)</summary>
		private void PairFiles(string localRoot, FTPFile[] localFiles, string remoteRoot, FTPFile[] remoteFiles, ArrayList remoteDirectories, ArrayList localDirectories)
		{
			Hashtable localRelativeHash = new Hashtable();
			ArrayList localDirs = new ArrayList();
			// Local paths use backslashes and remote paths use slashes. Each root gets its own
			// trailing separator so that prefix stripping leaves no leading separator.
			if (!localRoot.EndsWith("\\")) localRoot += "\\";
			BuildRelativeHash(
				localRoot, localFiles, localRelativeHash, localDirs);
			
			Hashtable remoteRelativeHash = new Hashtable();
			remoteRoot = EnsureTrailingSlash(remoteRoot);
			BuildRelativeHash(
				remoteRoot, remoteFiles, remoteRelativeHash, localDirectories);
				
			foreach (string relativePath in localRelativeHash.Keys)
			{
				remoteDirectories.Add(new FTPFileSyncPair(
					relativePath, (FTPFile)localRelativeHash[relativePath],
					(FTPFile)remoteRelativeHash[relativePath]));
				
				// Matched keys are removed, so the following loop sees only files that exist
				// remotely and nowhere locally.
				remoteRelativeHash.Remove(relativePath);
			}
			
			foreach (string relativePath in remoteRelativeHash.Keys)
			{
				remoteDirectories.Add(new FTPFileSyncPair(
					relativePath, null,
					(FTPFile)remoteRelativeHash[relativePath]));
			}
			
			// Sorting by path puts parents before their children, which is the order in which
			// folders must be created.
			remoteDirectories.Sort(); //Pair class implements IComparable
			
			if (log.IsEnabledFor(Level.ALL))
			{
				log.Log(Level.ALL, "Pairs:");
				foreach (FTPFileSyncPair f in remoteDirectories)
				{
					log.Log(Level.ALL, "  {0}: {1} <-> {2}",
						f.RelativePath,
						f.LocalFile != null ? f.LocalFile.Path : "(none)",
						f.RemoteFile != null ? f.RemoteFile.Path : "(none)");
				}
			}
		}
		
		/// <summary>Collects the files of a listing by their path relative to the
		/// root, recursing into sub-directories and recording each directory path.
		/// </summary>
		private void BuildRelativeHash(string relativeRoot, FTPFile[] files, Hashtable relativeHash, ArrayList directories)
		{
			if (files != null)
			{
				foreach (FTPFile f in files)
				{
					string relativeFilePath = f.Path;
					// The root is stripped only when it is actually a prefix. Otherwise the full
					// path is kept as the key.
					if (relativeFilePath.StartsWith(relativeRoot))
					{
						relativeFilePath = relativeFilePath.Substring(
							relativeRoot.Length);
					}
					// Both sides are keyed with "/" separators, so "sub\f.txt" locally pairs with
					// "sub/f.txt" remotely.
					relativeFilePath = relativeFilePath.Replace("\\", "/");
					
					// Directory entries are keyed as well as files, so folders also form pairs and
					// receive actions.
					relativeHash[relativeFilePath] = f;
					if (f.Dir)
					{
						directories.Add(f.Path);
						BuildRelativeHash(relativeRoot, f.Children, relativeHash, directories);
					}
				}
			}
		}
		
		/// <summary>Create any directories required throughout the entire tree
		/// topdown.</summary>
		private void CreateDirectoryTree(ExFTPConnection conn, SyncTask syncTask, ArrayList localDirectories, Hashtable actions, Hashtable failures)
		{	
			log.Debug("CreateDirectoryTree - entry");
			
			// This interferes with multi-threading so save prior state
			// and restore when done
			string serverDirectory = conn.ServerDirectory;
			try
			{
				foreach (FTPFileSyncPair p in actions.Keys)
				{
					FTPSyncFileAction action = (FTPSyncFileAction)actions[p];
					// Create dirs
					switch (action)
					{
						case FTPSyncFileAction.Download:
						{
							string dir = Path.Combine(syncTask.LocalDirectory, p.RelativePath.Replace("/", "\\"));
							try
							{
								// The target is checked against the local root before any folder
								// is created, so a relative path such as "../x" never creates
								// folders outside it.
								CheckLocalPath(syncTask.LocalDirectory, dir);
								CreateLocalDirectory(Path.GetDirectoryName(dir));
							}
							catch (Exception e) 
							{
								if (syncTask.Rules.StopOnError)
								{
									throw;
								}
								log.Error("Error while creating {0}", e, dir);
						        failures[p.RelativePath] = e;
							}
							break;
						}
						
						case FTPSyncFileAction.Upload:
						{
							string fullServerPath = syncTask.RemoteDirectory +
								p.RelativePath;
							// For a file the parent folder is used. For remote root "/r/" and
							// relative path "a/b/c.txt" this gives "/r/a/b/".
							string serverDirPath = p.LocalFile.Dir ?
								fullServerPath : fullServerPath.Substring(0, 
								fullServerPath.LastIndexOf("/") + 1);
							string dirRelativePath = p.LocalFile.Dir ?
								p.RelativePath : p.RelativePath.Substring(0, 
								p.RelativePath.LastIndexOf("/") + 1);
							try
							{
								// Creation is skipped under a folder that has already failed, so
								// one failure does not cause repeated attempts for every file
								// beneath it.
								if (FindParentPath(dirRelativePath, failures.Keys) == null)
								{
									CreateRemoteDirectory(conn, serverDirPath, localDirectories, 
										failures, syncTask.RemoteDirectory);
								}
							}
							catch (Exception e) 
							{
								if (syncTask.Rules.StopOnError)
								{
									throw;
								}
								log.Error("Error while creating {0}", e, dirRelativePath);
						        failures[dirRelativePath] = e;
							}
							break;
						}
					}
				}			
			}
			finally 
			{
				conn.ServerDirectory = serverDirectory;
			}
			
			log.Debug("CreateDirectoryTree - exit");
		}
		
		/// <summary>Find and create the local directory, also
		/// doing any necessary parent locally dirs first.</summary>
		/// <param name="dirPath"></param>
		private void CreateLocalDirectory(string dirPath)
		{
			// Path.GetDirectoryName returns null at a drive root, which ends the recursion.
			if (dirPath == null)
			{
				return;
			}
			if (!Directory.Exists(dirPath)) 
			{
				// Parents are created first, from the top of the tree down.
				CreateLocalDirectory(Path.GetDirectoryName(dirPath));
				
				log.Debug("Creating local directory {0}", dirPath);
				Directory.CreateDirectory(dirPath);
			}
			else 
			{
				log.Debug("Local directory {0} exists", dirPath);
			}	
		}
		
		/// <summary>Find and create the remote directory
		/// doing any necessary parent dirs first.</summary>
		private void CreateRemoteDirectory(ExFTPConnection conn, string dir, ArrayList cachedDirs, 
			Hashtable failures, string rootDir)
		{
			// The trailing slash is stripped so that cached entries and comparisons use one form.
			// Length > 1 keeps the root "/" intact.
			if (dir.Length > 1 && dir.EndsWith("/"))
			{
				dir = dir.Substring(0, dir.Length - 1); //strip off trailing slash
			}
			
			if (rootDir.Length > 1 && rootDir.EndsWith("/"))
			{
				rootDir = rootDir.Substring(0, rootDir.Length - 1); //strip off trailing slash
			}
			
			log.Debug("CreateRemoteDir(dirPath={0}, rootDir={1})", dir, rootDir);
			
			if (!cachedDirs.Contains(dir)) 
			{
				log.Debug("Remote dir {0} not cached", dir);
				
				if (dir == rootDir)
				{
					if (!conn.DirectoryExists(rootDir))
					{
						log.Debug("Creating remote base directory {0}", rootDir);
						conn.CreateDirectory(rootDir);
					}
				}
				else 
				{
					// create parent dirs first
					if (dir.LastIndexOf("/") > 0) // > because otherwise it's a root
					{
						string parentDir = dir.Substring(0, dir.LastIndexOf("/"));
						CreateRemoteDirectory(conn, parentDir, cachedDirs, failures, rootDir);
					}
					
					if (!conn.DirectoryExists(dir))
					{
						log.Debug("Creating remote directory {0}", dir);
						conn.CreateDirectory(dir);
					}
				}
				// The folder is cached once handled, so sibling files do not query the server
				// again for the same folder.
				cachedDirs.Add(dir);
			}
			else 
			{
				log.Debug("Remote dir {0} already cached", dir);
			}
		}

		/// <summary>
		/// Now do the whole file transfer bits. 
		/// </summary>
		/// <param name="syncTask">The Synchronize task parent </param>
		/// <param name="actions">List of FTPFileSyncPair objects representing pairs of files</param>
		/// <param name="remoteActions">The actions required to sync each pair</param>
		/// <param name="remoteFailures">Failures to create directories, by relative path</param>
		private void SynchronizeFiles(SyncTask syncTask, ArrayList actions, Hashtable remoteActions, Hashtable remoteFailures)
		{
			log.Debug("SynchronizeFiles() - entry");
			
			foreach (FTPFileSyncPair p in actions)
			{
				FTPSyncFileAction action = (FTPSyncFileAction)remoteActions[p];
				string remoteFailurePath = FindParentPath(
					p.RelativePath, remoteFailures.Keys);
				if (remoteFailurePath != null)
				{
					log.Debug("Skipping {0} since creation of parent directory failed", 
						p.RelativePath);
					syncTask.Results.AddResult(p, action, false, 
						(Exception)remoteFailures[remoteFailurePath]);
					continue;
				}
				log.Debug("Applying action {0} to {1} <=> {2}", 
					action, 
					p.LocalFile != null ? p.LocalFile.Path : "null",
					p.RemoteFile != null ? p.RemoteFile.Path : "null");
				try
				{					
				    // We only do files in the recursive transfer, the dirs have
				    // already been done directly (before files)
					switch(action)
					{
						case FTPSyncFileAction.DeleteLocal:
							// Directories were already handled by CreateDirectoryTree, so this
							// loop acts on files only.
							if (!p.LocalFile.Dir) 
							{
								File.Delete(p.LocalFile.Path);
								syncTask.Results.AddResult(p, action, true, 
									null); // success
								log.Debug("DeleteLocalFile {0} {1}", 
									syncTask.LocalDirectory, p);
							}
							break;

				        case FTPSyncFileAction.DeleteRemote:
                            if (!p.RemoteFile.Dir)
                            {
                            	DeleteRemoteFile(syncTask, p, action);
                            }
					        break;

					    case FTPSyncFileAction.Download:
					        if (!p.RemoteFile.Dir)
					        {
					        	DownloadFile(syncTask, p, action);
					        }
					        break;

					    case FTPSyncFileAction.Upload:
					        if (!p.LocalFile.Dir)
					        {
					        	UploadFile(syncTask, p, action);
							}
					        break;

                        default:
                            break;
					}
				}
				catch (Exception e)
				{
					// Without StopOnError, a failure is recorded and the loop moves on to the next
					// pair.
					syncTask.Results.AddResult(p, action, false, e);
					if (syncTask.Rules.StopOnError)
					{
						throw;
					}
				}
			}
			
			// call complete if no files in queue (due to threading issues); otherwise release
			// the count held while the transfers were queued
			if (syncTask.Counter.TotalCount == 0)
			{
				OnTransfersComplete(syncTask);
			}
			else
			{
				syncTask.Counter.Decrement();
			}
			log.Debug("SynchronizeFiles() - exit");
		}
		
		/// <summary>Kick off an individual file download</summary>
		private void DownloadFile(SyncTask syncTask, FTPFileSyncPair p, FTPSyncFileAction action)
		{
			log.Debug("DownloadFile {0} {1}", syncTask.LocalDirectory, p);
			// The same containment check runs before each download, and an IOException from it is
			// recorded as a failure of that pair by the caller.
			String localPath = CheckLocalPath(syncTask.LocalDirectory,
				Path.Combine(syncTask.LocalDirectory, p.RelativePath));
			
            // The counter is raised before the transfer begins, so the completion callback's
            // Decrement always follows a matching Increment.
            syncTask.Counter.Increment();
            IAsyncResult asyncResult = syncTask.Connection.BeginDownloadFile(localPath, p.RemoteFile.Path,
					new AsyncCallback(OnDownloaded),
					new FileTransferState(syncTask, p, action));
					
			lock(this.activeTransfers.SyncRoot)
			{
				activeTransfers.Add(asyncResult);
			}
		}
		
		/// <summary>Kick off an individual file upload</summary>
		private void UploadFile(SyncTask syncTask, FTPFileSyncPair p, FTPSyncFileAction action)
		{
            log.Debug("UploadFile {0} {1}", syncTask.RemoteDirectory, p);
            string remoteFullPath = EnsureTrailingSlash(syncTask.RemoteDirectory) +
                p.RelativePath;
                syncTask.Counter.Increment();
            IAsyncResult asyncResult = syncTask.Connection.BeginUploadFile(p.LocalFile.Path, remoteFullPath,
                    new AsyncCallback(OnUploaded),
                    new FileTransferState(syncTask, p, action));
                    
			lock(this.activeTransfers.SyncRoot)
			{
				activeTransfers.Add(asyncResult);
			}
		}
		
        /// <summary>Kick off an individual file delete</summary>
        private void DeleteRemoteFile(SyncTask syncTask, FTPFileSyncPair p, FTPSyncFileAction action)
        {
            log.Debug("DeleteRemoteFile {0} {1}", syncTask.RemoteDirectory, p);
            string remoteFullPath = EnsureTrailingSlash(syncTask.RemoteDirectory) +
                p.RelativePath;
            syncTask.Counter.Increment();
            IAsyncResult asyncResult = syncTask.Connection.BeginDeleteFile(remoteFullPath,
                    new AsyncCallback(OnDeletedFile),
                    new FileTransferState(syncTask, p, action));
                    
			lock(this.activeTransfers.SyncRoot)
			{
				activeTransfers.Add(asyncResult);
			}
        }

		/// <summary>Called back from recursive ops for downloads</summary>
		private void OnDownloaded(IAsyncResult asyncResult)
		{
            try
            {
                Logger.SetTag(this.logTag);
                FileTransferState p = (FileTransferState)asyncResult.AsyncState;
                log.Log(Level.ALL, "OnDownloaded {0}", p.FilePair);
                try
                {
                    connection.EndDownloadFile(asyncResult);
                    p.Task.Results.AddResult(p.FilePair, p.Action, true, null);
                }
                catch (Exception e)
                {
                    p.Task.Results.AddResult(p.FilePair, p.Action, false, e);
                    p.Task.Counter.RecordFailure(p.FilePair.RemoteFile.Path, e);
                    // Cancellation exceptions do not start a second cancellation round. Other
                    // failures stop the remaining transfers only under StopOnError; otherwise the
                    // failed transfer is counted off like a finished one.
                    if (!(e is FTPTaskCancelledException) &&
                        p.Task.Rules.StopOnError)
                    {
                        this.CancelTransfers();
                        this.OnTransfersComplete(p.Task);
                    }
                    else
                    {
                        lock (this.activeTransfers.SyncRoot)
                        {
                            activeTransfers.Remove(asyncResult);
                        }
                        p.Task.Counter.Decrement();
                    }
                    return;
                }

                try
                {
                    // The local write time is set to the remote LastModified, so later date
                    // comparisons see the two files as equal.
                    if (p.Task.Rules.SyncLocalDateAfterDownload)
                    {
                        FileInfo fi = new FileInfo(
                            Path.Combine(p.Task.LocalDirectory,
                            p.FilePair.RelativePath));
                        fi.LastWriteTime = p.FilePair.RemoteFile.LastModified;
                    }
                }
                catch (Exception e)
                {
                    // A failure to set the date is recorded in the counter's failures but does not
                    // change the transfer result already recorded.
                    p.Task.Counter.RecordFailure(p.FilePair.RelativePath, e);
                }

                lock (this.activeTransfers.SyncRoot)
                {
                    activeTransfers.Remove(asyncResult);
                }
                p.Task.Counter.Decrement();
            }
            catch (Exception ex)
            {
                log.Error(ex);
            }
            finally
            {
                Logger.ClearTag();
            }
		}

		/// <summary>Called back from recursive ops for uploads</summary>
		private void OnUploaded(IAsyncResult asyncResult)
		{
            try
            {
                Logger.SetTag(this.logTag);
                FileTransferState p = (FileTransferState)asyncResult.AsyncState;
                try
                {
                    log.Log(Level.ALL, "OnUploaded {0}", p.FilePair);
                    connection.EndUploadFile(asyncResult);
                    p.Task.Results.AddResult(p.FilePair, p.Action, true, null);
                }
                catch (Exception e)
                {
                    p.Task.Results.AddResult(p.FilePair, p.Action, false, e);
                    p.Task.Counter.RecordFailure(p.FilePair.RelativePath, e);
                    if (!(e is FTPTaskCancelledException) &&
                        p.Task.Rules.StopOnError)
                    {
                        this.CancelTransfers();
                    }
                }

                lock (this.activeTransfers.SyncRoot)
                {
                    activeTransfers.Remove(asyncResult);
                }
                p.Task.Counter.Decrement();
            }
            catch (Exception ex)
            {
                log.Error(ex);
            }
            finally
            {
                Logger.ClearTag();
            }
		}
		
        /// <summary>Called back from recursive ops for remote deletes</summary>
        private void OnDeletedFile(IAsyncResult asyncResult)
        {
            Logger.SetTag(this.logTag);
            try
            {
                FileTransferState p = (FileTransferState)asyncResult.AsyncState;
                try
                {
                    log.Log(Level.ALL, "OnDeleteFile {0}", p.FilePair);
                    connection.EndDeleteFile(asyncResult);
                    p.Task.Results.AddResult(p.FilePair, p.Action, true, null);
                }
                catch (Exception e)
                {
                    p.Task.Results.AddResult(p.FilePair, p.Action, false, e);
                    p.Task.Counter.RecordFailure(p.FilePair.RelativePath, e);
                    if (!(e is FTPTaskCancelledException) &&
                        p.Task.Rules.StopOnError)
                    {
                        this.CancelTransfers();
                    }
                }

                lock (this.activeTransfers.SyncRoot)
                {
                    activeTransfers.Remove(asyncResult);
                }
                p.Task.Counter.Decrement();
            }
            catch (Exception ex)
            {
                log.Error(ex);
            }
            finally
            {
                Logger.ClearTag();
            }
        }

		
		/// <summary>The action for a pair after rules applied and listeners notified</summary>
		private FTPSyncFileAction GetFileAction(FTPSyncRules rules, FTPFileSyncPair p,
			bool includeSeconds)
		{
            FTPSyncFileEventArgs e = new FTPSyncFileEventArgs(
                rules, p, ApplyRules(rules, p, includeSeconds));
            connection.OnSynchronizingFile(e);
			return e.Action;
		}
		
		/// <summary>Which action applies to a pair after rules applied</summary>
		private FTPSyncFileAction ApplyRules(FTPSyncRules rules, FTPFileSyncPair p,
			bool includeSeconds)
		{
			FTPFile firstFile = (p.LocalFile != null) ? p.LocalFile : p.RemoteFile;
			
			// With UPLOAD the local file is the source and the remote file the target. With
			// DOWNLOAD it is the reverse.
			FTPFile srcFile = (rules.Direction == TransferDirection.UPLOAD) ? 
				p.LocalFile : p.RemoteFile;
			FTPFile dstFile = (rules.Direction == TransferDirection.DOWNLOAD) ?
				p.LocalFile : p.RemoteFile;
				
			bool noSrc = srcFile == null;
			bool noDst = dstFile == null;
			// A positive comparison means the source is newer than the target. This is only
			// computed when both sides exist, so it never dereferences a missing file.
			bool dateMismatch = !noSrc && !noDst && 
				CompareDates(srcFile.LastModified, dstFile.LastModified, 
					includeSeconds) > 0;
			bool dateMatch = !noSrc && !noDst && 
				CompareDates(srcFile.LastModified, dstFile.LastModified, 
					includeSeconds) == 0;
			bool sizeMismatch = !noSrc && !noDst && (srcFile.Size != dstFile.Size);	

			FTPSyncFileAction transferIfMismatched = (rules.Direction == TransferDirection.UPLOAD) ? 
				FTPSyncFileAction.Upload : FTPSyncFileAction.Download;				
	
			// The order of these tests decides precedence. The name filter is applied first, then
			// the absent source, TransferAlways, the absent target, TransferNewOnly, size and
			// finally date. Directories are never name-filtered.
			if (!firstFile.Dir && !IsFileNameAllowed(rules, firstFile))
			{
				log.Debug("Skipping since file-name filtered out: {0}", 
					p.RelativePath);
				return FTPSyncFileAction.None;
			}
			else if (noSrc && !noDst)
			{
				if (rules.DeleteIfSourceAbsent)
				{
					log.Debug("Deleting target since source absent: {0}", 
						p.RelativePath);
					// The side deleted is always the target: local for a download, remote for an
					// upload.
					return ((rules.Direction != TransferDirection.UPLOAD) ?
						FTPSyncFileAction.DeleteLocal : FTPSyncFileAction.DeleteRemote);
				}
				else
				{
					log.Debug("Skipping since source absent: {0}", 
						p.RelativePath);
					return FTPSyncFileAction.None;
				}
			}
			else if (rules.TransferAlways)
			{
				log.Debug("Transferring since TransferAlways: {0}",
					p.RelativePath);
				return transferIfMismatched;
			}
			else if (!noSrc && noDst)
			{
				if (rules.TransferMatchingOnly)
				{
					log.Debug("Skipping since target absent and transferring matching only: {0}",
						p.RelativePath);
					return FTPSyncFileAction.None;
				}
				else
				{
					log.Debug("Transferring since target absent: {0}",
						p.RelativePath);
					return transferIfMismatched;
				}
			}
			else if (rules.TransferNewOnly)
			{ 
				log.Debug("Skipping since target present: {0}", 
					p.RelativePath);
				return FTPSyncFileAction.None;
			}
			else if (sizeMismatch) 
			{
				log.Debug("Transferring since target has different size: {0} (local={1}, remote={2})",
					p.RelativePath, p.LocalFile.Size, p.RemoteFile.Size);
				return transferIfMismatched;
			}
			else if (rules.IgnoreDate) 
			{	
				log.Debug("Skipping since target has same size and ignoring dates: {0}",
					p.RelativePath);
				return FTPSyncFileAction.None;
			}
			else if (dateMismatch) 
			{	
				log.Debug("Transferring since target older: {0} (local={1}, remote={2})",
					p.RelativePath, p.LocalFile.LastModified,
					p.RemoteFile.LastModified);
				return transferIfMismatched;
			}
			else if (dateMatch) 
			{	
				log.Debug("Skipping since same date & size: {0} (local={1}, remote={2})",
					p.RelativePath, p.LocalFile.LastModified,
					p.RemoteFile.LastModified);
				return FTPSyncFileAction.None;
			}
			else
			{
				log.Debug("Skipping since source older: {0} (local={1}, remote={2})",
					p.RelativePath, p.LocalFile.LastModified,
					p.RemoteFile.LastModified);
				return FTPSyncFileAction.None;
			}		
		}
		
		/// <summary>Is a file transferrable under name-filtering</summary>
		private bool IsFileNameAllowed(FTPSyncRules rules, FTPFile file)
		{		
			bool transferFile;
			if (rules.FilterType == FTPFilterType.Callback)
			{
				transferFile = rules.FilterCallback(file);
			}
			else if (rules.GetFilterRegexes() == null)
			{
				transferFile = true;
			}
			else 
			{
				transferFile = !rules.IncludeFilesInFilter;
				foreach (Regex nameRegex in rules.GetFilterRegexes())
				{						
					// When IncludeFilesInFilter is true, a name passes if it matches any expression.
					// When it is false, a name passes only if no expression matches it.
					if (nameRegex.IsMatch(file.Name)) 
					{
						transferFile = rules.IncludeFilesInFilter;
					}
				}
			}
			return transferFile;
		}

		/// <summary>
		/// Get the start local dir
		/// </summary>
		/// <param name="connLocalDirectory">Local directory of the connection</param>
		/// <param name="localDirectory">The local path argument as passed to Synchronize()</param>
		/// <returns>Full canonised local dir path</returns>
		private String ResolveLocalDirectory(String connLocalDirectory, String localDirectory)
		{
			// Update local directory path
			if (localDirectory == null || localDirectory.Trim() == "" || localDirectory == ".")
			{
				localDirectory = connLocalDirectory;
			} 
			else // Watch out for path canonicity (./ and ../)
			{				
				if  (!Path.IsPathRooted(localDirectory)) 
				{
					localDirectory = Path.Combine(connLocalDirectory, localDirectory);
				}
				localDirectory = Path.GetFullPath(localDirectory);
			}
			
			return localDirectory;
		}
		
		/// <summary>
		/// Get a listing of the local files, including sub-directories if specified
		/// </summary>
		/// <param name="localDirectory">Local directory for enumeration</param>
		/// <param name="includeSubDirs">Include sub directories if true</param>
		/// <returns>Local file listing including directories if <paramref name="includeSubDirs"/>
		/// was set to true.</returns>
		private FTPFile[] GetLocalFileListing(ExFTPConnection conn,
			String localDirectory, bool includeSubDirs)
		{
			log.Debug("GetLocalFileListing({0},{1})", localDirectory, includeSubDirs);
			// When the local directory is missing, the local listing is empty, so every remote
			// entry pairs with no local file.
			FTPFile[] localFiles = new FTPFile[0];
			if (Directory.Exists(localDirectory))
			{
				localFiles = conn.RecursiveOperations.LocalDirDetails(localDirectory, includeSubDirs);
			}
			
			// Without recursion, only top-level files take part, so directory entries are dropped.
			if (!includeSubDirs) 	// Remove any directories from the result (this is a top-level only result)
			{
			    ArrayList files = new ArrayList();
				foreach(FTPFile f in localFiles)
				{
					if (!f.Dir)
                    {
                        files.Add(f);
                    }	
				}
                localFiles = (FTPFile[])files.ToArray(typeof(FTPFile));
			}
			
			log.Debug("GetLocalFileListing()");
			return localFiles;
		}
		
		// Resolve remote path
		private String ResolveRemoteDirectory(String defaultConnectionDir, String remoteDir)
		{
			// An empty or "." argument uses the connection's directory. A relative name is
			// appended to it, so "sub" with "/home" gives "/home/sub/".
			if (remoteDir == null || remoteDir.Trim() == "" || remoteDir == ".")
			{
				remoteDir = defaultConnectionDir;
			}
			else if (!remoteDir.StartsWith("/")) // relative
			{
				remoteDir = EnsureTrailingSlash(defaultConnectionDir) + remoteDir;
			}
			
			// The result always ends in "/", which later code relies on when it appends relative
			// paths.
			remoteDir = EnsureTrailingSlash(remoteDir);
			return remoteDir;
		}
		
		/// <summary>
		/// Determine if a path is equal or child to a paths set
		/// </summary>
		/// <param name="paths">The paths to compare</param>
		/// <param name="path">The path to compare</param>
		/// <returns>The matching path of the set, or null</returns>
		private String FindParentPath(string path, IEnumerable paths)
		{
			String result = null;
			// A "/" is appended to both sides so that only whole path segments match. "a/b" is the
			// parent of "a/b/c.txt" ("a/b/c.txt/" starts with "a/b/"), but not of "a/bc" ("a/bc/"
			// does not start with "a/b/").
			path = path + "/";
			foreach(String item in paths) 
			{
				// The first matching entry wins, and null is returned when nothing matches,
				// including when the set is empty.
				if (path.StartsWith(item + "/"))
				{
					result = item;
					break;
				}
			}
			return result;
		}
		
		/// <summary>
		/// Remove any listed directories, for example . and ..
		/// </summary>
		/// <param name="recurseDirs">Whether we're recursing to include sub-dirs
		/// or not. If we are, we keep sub-dirs of any type (except . and ..)</param>
		/// <param name="files">The original set of files</param>
		/// <returns>The filtered set of files</returns>
		private FTPFile[] FilterDotDirectories(bool recurseDirs, FTPFile[] files)
		{
			ArrayList validfiles = new ArrayList();
			foreach (FTPFile f in files)
			{
				// Entries whose names end in "." or ".." are dropped, and directories are also
				// dropped unless subdirectories are included.
				if (!f.Name.EndsWith(".") && 
					!f.Name.EndsWith("..") &&
					(recurseDirs || !f.Dir))
				{
					validfiles.Add(f);
				}
				else
				{
					log.Debug("Filtered out dot dir {0}", f.Name);
				}
			}
			return (FTPFile[])validfiles.ToArray(typeof(FTPFile));
		}
		
		private int CompareDates(DateTime d1, DateTime d2, bool includeSeconds)
		{
			if (!includeSeconds)
			{
				// Without seconds, both times are truncated to the minute before comparing.
				// 10:15:59 and 10:15:01 compare equal (0), while 10:16:00 is newer than 10:15:59
				// (1).
				DateTime d1Mins = new DateTime(d1.Year, d1.Month, d1.Day, d1.Hour, d1.Minute, 0);
				DateTime d2Mins = new DateTime(d2.Year, d2.Month, d2.Day, d2.Hour, d2.Minute, 0);
				if (d1Mins < d2Mins)
				{
					return -1;
				}
				else if (d1Mins > d2Mins)
				{
					return 1;
				}
				else
				{
					return 0;
				}
			}
			else
			{
				return DateTime.Compare(d1, d2);
			}
		}
		
		/// <summary>
		/// Returns <paramref name="path"/> if it lies within <paramref name="localDirectory"/>,
		/// otherwise throws an IOException.
		/// </summary>
		private string CheckLocalPath(string localDirectory, string path)
		{
			// An empty or null argument is resolved as the current directory ".", so both sides
			// are always compared as full paths.
			string basePath = Path.GetFullPath(string.IsNullOrEmpty(localDirectory) ? "." : localDirectory);
			string fullPath = Path.GetFullPath(string.IsNullOrEmpty(path) ? "." : path);
			// The trailing backslash keeps a sibling folder from passing as a child. With base
			// "C:\data", the path "C:\data2\x" does not start with "C:\data\" and is rejected,
			// while "C:\data\x" is accepted.
			string prefix = basePath.EndsWith("\\") ? basePath : basePath + "\\";
			// The second test lets the base directory itself through, with or without a trailing
			// backslash, because it does not start with the prefix.
			if (!fullPath.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) &&
				!string.Equals(fullPath.TrimEnd('\\'), basePath.TrimEnd('\\'), StringComparison.OrdinalIgnoreCase))
			{
				throw new IOException("Path " + path + " is outside the local directory " + localDirectory);
			}
			return path;
		}
		
		private string EnsureTrailingSlash(string path)
		{
			if (!path.EndsWith("/"))
			{
				return path + "/";
			}
			return path;
		}
		
		/// <summary>
		/// The class that stores user data and performs the async operation
		/// </summary>
		private class SyncTask : FTPTask
		{
			/// <summary>The rules</summary>
			public FTPSyncRules Rules;
			/// <summary>The local dir for the start of the synchronisation</summary>
			public String LocalDirectory;
			/// <summary>The remote folder passed to Synchronize()</summary>
			public String RemoteDirectory;
			/// <summary>Transfer counting and async event generator object</summary>
			public TransferCounter Counter;
			/// <summary>Results listing (returned when operation complete)</summary>
			public FTPSyncResults Results;
			/// <summary>Cache passed to the remote file listing</summary>
			public Hashtable FileInfoCache = new Hashtable();

			/// <summary>Construct a task </summary>
			/// <param name="paramefer">User object passed on to the base task</param>
			/// <param name="conn">The connection to use for the task execution</param>
			/// <param name="userCallback">The async callback supplied by user code</param>
			/// <param name="userAsyncState">The overall async state requested by user code</param>
			/// <param name="methodId">Method id for this task (needed to detect start of 
			/// command-grouping) </param>
			/// <param name="arguments">The array of arguments supplied to the method call</param>
			public SyncTask(
				object paramefer, ExFTPConnection conn, AsyncCallback userCallback,
				object userAsyncState, MethodIdentifier methodId, params object[] arguments) :
				base(paramefer, conn.NextTaskID(), false, null, 
				userCallback, userAsyncState, methodId, arguments)
			{
				// Keeps the connection for the task's own use.
				this.conn = conn;
			}
			
            /// <summary>Called internally when an operation needs to return its results</summary>
            internal override object GetResult()
            {
                WE01c7HiGT();
                return Results;
            }

			internal override void OnCompleted(Object asyncState)
			{
			}
		}
		
		/// <summary>
		/// This internal class manages keeping track of transfers and invokes
		/// the user callback when they have all completed
		/// </summary>
		private class TransferCounter
		{
		    /// <summary>
		    /// activeCount starts at one, held until every transfer is queued, and falls as
		    /// transfers finish. totalCount only rises and counts every transfer started.
		    /// </summary>
		    private int activeCount = 1;    // count of currently transferring files
		    private int totalCount;     // count of total files in transfer
		    private Logger counterLog = Logger.GetLogger("TransferCounter");
		    private SyncTask syncTask;
		    private AsyncCallback callback;
		    protected Object countLock = new Object();
		    private Hashtable failures = new Hashtable();

		    /// <summary>Constructor</summary>
		    public TransferCounter(AsyncCallback userCallback, SyncTask syncTask)
		    {
		        this.callback = userCallback;
		        this.syncTask = syncTask;
		    }

            public void Increment()
            {
                lock (countLock)
                {
                    activeCount++;
                    totalCount++;
                    counterLog.Log(Level.ALL, "TransferCounter incremented to {0}", this.activeCount);
                }
            }
            
            /// <summary> Call this when a transfer completes to decrement the counter</summary>
            /// <remarks>If all transfers have completed, it will call the user handler</remarks>
            public void Decrement()
            {
                lock (countLock)
                {
                    activeCount--;				    
                    counterLog.Log(Level.ALL, "TransferCounter decremented to {0}", this.activeCount);
                    // The callback runs while countLock is held, so it fires once for each time
                    // the count drops to zero.
                    if (activeCount == 0)
                    {
                        if (this.callback != null) 
                        {
                            counterLog.Log(Level.ALL, "Invoking callback");
                            callback(this.syncTask);
                        }
                    }
                }
            }
            
            public void RecordFailure(string remotePath, Exception e)
            {
                // Failures are keyed by path, so a second failure for the same path replaces the
                // first.
                failures[remotePath] = e;
            }
            
            public int TotalCount
            {
                get { return totalCount; }
            }
            
            public Hashtable Failures
            {
                get { return failures; }
            }
        }
        
        private class FileTransferState
        {
            public SyncTask Task;
            public FTPFileSyncPair FilePair;
            public FTPSyncFileAction Action;

            public FileTransferState(SyncTask syncTask, FTPFileSyncPair pair, FTPSyncFileAction action)
            {
                this.Task = syncTask;
                this.FilePair = pair;
                this.Action = action;
            }
        }
	}

}
