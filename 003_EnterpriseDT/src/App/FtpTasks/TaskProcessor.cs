using System;
using System.Threading;
using System.Collections;
using System.Reflection;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

using App.TaskWorkItems;
using F61TyWtN9u2f1PNlGLw;
using BMxLFStK3Epq7hlmwFL;

namespace App.FtpTasks
{
	/// <summary>
	/// Routes queued tasks to the main connection or to pooled connections, keeping one shared
	/// queue that both kinds of worker drain.
	/// </summary>
	internal class TaskProcessor
	{

		/// <summary>
		/// Log stream
		/// </summary>
		private Logger				log	= Logger.GetLogger("FTPTaskProcessor");

		/// <summary>
		/// Reference to connection that owns this processor
		/// </summary>
		private ExFTPConnection		conn;

		/// <summary>
		/// Task pool
		/// </summary>
		private ConnectionPool		pool;

		/// <summary>
		/// Queue of pending tasks
		/// </summary>
		private ArrayList			taskQueue = new ArrayList();

		/// <summary>
		/// Signaled for queue changes
		/// </summary>
		private AutoResetEvent		queueChanged = new AutoResetEvent(false);

		/// <summary>
		/// Create new task processor
		/// </summary>
		internal TaskProcessor(ExFTPConnection conn, ConnectionPool pool)
		{
			this.conn = conn;
			this.pool = pool;
		}

		/// <summary>
		/// Add the task to the task queue - if a connection is available
		/// the task is started straight away.
		/// </summary>
		/// <param name="task"></param>
		internal IAsyncResult QueueTask(FTPTask task)
		{
			// The queued event is raised here, so a retry must go through StartTask with retrying
			// set to avoid raising it twice.
			return StartTask(task, false);
		}

		/// <summary>
		/// Clear any pending tasks - raise an exception for any tasks about to
		/// to be aborted
		/// </summary>
		/// <param name="e">exception to raise. If null a generic FTPException will be created for any
		/// task that is being aborted</param>
		internal void PurgeTaskQueue(Exception e)
		{
			log.Debug("Purging task queue");

			// The queue is copied and cleared under the lock, and the callbacks run outside it, so
			// a callback that queues or cancels cannot deadlock on taskQueue.
			ArrayList taskList = new ArrayList();
			lock(taskQueue)
			{
				taskList.AddRange(taskQueue);
				taskQueue.Clear();
			}				

			// abort the tasks
			foreach(FTPTask task in taskList)
			{
				// assign new exception
				Exception abortException = e != null ? e 
					: new FTPException("Task aborted: " + task);

				HandleTaskError(task, abortException);

				// perform callbacks
				CompleteTask(task, conn);
			}		

		}

		/// <summary>
		/// Prioritize the specified task
		/// </summary>
		/// <param name="task">task to prioitize</param>
		internal void PrioritizeTask(FTPTask task)
		{
			lock(taskQueue)
			{
				// if task is in queue, remove it and change it to the
				// front of the queue
				if(taskQueue.IndexOf(task) >= 0)
				{
					log.Debug("Prioritizing task {0}", task);
					taskQueue.Remove(task);
					// Tasks not in the queue are ignored, so a task that is already running cannot
					// be prioritised.
					taskQueue.Insert(0, task);
				}
			}
		}

		/// <summary>
		/// Cancel the specified task
		/// </summary>
		/// <param name="taskID">task to cancel</param>
		internal bool CancelTask(int taskID)
		{
			lock(taskQueue)
			{
				// if task is in queue, remove it
				FTPTask task = null;
				// The first match wins; a duplicate TaskID later in the queue stays queued.
				foreach(FTPTask current in taskQueue)
				{
					if(current.TaskID == taskID)
					{
						task = current;
						break;
					}
				}
				if(task != null)
				{
					log.Debug("Cancelling task {0}", task);
					taskQueue.Remove(task);
					// The cancelled event is raised before the error is set and the callbacks run,
					// so listeners see the cancel ahead of completion.
					conn.OnTaskCancelled(new FTPTaskEventArgs(task));
					task.SetError(new FTPTaskCancelledException("Task cancelled."));
					CompleteTask(task, conn);
					return true;
				}	
			}

			// nothing found, but task may be not start yet
			if (taskID<0)
			{
				// it was Connect task, so don't go to pool
				return false;
			}

			// look for any running tasks
			FTPTask runningTask = pool.CancelTask(taskID);			
			if (runningTask != null)
			{
				conn.OnTaskCancelled(new FTPTaskEventArgs(runningTask));
				return true;
			}

			// nothing found to cancel
			return false;
		}

		private IAsyncResult StartTask(FTPTask task, bool retrying)
		{
			log.Debug("BeginTask: {0}", task);

			ExFTPConnection target;

			lock(taskQueue)
			{
				// Tasks that opt out of the pool, or any task while the pool is disabled, may only
				// run on the main connection.
				if(!task.UsePool || !pool.Enabled)
				{
					target = pool.RequestMainConnection();
				}
				else
				{
					target = pool.RequestConnection();
				}

				// the queued event is raised for every new task, whether or not
				// a connection is available to run it straight away
				if(!retrying)
				{
					conn.OnTaskQueued(new FTPTaskEventArgs(task));
				}

				// A null target means no connection is free; the task waits in the queue until a
				// worker picks it up through GetNextTask.
				if(target == null)
				{
					log.Debug("Queuing task: {0}", task);
					taskQueue.Add(task);		
				}
			}

			if(target != null)
			{
				log.Debug("Invoking task on connection {0}: {1}", target.Description, task);
				// The main connection is also run on a pool thread, so QueueTask always returns at
				// once without waiting for the task.
				ThreadPool.QueueUserWorkItem(new WaitCallback(RunTask), new TaskWorkItem(task, target));
			}
			// The task itself serves as the IAsyncResult handed back to the caller.
			return task;
		}

		private void RunTask(object arg)
		{
	
			try
			{
				TaskWorkItem tup = (TaskWorkItem)arg;
				ExFTPConnection target = tup.Connection;

				// if the task had the client name set up-register the task 
				// tag so all logging performed while performing the task has 
				// the client name included in the tag
				Logger.SetTag(target.LogTag);

				FTPTask task = tup.Task;

				log.Log(Level.ALL, "Entered RunTask on connection {0}", target.Description);

				// Reference equality identifies the owning connection as opposed to a pooled one.
				bool clientTask = object.ReferenceEquals(target, conn);
				PooledConnectionLease poolTaskNotification = null;

				try
				{
					// Each worker keeps its connection and goes on taking tasks until GetNextTask
					// finds nothing more it is allowed to run.
					do
					{							
						log.Log(Level.ALL, "Preparing task on connection {0}: {1}", target.Description, task);

						target.CurrentTask = task;

						// Pooled connections are connected on demand; the main one is never
						// connected here.
						if (!clientTask && !target.IsConnected)
						{
							// if we are not using main connection here - we
							// must initiate connection first. 
							// For main client connection it is responsibility of the user
							// to initiate connection.
							target.Connect();
						}

						OnTaskRunning(new FTPTaskEventArgs(task));

						try
						{
							if(clientTask)
							{
								// this is a main client task - we need to make all data-task connections
								// wait until all client tasks are completed
								Monitor.Enter(conn);

								if (task.UsePool)
								{
									// if transfer over the data-task connection starts, pool must be locked
									//  - we'll unlock it after transfer completes
									// note - it is strict requirement, because many different connections
									// can read list of opened connections, and pool empty status can be changed
									// by closing connections while transfer is not completed yet on 
									// the client connection <- clientTask
									poolTaskNotification = new PooledConnectionLease(conn);
								}
							}

							// unless it is a connect task, prepare the connection - logon
							if (task.MethodIdentifier != MethodIdentifier.Connect)
							{
								task.Target.PrepareConnection(target);
							}

							log.Debug("Running task on connection {0}: {1}", target.Description, task);
							// Exceptions raised by the task come back wrapped in
							// TargetInvocationException; HandleTaskError unwraps them.
							task.ReturnValue = task.Method.Invoke(target, task.Arguments);
							log.Log(Level.ALL, "Task completed on connection {0}: {1}", target.Description, task);
						}
						catch(Exception cause)
						{
							log.Log(Level.ALL, "Task failed on connection {0}: {1}", target.Description, task);
							HandleTaskError(task, cause);
						}
						finally
						{
							if(clientTask)
							{
								if (poolTaskNotification != null)
								{
									// The lease is released before Monitor.Exit so that it ends
									// while the lock on conn is still held.
									poolTaskNotification.SetComplete(conn);
								}
								Monitor.Exit(conn);
							}

							// perform any callback
							CompleteTask(task, target);
						}

						// find next task
						task = GetNextTask(clientTask);
					}				
					while(task != null);

					// queue now empty - return connection to pool
					pool.ReleaseConnection(target);
				}
				catch(Exception e)
				{
					log.Error(e);	
					try
					{
						// A failed pooled connection is closed and not released; the main
						// connection stays open for its owner.
						if(!clientTask)
						{
							// release connection so other threads benefit from it
							pool.CloseConnection(target);
						}

						if((pool.AutoRequeue && pool.SlaveCount > 0)
							|| (pool.FallBackToMainConnection && pool.SlaveCount == 0))
						{
							// rerun the task
							StartTask(task, true);
						}
						else
						{
							HandleTaskError(task, e);
							CompleteTask(task, target);
						}

						// if disaster, reset task queue
						if(!conn.IsConnected || (pool.FatalFirstSlaveFailure && !pool.FallBackToMainConnection))
						{
							PurgeTaskQueue(e);
						}
					}
					catch(Exception e2)
					{
						// exception in the catch block
						log.Error(e2);
					}					
				}

				log.Log(Level.ALL, "Exiting RunTask on connection {0}", target.Description);
			}
			finally
			{
				// clear the client name from the tag for this thread
				Logger.ClearTag();
			}
		}

		private FTPTask GetNextTask(bool mainConnection)
		{
			log.Debug("Next task: {0}, {1}, {2}, {3}", mainConnection, 
				pool.HasConnections, pool.FallBackToMainConnection, pool.FatalFirstSlaveFailure);

			lock(taskQueue)
			{
				log.Debug("Task queue size = {0}", taskQueue.Count);

				foreach(FTPTask task in taskQueue)
				{
					log.Debug("Checking task: {0} (UsePool={1})", task, task.UsePool);

					// A task is taken if the pool is off, if the worker kind matches the task's
					// UsePool, or if the main connection may take pooled tasks because pooled
					// connections exist or because the first pooled one failed fatally and
					// fallback is on.
					if(!pool.Enabled || (mainConnection ^ task.UsePool)
					   || ((mainConnection && task.UsePool && pool.HasConnections)
					       || (mainConnection && pool.FatalFirstSlaveFailure && pool.FallBackToMainConnection)))
					{
						// OK, run this next - remove it from the queue
						log.Debug("Next task = {0}", task);
						// Removing and returning at once keeps the foreach enumerator from being
						// used after the list changes.
						taskQueue.Remove(task);
						return task;
					}
				}

				log.Debug("No next task found");
			}
			return null;
		}

		/// <summary>
		/// The conn parameter is the connection that ran the task, while this.conn is the owner
		/// that raises events and callbacks.
		/// </summary>
		internal void CompleteTask(FTPTask task, ExFTPConnection conn)
		{
			// release any waiting threads
			task.SetTaskProcessed(conn);
			if(task.Callback != null)
			{
				try
				{
					this.conn.InvokeDelegate(true, true, task.Callback, new object[]{task});
					log.Log(Level.ALL, "Callback complete: {0}", task);
				}
				catch(Exception e)
				{
					// A throwing callback is logged and swallowed, so completion events are still
					// raised.
					log.Error("Exception thrown while invoking callback", e);
				}
			}

			// raise events
			this.conn.OnTaskCompleted(new FTPTaskEventArgs(task));

			// reset task associated with the connection
			conn.CurrentTask = null;
		}

		private void OnTaskRunning(FTPTaskEventArgs e) 
		{
			conn.OnTaskRunning(e);
		}

		private void OnConnectionAvailable(object sender, FTPTaskEventArgs e) 
		{
			// notify the queue to fire a new task
			lock(queueChanged)
			{
				queueChanged.Set();
			}
		}

		/// <summary>
		/// Set task error and raise an error event
		/// </summary>
		internal void HandleTaskError(FTPTask task, Exception e)
		{
			// if target invocation exception - get the inner exception
			while(e is TargetInvocationException)
			{
				e = e.InnerException;
			}

			task.SetError(e);

			// raise an error event - this will unblock any blocking
			// calls to the connection pool
			conn.OnError(new FTPErrorEventArgs(e, task.Method.Name, task.Arguments));
		}

		#region Delegates

		private delegate void SlaveTaskHandler(FTPTask task, ExFTPConnection slaveConnection);

		#endregion
	}
}
