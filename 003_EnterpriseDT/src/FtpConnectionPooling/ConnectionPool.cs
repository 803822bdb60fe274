using System;
using System.Collections;
using EnterpriseDT.Net.Ftp;
using System.Windows.Forms;
using EnterpriseDT.Util.Debug;
using FtpEventAggregation;

namespace FtpConnectionPooling
{
    /// <summary>
    /// Pool of FTPConnection objects for multiple concurrent file transfers.
    /// </summary>
    internal class ConnectionPool
    {
        /// <summary>
        /// The pool stays unused until this is set; the setter checks the main connection state
        /// first.
        /// </summary>
        private bool enabled;

        private bool autoRequeue = true;

        private bool fallBackToMainConnection = true;

        private bool useMainConnection;

        /// <summary>
        /// Automatic mode shares the main connection only when no form is active, as decided in
        /// ResetPool.
        /// </summary>
        private PoolMode poolMode = PoolMode.Automatic;

        private ExFTPConnection mainConnection;

        private FtpConnectionBase eventAggregator;

        /// <summary>
        /// A slave connection is in exactly one of busy, free or retired; the main connection is
        /// never added to these lists and is tracked by masterInUse instead.
        /// </summary>
        private ArrayList busyConnections = new ArrayList();

        private ArrayList freeConnections = new ArrayList();

        /// <summary>
        /// Retired connections still count towards TotalConnectionCount, so retiring a slot never
        /// frees room for a new clone.
        /// </summary>
        private ArrayList retiredConnections = new ArrayList();

        /// <summary>
        /// Number of slave connections that can be created.
        /// </summary>
        private int maxSlaveConnections = 2;

        /// <summary>
        /// True if the master connection is in use.
        /// </summary>
        private bool masterInUse;

        private Logger log = Logger.GetLogger("FTPConnectionPool");

        private object syncLock = new object();

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="conn">The main ftp connection.</param>
        internal ConnectionPool(ExFTPConnection conn)
        {
            mainConnection = conn;
            // Connections cloned later are registered with this aggregator, and retired or closed
            // ones are removed from it.
            eventAggregator = mainConnection.NewEventAggregator();
        }

        /// <summary>
        /// Resets the pool and decides whether the main connection is shared.
        /// </summary>
        public void ResetPool()
        {
            // decide whether reserve the main connection for current foreground thread in 
            // a GUI application.
            switch (poolMode)
            {
                case PoolMode.UseMainConnection:
                    useMainConnection = true;
                    break;
                case PoolMode.ReserveMainConnection:
                    useMainConnection = false;
                    break;
                default:
                    // With no active form there is no GUI thread to keep responsive, so the main
                    // connection can join the pool.
                    useMainConnection = (Form.ActiveForm == null);
                    break;
            }

            // clear the pools on connection
            freeConnections.Clear();
            busyConnections.Clear();
            retiredConnections.Clear();
        }

        /// <summary>
        /// If true this pool will be used.
        /// </summary>
        public bool Enabled
        {
            get
            {
                return enabled;
            }

            set
            {
                // Each pool setting checks the main connection first; FallBackToMainConnection is
                // the only one that skips this check.
                mainConnection.CheckConnection(false);
                enabled = value;
            }
        }

        /// <summary>
        /// Gets/Sets whether the main connection can be included in the pool.
        /// </summary>
        public PoolMode PoolMode
        {
            get
            {
                return poolMode;
            }

            set
            {
                mainConnection.CheckConnection(false);
                poolMode = value;
            }
        }

        /// <summary>
        /// Determines whether the main connection is shared by the pool.
        /// </summary>
        public bool IsMainConnectionAvailable()
        {
            return useMainConnection;
        }
        /// <summary>
        /// The maximum number of connections (including the main connection).
        /// </summary>
        public int MaxConnections
        {
            get
            {
                // Slave slots plus the main connection; the default of 2 slaves gives 3.
                return maxSlaveConnections + 1;
            }

            set
            {
                // A value of 1 leaves zero slave slots, so transfers can only use the main
                // connection.
                if (value < 1)
                {
                    throw new ArgumentOutOfRangeException(
                        "MaxConnections must be at least 1");
                }

                mainConnection.CheckConnection(false);

                maxSlaveConnections = value - 1;
            }
        }

        /// <summary>
        /// Gets/Sets whether tasks should be requeued on FTPTimeoutExceptions.
        /// </summary>
        public bool AutoRequeue
        {
            get
            {
                return autoRequeue;
            }

            set
            {
                mainConnection.CheckConnection(false);
                autoRequeue = value;
            }
        }

        /// <summary>
        /// Gets/Sets whether to fall back to the main connection if the pool
        /// is full.
        /// </summary>
        public bool FallBackToMainConnection
        {
            get
            {
                return fallBackToMainConnection;
            }

            set
            {
                fallBackToMainConnection = value;
            }
        }

        /// <summary>
        /// The number of managed connections, including the main connection if
        /// it is shared by the pool.
        /// </summary>
        internal int TotalConnectionCount()
        {
            lock (syncLock)
            {
                // The main connection counts here when shared, so with 2 slave slots and sharing
                // on, one clone already makes the count 2 and stops further cloning.
                return freeConnections.Count + busyConnections.Count + retiredConnections.Count 
                    + (IsMainConnectionAvailable() ? 1 : 0);
            }
        }

        /// <summary>
        /// The number of slave connections that are actually connected.
        /// </summary>
        internal int ConnectedSlaveCount()
        {
            lock (syncLock)
            {
                int count = 0;

                foreach (ExFTPConnection conn in freeConnections)
                {
                    if (conn.IsConnected)
                    {
                        ++count;
                    }
                }

                foreach (ExFTPConnection conn2 in busyConnections)
                {
                    if (conn2.IsConnected)
                    {
                        ++count;
                    }
                }

                return count;
            }
        }

        /// <summary>
        /// True if all slave connection slots have been retired.
        /// </summary>
        internal bool AllSlotsRetired()
        {
            // Equal rather than at-least, so this relies on retired connections never exceeding
            // the slave slot count.
            return (retiredConnections.Count == maxSlaveConnections);
        }

        /// <summary>
        /// True if there are any slave connections transferring.
        /// </summary>
        internal bool HasActiveTransfers()
        {
            // Locked so the lists cannot change while it runs.
            lock (syncLock)
            {
                foreach (ExFTPConnection conn in busyConnections)
                {
                    if (!IsMasterConnection(conn) && conn.IsTransferring)
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Gets the next free connection, or opens one if fewer than maxSlaveConnections exist, or returns unused master connection.
        /// </summary>
        internal ExFTPConnection AcquireConnection()
        {
            lock (syncLock)
            {
                ExFTPConnection c;

                // if we have free subordinate connections
                if (freeConnections.Count > 0)
                {
                    c = (ExFTPConnection)freeConnections[0];
                    freeConnections.RemoveAt(0);
                    busyConnections.Add(c);

                    log.Log(Level.ALL, "Got slave connection {0} - {1}",
                        c.swnCgmIwH9(), TotalConnectionCount());
                } 
                else if (TotalConnectionCount() < maxSlaveConnections)
                {
                    // create a new connection
                    c = (ExFTPConnection)mainConnection.Clone();

                    // Registers the clone so its events reach listeners of the main connection.
                    eventAggregator.Attach(c);

                    // A clone must not start its own pool or marshal events to the GUI thread,
                    // since it runs on a worker.
                    c.ConcurrentTransferSettings.Enabled = false;
                    c.UseGuiThreadIfAvailable = false;

                    // need to set the owner and key, as its unlikely the
                    // main component will be there.
                    c.LicenseOwner = mainConnection.LicenseOwner;
                    c.LicenseKey = mainConnection.LicenseKey;
                    busyConnections.Add(c);

                    log.Log(Level.ALL, "Created slave {0} - {1}", c.swnCgmIwH9(),
                        TotalConnectionCount());
                } 
                // return the master if its available and we are sharing it
                else if (!masterInUse && useMainConnection)
                {
                    masterInUse = true;
                    c = mainConnection;

                    log.Log(Level.ALL, "Got master (pool) connection {0} - {1}", c.swnCgmIwH9(),
                        TotalConnectionCount());
                }
                // otherwise fall back onto the master
                else if (!masterInUse && AllSlotsRetired() && FallBackToMainConnection)
                {
                    masterInUse = true;
                    c = mainConnection;

                    log.Log(Level.ALL, "Fell back to master {0} - {1}", c.swnCgmIwH9(),
                        TotalConnectionCount());
                }
                else
                {
                    // Null means the caller must wait or requeue; no connection was handed out.
                    c = null;

                    log.Log(Level.ALL, "No pool connections available {0}",
                        TotalConnectionCount());
                }

                return c;
            }
        }

        private bool IsMasterConnection(ExFTPConnection conn)
        {
            // Identity comparison, so any overloaded equality on the connection type cannot
            // confuse a clone with the main connection.
            return (object)conn == (object)mainConnection;
        }

        /// <summary>
        /// Gets the main connection.
        /// </summary>
        /// <returns>Null if unavailable.</returns>
        internal ExFTPConnection AcquireMasterConnection()
        {
            lock (syncLock)
            {
                // if the connection is busy return null
                if (masterInUse)
                {
                    log.Log(Level.ALL, "Master connection busy");

                    return null;
                }
                else
                {
                    masterInUse = true;

                    log.Log(Level.ALL, "Got master connection {0}", mainConnection.swnCgmIwH9());

                    return mainConnection;
                }
            }
        }

        /// <summary>
        /// Cancels the task with the specified ID.
        /// </summary>
        /// <param name="taskID"></param>
        /// <returns>The cancelled task, or null if not found.</returns>
        internal FTPTask CancelTask(int taskID)
        {
            lock (syncLock)
            {
                // first check master
                FTPTask ftpTask = CancelIfCurrentTask(mainConnection, taskID);

                if (ftpTask != null)
                {
                    log.Debug("Cancelled task {0} on master",
                        taskID);

                    return ftpTask;
                }

                foreach (ExFTPConnection conn2 in busyConnections)
                {
                    ftpTask = CancelIfCurrentTask(conn2, taskID);

                    if (ftpTask != null)
                    {
                        log.Debug("Cancelled task {0} on slave {1}",
                            taskID, conn2.swnCgmIwH9());

                        return ftpTask;
                    }
                }

                // not found
                log.Debug("Could not cancel task {0}",
                    taskID);
                return null;
            }
        }

        /// <summary>
        /// Cancels the current task on the specified connection
        /// </summary>
        /// <remarks>Null if the TaskID doesnt match</remarks>
        private FTPTask CancelIfCurrentTask(ExFTPConnection conn, int taskID)
        {
            FTPTask ftpTask = conn.CurrentTask;

            if (ftpTask != null && ftpTask.TaskID == taskID)
            {
                // The task is returned after the cancel request; whether the transfer has already
                // stopped is not checked here.
                conn.CancelTransfer();

                return ftpTask;
            }

            return null;
        }

        /// <summary>
        /// Frees the specified connection for use.
        /// </summary>
        internal void ReleaseConnection(ExFTPConnection conn)
        {
            lock (syncLock)
            {
                if (IsMasterConnection(conn))
                {
                    masterInUse = false;

                    log.Log(Level.ALL, "Freed master connection {0} - {1}", conn.swnCgmIwH9(), TotalConnectionCount());
                }
                else
                {
                    // Releasing a connection that was not busy still adds it to the free list, so
                    // callers must release each slave only once.
                    busyConnections.Remove(conn);
                    freeConnections.Add(conn);
                }
            }
        }

        /// <summary>
        /// Kills a slave connection that for some reason cannot continue
        /// transferring.
        /// </summary>
        internal void RetireConnection(ExFTPConnection conn)
        {
            lock (syncLock)
            {
                // The main connection has no slot to retire; it is only released.
                if (IsMasterConnection(conn))
                {
                    throw new FTPException(
                        "Cannot retire master connection");
                }
                else
                {
                    busyConnections.Remove(conn);
                    retiredConnections.Add(conn);

                    // Retired connections stop forwarding events but are not closed here.
                    eventAggregator.Detach(conn);

                    log.Log(Level.ALL, "Killed slave connection {0} - {1}", conn.swnCgmIwH9(), TotalConnectionCount());
                }
            }
        }

        /// <summary>
        /// Cancels all transfers on the slave connections, rather than the main onw, since
        /// the assumption is that the slaves are doing all the transfers.
        /// </summary>
        internal void CancelAllSlaveTransfers()
        {
            // Iterates a copy without the lock because cancelling may lead other threads to
            // release or retire connections and alter the list.
            foreach (ExFTPConnection conn in (ArrayList)busyConnections.Clone())
            {
                if (!IsMasterConnection(conn))
                {
                    conn.CancelTransfer();
                }
            }
        }

        /// <summary>
        /// Closes all slave connections.
        /// </summary>
        internal void Close(bool abruptClose, Exception ex)
        {
            lock (syncLock)
            {
                log.Log(Level.ALL, "Closing all slave connections");

                // Copies both lists so closing can proceed while the originals are left untouched
                // until cleared below.
                ArrayList arrayList = new ArrayList();
                arrayList.AddRange(freeConnections);
                arrayList.AddRange(busyConnections);

                foreach (ExFTPConnection conn in arrayList)
                {
                    // A failure on one connection is logged so the rest still get closed.
                    try
                    {
                        conn.Close(abruptClose, ex);

                        eventAggregator.Detach(conn);
                    } catch (Exception ex2)
                    {
                        log.Error(ex2);
                    }
                }

                // Retired connections are kept so AllSlotsRetired and the totals still reflect
                // them until ResetPool.
                freeConnections.Clear();
                busyConnections.Clear();
            }
        }
    }
}
