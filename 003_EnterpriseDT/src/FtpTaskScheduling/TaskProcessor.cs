using System;
using System.Collections;

using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp;

namespace FtpTaskScheduling
{
	/// <summary>
	/// Dispatches FTP tasks either straight to a free connection on a thread-pool thread or into a
	/// shared queue. A thread that finishes a task keeps draining suitable tasks from the queue
	/// before it gives its connection back, so the queue is only served by threads that are already
	/// running.
	/// </summary>
	class TaskProcessor
	{
		ExFTPConnection exFtp = null;
		Logger logger = Logger.GetLogger("FTPTaskProcessor");
		TaskConnectionPool pool = null;
		System.Threading.AutoResetEvent event1 = new System.Threading.AutoResetEvent(false);
		/// <summary>
		/// Guarded by locking the list itself; every read or change of the queue happens inside
		/// lock (taskQueue).
		/// </summary>
		ArrayList taskQueue = new ArrayList();
		
		/// <summary> 
		/// Constructs a TaskProcessor that will use the given connections.
		/// </summary>
		/// <param name="connection">
		/// The primary connection.
		/// </param>
		/// <param name="connectionPool">
		/// The connection pool.
		/// </param>
		internal TaskProcessor(ExFTPConnection connection, TaskConnectionPool connectionPool)
		{
			this.exFtp = connection;
			this.pool = connectionPool;
		}
		
		/// <summary> 
		/// Queues the given task for execution.
		/// 
		/// </summary>
		/// <param name="task">
		/// </param>
		/// <returns>
		/// Returns an FTPTask object that can be used as a wait handle.
		/// </returns>
		internal System.IAsyncResult BeginTask(FTPTask task)
		{
			return QueueTask(task, false);
		}
		
		/// <summary> 
		/// Cleans up the given exception and stores it on the
		/// given task.
		/// </summary>
		/// <param name="task">
		/// </param>
		/// <param name="e">
		/// </param>
		internal void FailTask(FTPTask task, System.Exception e)
		{
			// Walks to the innermost exception, so a failure wrapped by the reflective
			// Method.Invoke is stored and reported as the exception the FTP method actually threw.
			for (; e.InnerException != null; e = e.InnerException) ;
			task.SetException(e);
			exFtp.OnError(new FTPErrorEventArgs(e, task.Method.Name, task.Arguments));
		}
		
		/// <summary> 
		/// Empties the task queue and fails each removed task with the given exception.
		/// 
		/// </summary>
		/// <param name="exception">
		/// the exception to be stored, or null for a fabricated one
		/// </param>
		internal void PurgeQueue(System.Exception exception)
		{
			logger.Debug("Purging task queue");
			// Tasks are copied out and the queue cleared under the lock, but failed and completed
			// outside it. Callbacks and events therefore never run while the queue lock is held,
			// and tasks queued meanwhile are not purged.
			ArrayList purgedTasks = new ArrayList();
			lock (taskQueue)  // Synchronize against QueueTask
			{
				purgedTasks.AddRange(taskQueue);
				taskQueue.Clear();
			}
			foreach (FTPTask purgedTask in purgedTasks)
			{
				// A null exception gives each task its own fabricated FTPException naming that
				// task; a non-null one is shared by every purged task.
				System.Exception toThrow = (exception != null) ? exception : new FTPException("Task aborted: " + purgedTask);
				FailTask(purgedTask, toThrow);
				CompleteTask(purgedTask, exFtp);
			}
		}
		
		/// <summary> 
		/// Moves the given task to the front of the queue.
		/// 
		/// </summary>
		/// <param name="task">
		/// </param>
		internal void PrioritizeTask(FTPTask task)
		{
			lock (taskQueue)  // Synchronize against QueueTask
			{
				// Only a task still waiting in the queue can be moved; one already running or
				// finished is ignored.
				if (taskQueue.IndexOf(task) >= 0)
				{
					logger.Debug("Prioritizing task {0}", task);
					taskQueue.Remove(task);
					taskQueue.Insert(0, task);
				}
			}
		}
		
		/// <summary> 
		/// Cancels the task with the specified ID.
		/// </summary>
		/// <param name="taskID">
		/// the ID of the task to cancel
		/// </param>
		/// <returns>
		/// Returns <see langword="true"/> if the task was found
		/// (i.e. was queued or executing), or <see langword="false"/>
		/// if no task with that ID was found.
		/// </returns>
		internal bool CancelTask(int taskID)
		{
			lock (taskQueue)  // Synchronize against QueueTask
			{
				FTPTask task = null;
				foreach (FTPTask candidate in taskQueue)
				{
					if (candidate.TaskID == taskID)
					{
						task = candidate;
						break;
					}
				}
				if (task != null)
				{
					logger.Debug("Cancelling task {0}", task);
					taskQueue.Remove(task);
					exFtp.OnTaskCancelled(new FTPTaskEventArgs(task));
					task.SetException(new FTPTaskCancelledException("Task cancelled."));
					CompleteTask(task, exFtp);
					return true;
				}
			}
			// Tasks on pooled connections are only looked up for non-negative IDs. A negative ID
			// that was not queued returns false at once.
			if (taskID < 0)
			{
				return false;
			}
			// An executing pooled task is not stopped here. Only the cancelled event fires, and
			// the task runs on to its own completion.
			FTPTask slaveTask = pool.GetExecutingTask(taskID);
			if (slaveTask != null)
			{
				exFtp.OnTaskCancelled(new FTPTaskEventArgs(slaveTask));
				return true;
			}
			return false;
		}
		
		/// <summary> 
		/// Enters the FTP task queue.
		/// </summary>
		/// <param name="task">
		/// the task to submit
		/// </param>
		/// <param name="wasRequeued">
		/// true if this task has been requeued, otherwise false
		/// </param>
		/// <returns>
		/// Returns an FTPTask object that can be used as a wait handle.
		/// </returns>
		private System.IAsyncResult QueueTask(FTPTask task, bool wasRequeued)
		{
			logger.Debug("BeginTask: {0}", task);
			ExFTPConnection connection;
			
			lock (taskQueue) // synchronize against QueueTask and PurgeQueue
			{
				// The connection is acquired inside the queue lock. A thread finishing its work
				// cannot then see an empty queue, release its connection and leave this task
				// queued with no thread to run it.
				if (task.UsePool && pool.Enabled)
				{
					// Acquire a connection from the pool
					connection = pool.AcquireConnection();
				}
				else
				{
					// Otherwise use the primary connection
					connection = pool.AcquirePrimaryConnection();
				}
				
				// Fire the queued task event
				if (!wasRequeued)
				{
					exFtp.OnTaskQueued(new FTPTaskEventArgs(task));
				}
				// Queue the task if there are no connections available
				if (connection == null)
				{
					logger.Debug("Queuing task: {0}", task);
					taskQueue.Add(task);
				}
			}
			
			// Run the task on a threadpool thread if there is a connection available
			if (connection != null)
			{
				logger.Debug("Invoking task on connection {0}: {1}", connection.GetConnectionTag(), task);
				System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(RunTask), new TaskInvocation(task, connection));
			}
			return task;
		}
		
		/// <summary> 
		/// The delegate that will process a queued FTP task.
		/// </summary>
		/// <param name="task">
		/// the task to execute
		/// </param>
		/// <param name="slaveConnection">
		/// the execution context
		/// </param>
		private delegate void SlaveTaskCallback(FTPTask task, ExFTPConnection slaveConnection);
		
		/// <summary> 
		/// Processes as many FTP tasks as possible.
		/// </summary>
		/// <param name="stateInfo">
		/// the task and its connection
		/// </param>
		private void RunTask(System.Object stateInfo)
		{
			try
			{
				// Bind the thread to this connection instance for logging
				TaskInvocation invocation = (TaskInvocation) stateInfo;
				ExFTPConnection connection = invocation.GetConnection();
				Logger.SetTag(connection.LogTag);
				FTPTask task = invocation.GetTask();
				
				logger.Log(Level.ALL, "Entered RunTask on connection {0}", connection.GetConnectionTag());
				// The primary connection is told apart by reference identity, not by a flag on the
				// task.
				bool isMasterConnection = System.Object.ReferenceEquals(connection, exFtp);
				
				ConnectionLease connMgr = null;
				
				// Once inside, keep executing until the queue is empty
				try
				{
					do
					{
						logger.Log(Level.ALL, "Preparing task on connection {0}: {1}", connection.GetConnectionTag(), task);
						// Mark the connection as busy with this task
						connection.CurrentTask = task;
						// Open a connection if this is a pool thread and we're not already connected
						if (!isMasterConnection && !connection.IsConnected)
						{
							connection.Connect();
						}
						// Fire the running task event
						FireTaskRunning(new FTPTaskEventArgs(task));
						try
						{
							try
							{
								// Lock the primary connection
								// to prevent disconnection from
								// the main thread while the task is executing
								if (isMasterConnection)
								{
									// Holding the monitor on the primary connection blocks other
									// code that locks it, such as a disconnect from the main
									// thread, until the finally block below exits it. Enter and
									// Exit are paired under the same isMasterConnection test.
									System.Threading.Monitor.Enter(exFtp);
									if (task.UsePool)
									{
										connMgr = new ConnectionLease(exFtp);
									}
								}
								// Unless this is a connect task, check the connection
								if (task.MethodIdentifier != MethodIdentifier.Connect)
								{
									// A Connect task runs on a connection that is not open yet, so
									// the connection check is skipped for it.
									task.GetContext().AssertConnection(connection);
								}
								logger.Debug("Running task on connection {0}: {1}", connection.GetConnectionTag(), task);
								// Invoke the task method on the connection
								
								task.ReturnValue = task.Method.Invoke(connection, task.Arguments);
								logger.Log(Level.ALL, "Task completed on connection {0}: {1}", connection.GetConnectionTag(), task);
							}
							// Catch any exception thrown by the task
							catch (System.Exception ex)
							{
								logger.Log(Level.ALL, "Task failed on connection {0}: {1}", connection.GetConnectionTag(), task);
								// Store the exception for the caller
								FailTask(task, ex);
							}
						}
						finally
						{
							if (isMasterConnection)
							{
								if (connMgr != null)
								{
									connMgr.Release(exFtp);
									connMgr = null;
								}
								// Release the lock so that other methods may run
								System.Threading.Monitor.Exit(exFtp);
							}
							// This handles all the postprocessing procedures
							CompleteTask(task, connection);
						}
						// Fetch a task from the queue
						
						task = GetNextTask(isMasterConnection);
					}
					while (task != null);
					// There's nothing left in the queue so we finish
					pool.ReleaseConnection(connection);
				}
				catch (System.Exception ex)
				{
					// Catch-all for unforseen errors
					logger.Error(ex);
					// Reached only for errors outside a task's own invocation, such as a failed
					// Connect on a pooled connection. The current task is then retried or failed
					// here, so it is never left without a result.
					try
					{
						// Release a dead slave connection
						if (!isMasterConnection)
						{
							pool.ReleaseAndRemoveConnection(connection);
						}
						// Queue the task once more if requeuing is allowed and the pool
						// has connections, or if it falls back to the main connection
						// when the pool is empty
						if ((pool.AutoRequeue && pool.GetPoolSize() > 0) || (pool.FallBackToMainConnection && pool.GetPoolSize() == 0))
						{
							QueueTask(task, true);
						}
						else
						{
							// Otherwise, store the exception for the caller
							FailTask(task, ex);
							CompleteTask(task, connection);
						}
						// Purge the task queue if the main connection is closed or is the only one
						if ((!exFtp.IsConnected) || (pool.IsSingleConnection() && !pool.FallBackToMainConnection))
						{
							PurgeQueue(ex);
						}
					}
					catch (System.Exception trash)
					{
						logger.Error(trash);
					}
				}
				logger.Log(Level.ALL, "Exiting RunTask on connection {0}", connection.GetConnectionTag());
			}
			finally
			{
				// Unbind this thread from the listener
				Logger.ClearTag();
			}
		}
		
		/// <summary> 
		/// Pops the next task to execute from the queue.
		/// 
		/// </summary>
		/// <param name="isMasterConnection">
		/// true if this is the main connection, otherwise false
		/// </param>
		/// <returns>
		/// Returns the next task to execute, or null if the connection is not
		/// allowed to execute anything.
		/// </returns>
		private FTPTask GetNextTask(bool isMasterConnection)
		{
			logger.Debug("Next task: {0}, {1}, {2}, {3}", isMasterConnection, pool.NoConnectionsAvailable(), pool.FallBackToMainConnection, pool.IsSingleConnection());
			
			lock (taskQueue) // Synchronize access to queue
			{
				logger.Debug("Task queue size = {0}", taskQueue.Count);
				// Iterate over tasks in the waiting list
				foreach (FTPTask task in taskQueue)
				{
					logger.Debug("Checking task: {0} (UsePool={1})", task, task.UsePool);
					// This connection is suitable to execute the task if
					// (A) pooling is not enabled or,
					// (B) the connection is the main one and the task doesn't use
					//     the pool, or it is a pool connection and the task uses it, or
					// (C) the connection is the main one, the task uses the pool
					//     and no pool connection is available, or
					// (D) the connection is the main one, it is the single connection
					//     and tasks fall back to it.
					if ((!pool.Enabled) || ((isMasterConnection ^ task.UsePool) || (isMasterConnection && task.UsePool && pool.NoConnectionsAvailable()) || (isMasterConnection && pool.IsSingleConnection() && pool.FallBackToMainConnection)))
					{
						logger.Debug("Next task = {0}", task);
						taskQueue.Remove(task);
						return task;
					}
				}
				logger.Debug("No next task found");
				return null;
			}
		}
		
		/// <summary> 
		/// Performs the clean-up required after the execution of a task.
		/// 
		/// </summary>
		/// <param name="task">
		/// </param>
		internal void CompleteTask(FTPTask task, ExFTPConnection connection)
		{
			// Release the wait handle
			task.SetReady(connection);
			// Call async completion callback if given
			if (task.GetCallback() != null)
			{
				try
				{
					// The callback runs through the connection's own invoker, and any exception it
					// throws is logged and swallowed so completion goes on.
					exFtp.InvokeDelegate(true, true, task.GetCallback(), new System.Object[]{task});
					logger.Log(Level.ALL, "Callback complete: {0}", task);
				}
				catch (System.Exception e)
				{
					logger.Error("Exception thrown while invoking callback", e);
				}
			}
			// Notify task completed
			exFtp.OnTaskCompleted(new FTPTaskEventArgs(task));
			// Mark the connection as free
			connection.CurrentTask = null;
		}
		
		/// <summary> 
		/// Fires the task running event on the primary connection.
		/// 
		/// </summary>
		/// <param name="fire">
		/// the FTPTaskEventArgs object to notify
		/// </param>
		private void FireTaskRunning(FTPTaskEventArgs fire)
		{
			exFtp.OnTaskRunning(fire);
		}
		
		/// <summary> 
		/// Handler for task running events.
		/// 
		/// </summary>
		/// <param name="sender">
		/// the object invoking the event (ignored)
		/// </param>
		/// <param name="e">
		/// the FTPTaskEventArgs (ignored)
		/// </param>
		private void FtpTaskEvent_TaskRunning(System.Object sender, FTPTaskEventArgs e)
		{
			// Signals anything waiting on event1 that a task has started; the sender and arguments
			// are ignored.
			lock (event1)
			{
				event1.Set();
			}
		}
	}
}
