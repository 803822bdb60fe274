/*
 * Runs FTP tasks on thread-pool threads, each using either the master connection or a pooled one,
 * and queues a task when no suitable connection can be acquired. StartTask picks and acquires a
 * connection. With none available it appends the task to taskQueue; otherwise it hands the task to
 * RunTask. RunTask keeps its connection busy by pulling further eligible tasks through
 * GetNextTask, and releases the connection only when none fit. Each finished task passes through
 * CompleteTask, and failures also pass through ReportError, so the main connection raises the
 * error, callback and completed notifications. taskQueue is the shared state, guarded by locking
 * on the list itself, and the main connection is also held with Monitor while a task runs on it.
 */
namespace FtpTaskProcessing
{
    using System;
    using System.Collections;
    using System.Threading;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Util.Debug;
    using FtpConnectionPooling;
    using FtpSessionSettings;
    using FtpTaskTracking;

    internal class FtpTaskProcessor
    {
        /// <summary>
        /// Raises every queued, running, cancelled, error and completed event and invokes
        /// callbacks; RunTask also detects it by reference when the pool hands it out as a run
        /// connection.
        /// </summary>
        private EnterpriseDT.Net.Ftp.ExFTPConnection mainConnection;
        private ConnectionPool connectionPool;
        private Logger log = Logger.GetLogger("FTPTaskProcessor");
        private AutoResetEvent taskEvent = new AutoResetEvent(false);
        /// <summary>
        /// Pending FTPTask objects in dispatch order; GetNextTask scans from index 0, and every
        /// read or write locks this list.
        /// </summary>
        private ArrayList taskQueue = new ArrayList();

        internal FtpTaskProcessor(ExFTPConnection connection, ConnectionPool pool)
        {
            this.mainConnection = connection;
            this.connectionPool = pool;
        }

        /// <summary>
        /// Returns the task itself as the IAsyncResult; requeued is false so the queued event fires
        /// for this first submission.
        /// </summary>
        internal IAsyncResult BeginTask(FTPTask task) => 
            this.StartTask(task, false);

        internal void PurgeQueue(Exception error)
        {
            this.log.Debug("Purging task queue");
            // Copies and clears under the lock, then reports and completes outside it, so
            // callbacks run without holding the queue.
            ArrayList list = new ArrayList();
            lock (this.taskQueue)
            {
                list.AddRange(this.taskQueue);
                this.taskQueue.Clear();
            }
            foreach (FTPTask task in list)
            {
                Exception ex;
                // A null error gives each task its own "Task aborted" FTPException; otherwise all
                // tasks share the passed exception.
                if (error == null)
                {
                    ex = new FTPException("Task aborted: " + task);
                }
                else
                {
                    ex = error;
                }
                this.ReportError(task, ex);
                this.CompleteTask(task, this.mainConnection);
            }
        }

        internal void PrioritizeTask(FTPTask task)
        {
            lock (this.taskQueue)
            {
                // Only tasks still waiting are moved; a task already taken by a connection is not
                // in the list and is left alone.
                if (this.taskQueue.IndexOf(task) >= 0)
                {
                    this.log.Debug("Prioritizing task {0}", new object[] { task });
                    this.taskQueue.Remove(task);
                    this.taskQueue.Insert(0, task);
                }
            }
        }

        /// <summary>
        /// A queued match is removed, flagged with FTPTaskCancelledException and completed while
        /// the queue lock is held, and the method returns true.
        /// </summary>
        internal bool CancelTask(int taskId)
        {
            lock (this.taskQueue)
            {
                FTPTask task = null;
                foreach (FTPTask task2 in this.taskQueue)
                {
                    if (task2.TaskID == taskId)
                    {
                        task = task2;
                        break;
                    }
                }
                if (task != null)
                {
                    this.log.Debug("Cancelling task {0}", new object[] { task });
                    this.taskQueue.Remove(task);
                    this.mainConnection.OnTaskCancelled(new FTPTaskEventArgs(task));
                    task.SetError(new FTPTaskCancelledException("Task cancelled."));
                    this.CompleteTask(task, this.mainConnection);
                    return true;
                }
            }
            // Negative ids stop here without asking the pool; other ids are passed to
            // connectionPool.CancelTask, and this method then raises only the cancelled event.
            if (taskId < 0)
            {
                return false;
            }
            FTPTask task3 = this.connectionPool.CancelTask(taskId);
            if (task3 != null)
            {
                this.mainConnection.OnTaskCancelled(new FTPTaskEventArgs(task3));
                return true;
            }
            return false;
        }

        private IAsyncResult StartTask(FTPTask task, bool requeued)
        {
            ExFTPConnection connection;
            this.log.Debug("BeginTask: {0}", new object[] { task });
            lock (this.taskQueue)
            {
                // Tasks that opt out of the pool, and every task when the pool is disabled, can
                // only get the master connection.
                if (!task.UsePool || !this.connectionPool.Enabled)
                {
                    connection = this.connectionPool.AcquireMasterConnection();
                }
                else
                {
                    connection = this.connectionPool.AcquireConnection();
                }
                // RunTask passes requeued as true when retrying after a connection failure, so the
                // queued event is not raised a second time.
                if (!requeued)
                {
                    this.mainConnection.OnTaskQueued(new FTPTaskEventArgs(task));
                }
                if (connection == null)
                {
                    this.log.Debug("Queuing task: {0}", new object[] { task });
                    this.taskQueue.Add(task);
                }
            }
            if (connection != null)
            {
                this.log.Debug("Invoking task on connection {0}: {1}", new object[] { connection.GetConnectionName(), task });
                // TaskConnection pairs the task with its acquired connection as the single state
                // object RunTask receives.
                ThreadPool.QueueUserWorkItem(new WaitCallback(this.RunTask), new TaskConnection(task, connection));
            }
            // Returned even when only queued; it completes later through CompleteTask.
            return task;
        }

        private void RunTask(object state)
        {
            try
            {
                TaskConnection l = (TaskConnection) state;
                ExFTPConnection connection = l.GetConnection();
                // The logger tag is per thread and is cleared in the outer finally, whatever path
                // RunTask takes.
                Logger.SetTag(connection.LogTag);
                FTPTask task = l.GetTask();
                this.log.Log(Level.ALL, "Entered RunTask on connection {0}", new object[] { connection.GetConnectionName() });
                bool isMainConnection = connection == this.mainConnection;
                ConnectionSettingsSnapshot pv = null;
                try
                {
                    do
                    {
                        this.log.Log(Level.ALL, "Preparing task on connection {0}: {1}", new object[] { connection.GetConnectionName(), task });
                        connection.CurrentTask = task;
                        // Pooled connections are reconnected here if they dropped; the main
                        // connection is never connected by this method.
                        if (!(isMainConnection || connection.IsConnected))
                        {
                            connection.Connect();
                        }
                        this.RaiseTaskRunning(new FTPTaskEventArgs(task));
                        try
                        {
                            try
                            {
                                if (isMainConnection)
                                {
                                    Monitor.Enter(this.mainConnection);
                                    // The task's own settings are applied below, so a pooled task
                                    // run on the main connection snapshots the main settings first
                                    // and restores them in the finally.
                                    if (task.UsePool)
                                    {
                                        pv = new ConnectionSettingsSnapshot(this.mainConnection);
                                    }
                                }
                                // Connect tasks run without applying the task's settings snapshot.
                                if (task.MethodIdentifier != MethodIdentifier.Connect)
                                {
                                    task.GetSettingsSnapshot().ApplyTo(connection);
                                }
                                this.log.Debug("Running task on connection {0}: {1}", new object[] { connection.GetConnectionName(), task });
                                task.SetReturnValue(task.Method.Invoke(connection, task.Arguments));
                                this.log.Log(Level.ALL, "Task completed on connection {0}: {1}", new object[] { connection.GetConnectionName(), task });
                            }
                            catch (Exception exception)
                            {
                                this.log.Log(Level.ALL, "Task failed on connection {0}: {1}", new object[] { connection.GetConnectionName(), task });
                                // A failure inside the invoked method is recorded on the task and
                                // does not end the loop; only failures outside this block reach
                                // the outer catch.
                                this.ReportError(task, exception);
                            }
                        }
                        finally
                        {
                            // Restores settings and exits the monitor before CompleteTask, so the
                            // callback runs after the main connection is unlocked.
                            if (isMainConnection)
                            {
                                if (pv != null)
                                {
                                    pv.ApplyTo(this.mainConnection);
                                }
                                Monitor.Exit(this.mainConnection);
                            }
                            this.CompleteTask(task, connection);
                        }
                        task = this.GetNextTask(isMainConnection);
                    }
                    while (task != null);
                    // Released only once GetNextTask finds nothing this connection may run.
                    this.connectionPool.ReleaseConnection(connection);
                }
                catch (Exception exception2)
                {
                    this.log.Error(exception2);
                    try
                    {
                        // A failing pooled connection is retired, while the main connection is
                        // only released.
                        if (!isMainConnection)
                        {
                            this.connectionPool.RetireConnection(connection);
                        }
                        else
                        {
                            this.connectionPool.ReleaseConnection(connection);
                        }
                        // Requeues when AutoRequeue is set and at least one slave is still
                        // connected, or when fallback is set and none are. For example,
                        // AutoRequeue with 2 connected slaves sends the task back through
                        // StartTask with requeued true.
                        if ((this.connectionPool.AutoRequeue && (this.connectionPool.ConnectedSlaveCount() > 0)) || (this.connectionPool.FallBackToMainConnection && (this.connectionPool.ConnectedSlaveCount() == 0)))
                        {
                            this.StartTask(task, true);
                        }
                        else
                        {
                            this.ReportError(task, exception2);
                            this.CompleteTask(task, connection);
                        }
                        // If the main connection is down, or every slot is retired without
                        // fallback, all waiting tasks fail with this same exception.
                        if (!this.mainConnection.IsConnected || (this.connectionPool.AllSlotsRetired() && !this.connectionPool.FallBackToMainConnection))
                        {
                            this.PurgeQueue(exception2);
                        }
                    }
                    catch (Exception exception3)
                    {
                        this.log.Error(exception3);
                    }
                }
                this.log.Log(Level.ALL, "Exiting RunTask on connection {0}", new object[] { connection.GetConnectionName() });
            }
            finally
            {
                Logger.ClearTag();
            }
        }

        /// <summary>
        /// Returns and removes the first queued task this connection may run, or null. Removing
        /// during the foreach is harmless because the method returns at once.
        /// </summary>
        private FTPTask GetNextTask(bool isMainConnection)
        {
            this.log.Debug("Next task: {0}, {1}, {2}, {3}", new object[] { isMainConnection, this.connectionPool.IsMainConnectionAvailable(), this.connectionPool.FallBackToMainConnection, this.connectionPool.AllSlotsRetired() });
            lock (this.taskQueue)
            {
                this.log.Debug("Task queue size = {0}", new object[] { this.taskQueue.Count });
                foreach (FTPTask current in this.taskQueue)
                {
                    this.log.Debug("Checking task: {0} (UsePool={1})", new object[] { current, current.UsePool });
                    // Eligible when the pool is disabled; or when main and UsePool differ (main
                    // takes non-pool tasks, pooled connections take pool tasks); or when main
                    // takes a pool task while IsMainConnectionAvailable; or when main takes any
                    // task once all slots are retired and fallback is on. For example, a pooled
                    // connection facing a non-pool task gets false from every clause, so that task
                    // waits for the main connection.
                    if ((!this.connectionPool.Enabled || ((isMainConnection ^ current.UsePool) || ((isMainConnection && current.UsePool) && this.connectionPool.IsMainConnectionAvailable()))) || ((isMainConnection && this.connectionPool.AllSlotsRetired()) && this.connectionPool.FallBackToMainConnection))
                    {
                        this.log.Debug("Next task = {0}", new object[] { current });
                        this.taskQueue.Remove(current);
                        return current;
                    }
                }
                this.log.Debug("No next task found");
                return null;
            }
        }

        internal void CompleteTask(FTPTask task, ExFTPConnection connection)
        {
            // Marks the task complete against the connection that ran it before any notification
            // is raised.
            task.SetCompleted(connection);
            if (task.GetCallback() != null)
            {
                try
                {
                    this.mainConnection.InvokeDelegate(true, true, task.GetCallback(), new object[] { task });
                    this.log.Log(Level.ALL, "Callback complete: {0}", new object[] { task });
                }
                catch (Exception exception)
                {
                    // Callback exceptions are only logged, so the completed event still fires and
                    // CurrentTask is still cleared.
                    this.log.Error("Exception thrown while invoking callback", exception);
                }
            }
            this.mainConnection.OnTaskCompleted(new FTPTaskEventArgs(task));
            connection.CurrentTask = null;
        }

        private void RaiseTaskRunning(FTPTaskEventArgs e)
        {
            this.mainConnection.OnTaskRunning(e);
        }

        private void OnTaskSignalled(object sender, FTPTaskEventArgs e)
        {
            lock (this.taskEvent)
            {
                // Sets taskEvent while holding a lock on the event object.
                this.taskEvent.Set();
            }
        }

        internal void ReportError(FTPTask task, Exception error)
        {
            // Unwraps to the innermost exception; a wrapper around an FTPException stores and
            // reports the FTPException itself.
            while (error.InnerException != null)
            {
                error = error.InnerException;
            }
            task.SetError(error);
            // The error event carries the task's method name and arguments along with the
            // unwrapped exception.
            this.mainConnection.OnError(new FTPErrorEventArgs(error, task.Method.Name, task.Arguments));
        }

        private delegate void TaskCallback(FTPTask task, ExFTPConnection slaveConnection);
    }
}
