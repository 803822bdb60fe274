using System;
using System.Collections;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace App.FtpPooling
{
	/// <summary>
	/// Manages a pool of FTP connections.
	/// </summary>
	internal class ConnectionPool
	{
        /// <summary>
        /// The pool is off until Enabled is set.
        /// </summary>
        internal const bool DefaultEnabled = false;

        /// <summary>
        /// The default mode.
        /// </summary>
        internal const PoolMode DefaultPoolMode = PoolMode.Automatic;
			
        /// <summary>
        /// Counts slave connections only; the main connection is not included.
        /// </summary>
        internal const int DefaultMaxSlaves = 2;

		/// <summary>
		/// True if a concurrent transfer should be automatically
		/// re-queued if the connection drops.
		/// </summary>
		internal const bool DefaultAutoRequeue = true;

        /// <summary>
        /// Flag to indicate whether or not the pool should
        /// fall back to using the main connection if there's
        /// no spare capacity. If this is false, then the
        /// transfer will wait for a slave to free up, so take
        /// care that there's some way of cancelling the 
        /// transfer...
        /// </summary>
        internal const bool DefaultFallBackToMain = true;

		private Logger log;
		/// <summary>The free connections in the pool</summary>
        private ArrayList freeConnections;

		/// <summary>The busy connections in the pool</summary>
        private ArrayList busyConnections;

		/// <summary>The dead connections in the pool</summary>
        private ArrayList retiredConnections;

        /// <summary>
        /// The setters below call master.CheckConnection(false) before changing these fields.
        /// </summary>
        private bool enabled;
        private bool autoRequeue;
        private PoolMode poolMode;
        /// <summary>
        /// Set only by Reset from the pool mode; Acquire hands out the master on this flag alone,
        /// without the fallback conditions.
        /// </summary>
        private bool useMaster;
        private bool fallBackToMain;
        private int maxSlaves;
        private object poolLock;
        private ExFTPConnection master;
        private FtpEventAggregation.EventAggregator events;
        /// <summary>
        /// Guarded by poolLock; it is the only thing stopping Acquire, AcquireMaster and Release
        /// from handing the master to two callers at once.
        /// </summary>
        private bool masterBusy;    			

		internal ConnectionPool(ExFTPConnection masterConnection)
		{
            log = Logger.GetLogger("FTPConnectionPool");
            freeConnections = new ArrayList();
            busyConnections = new ArrayList();
            retiredConnections = new ArrayList();
            // These start values match the Default constants above and need to be kept in step
            // with them.
            autoRequeue = true;
            poolMode = PoolMode.Automatic;
            fallBackToMain = true;
            maxSlaves = 2;
            poolLock = new Object();
            master = masterConnection;
            events = master.NewEventAggregator();
		}

		/// <summary>
		/// Decides whether the master connection may be used by the pool
		/// and clears all lists of connections.
		/// </summary>
		public void Reset()
		{
			switch (poolMode)
			{
                case PoolMode.UseMainConnection:
        			useMaster = true;
		        	break;
                case PoolMode.ReserveMainConnection:
        			useMaster = false;
        			break;
		        default:
        			// In automatic mode the master joins the pool only when no form is active.
        			useMaster = Form.ActiveForm == null;
		        	break;
			}

			// Any slave still in these lists is dropped without being closed; call CloseAll first
			// if they may be open.
			freeConnections.Clear();
			busyConnections.Clear();
			retiredConnections.Clear();
		}

        /// <summary>
        /// Enables or disables the pool.
        /// </summary>
		public bool Enabled
		{
			get
			{
				return enabled;
			}
			set
			{
                master.CheckConnection(false);
				enabled = value;
			}
		}

        /// <summary>
        /// Gets or sets the pool mode.
        /// </summary>
		public PoolMode PoolMode
		{
			get
			{
				return poolMode;
			}
			set
			{
                master.CheckConnection(false);
				poolMode = value;
			}
		}

        public bool IsMasterAvailable()
        {
        	return useMaster;
        }        

		/// <summary>
		/// Gets/sets the maximum number of connections in the pool.
		/// The main connection is included in the count, so the maximum 
		/// number of slave connections is one less than this amount.
		/// </summary>
		public int MaxConnections
		{
			get
			{
				// MaxConnections counts the master, so 3 connections gives 2 slaves and 1 gives
				// none.
				return maxSlaves + 1;
			}
			set
			{
				if (value < 1)
				{
					throw new ArgumentOutOfRangeException(
                        "MaxConnections must be at least 1");
				}
                master.CheckConnection(false);
				maxSlaves = value - 1;
			}
		}

        /// <summary>
        /// Gets/sets a flag to indicate whether a concurrent transfer
        /// should be automatically re-queued if the connection drops.
        /// </summary>
        public bool AutoRequeue
        {
            get
            {
                return autoRequeue;
            }
            set
            {
                master.CheckConnection(false);
                autoRequeue = value;
            }
        }

        /// <summary>
        /// Indicates whether the pool should
        /// fall back to using the main connection for a transfer if there's
        /// no spare capacity. If this is false, then the
        /// transfer will wait for a slave to free up, so take
        /// care that there's some way of cancelling the 
        /// transfer...        
        /// </summary>
        public bool FallBackToMainConnection
        {
            get { return fallBackToMain; }
            set { fallBackToMain = value; }
        }
			
		/// <summary>
		/// Retired connections are counted too, so a dead slave still takes a slot and stops
		/// Acquire from cloning a new one.
		/// </summary>
		internal int TotalConnectionCount()
		{
			lock(poolLock)
			{
				return freeConnections.Count + busyConnections.Count +
					retiredConnections.Count + (IsMasterAvailable() ? 1 : 0);
			}
		}

		/// <summary>
		/// Gets the number of connected slave connections in the pool.
		/// </summary>
		internal int ConnectedCount()
		{
			lock(poolLock)
			{
				int count = 0;

				foreach (ExFTPConnection conn in freeConnections)
				{
					if (conn.IsConnected)
						count++;
				}

				foreach (ExFTPConnection conn in busyConnections)
				{
					if (conn.IsConnected)
						count++;
				}

				return count;
			}
		}

		/// <summary>
		/// Returns true if all slave connections have been retired.
		/// </summary>
		internal bool IsRetiredFull()
		{
			// Read without the lock.
			return retiredConnections.Count == maxSlaves;
		}
			
		/// <summary>
		/// Returns true if there's one or more transfers in
		/// progress.
		/// </summary>
		internal bool HasTransferringSlave()
		{
			// Walks busyConnections under poolLock.
			lock(poolLock)
			{
				foreach (ExFTPConnection conn in busyConnections)
				{
	                if (!IsMaster(conn) && conn.IsTransferring)
						return true;
				}
				return false;
			}
		}
			
		/// <summary>
		/// Gets the next free connection from the pool, for the
		/// purposes of a transfer.
		/// </summary>
		internal ExFTPConnection Acquire()
		{
			lock(poolLock)
			{
			    ExFTPConnection retVal;
				// Order of preference: reuse a free slave, clone a new one, use the master if the
				// pool may, then fall back to the master only once every slave slot is retired.
				if(freeConnections.Count > 0)
				{
					retVal = (ExFTPConnection) freeConnections[0];
					freeConnections.RemoveAt(0);
					busyConnections.Add(retVal);
					log.Log(Level.ALL, 
						"Got slave connection {0} - {1}",
                        retVal.HnP3UY6epf(), TotalConnectionCount());
		        }
				else if(TotalConnectionCount() < maxSlaves)
				{
					retVal = (ExFTPConnection) master.Clone();
					events.Attach(retVal);
					// The clone must not start a pool of its own, and it must not run its events
					// on the GUI thread.
					retVal.ConcurrentTransferSettings.Enabled = false;
					retVal.UseGuiThreadIfAvailable = false;
					retVal.LicenseOwner = master.LicenseOwner;
					retVal.LicenseKey = master.LicenseKey;
					busyConnections.Add(retVal);
					log.Log(Level.ALL, 
						"Created slave {0} - {1}", 
                        retVal.HnP3UY6epf(), TotalConnectionCount());
				}
				else if(!masterBusy && useMaster)
				{
                    masterBusy = true;
                    retVal = master;
					log.Log(Level.ALL, 
						"Got master (pool) connection {0} - {1}",
                        retVal.HnP3UY6epf(), TotalConnectionCount());
				}
				else if(!masterBusy && IsRetiredFull() && FallBackToMainConnection)
				{
                    masterBusy = true;
                    retVal = master;
					log.Log(Level.ALL, 
						"Fell back to master {0} - {1}", 
                        retVal.HnP3UY6epf(), TotalConnectionCount());
				}
                else
                {
                    // A null return means the caller has to wait or retry; nothing here blocks.
                    retVal = null;
    				log.Log(Level.ALL, 
                        "No pool connections available {0}",TotalConnectionCount());
                }
				return retVal;
			}
		}
			
		private bool IsMaster(ExFTPConnection conn)
		{
			return Object.ReferenceEquals(conn, master);
		}
			
		/// <summary>
		/// Gets the master connection in sequential use.
		/// Doesn't worry about changing state.
		/// </summary>
		internal ExFTPConnection AcquireMaster()
		{
			lock(poolLock)
			{
				if (masterBusy)
				{
					log.Log(Level.ALL, "Master connection busy");
					return null;
				}
				else
				{			 
					masterBusy = true;	
					log.Log(Level.ALL, 
						"Got master connection {0}", 
                        master.HnP3UY6epf());
					return master;
				}	
			}
		}
			
		/// <summary>
		/// Aborts an active transfer from a connection in the pool.
		/// </summary>
		internal FTPTask CancelTask(int taskID)
		{
			lock(poolLock)
			{		
				// The master is checked first because it is never in busyConnections when
				// AcquireMaster handed it out.
				FTPTask task = CancelIfCurrent(master, taskID);
				if(task != null)
				{
					log.Debug(
						"Cancelled task {0} on master", taskID);
					return task;
				}
				foreach(ExFTPConnection conn in busyConnections)
				{
					task = CancelIfCurrent(conn, taskID);
					if(task != null)
					{
						log.Debug(
							"Cancelled task {0} on slave {1}",
                            taskID, conn.HnP3UY6epf());
						return task;
					}
				}
				log.Debug(
					"Could not cancel task {0}", taskID);
				return null;
			}
		}
		
		private FTPTask CancelIfCurrent(ExFTPConnection conn, int taskID)
		{
			FTPTask currentTask = conn.CurrentTask;
			if(currentTask != null && currentTask.TaskID == taskID)
			{
				conn.CancelTransfer();
				return currentTask;
			}
			return null;
		}
			
		/// <summary>
		/// Frees a connection in the pool. Doesn't check that the connection is
		/// in the pool (since it probably isn't).
		/// </summary>
		internal void Release(ExFTPConnection conn)
		{
			lock(poolLock)
			{
				// The master is never in the lists, so releasing it only clears the busy flag.
				if(IsMaster(conn))
				{
					masterBusy = false;
					log.Log(Level.ALL, 
						"Freed master connection {0} - {1}",
                        conn.HnP3UY6epf(), TotalConnectionCount());
				}
				else
				{
					// Remove does nothing if conn is not busy, so a connection that was never
					// acquired still lands in freeConnections.
					busyConnections.Remove(conn);
					freeConnections.Add(conn);
				}
			}
		}
			
		/// <summary>
		/// Retires a slave connection from the pool.
		/// </summary>
		internal void Retire(ExFTPConnection conn)
		{
			lock(poolLock)
			{
				if(IsMaster(conn))
					throw new FTPException(
						"Cannot retire master connection");
					
				// A retired connection stays counted in TotalConnectionCount and is never reused.
				busyConnections.Remove(conn);
				retiredConnections.Add(conn);
				events.Detach(conn);
				log.Log(Level.ALL, 
					"Killed slave connection {0} - {1}", 
                    conn.HnP3UY6epf(),
					TotalConnectionCount());
			}
		}

		/// <summary>
		/// Cancels the transfers of all busy slave connections.
		/// </summary>
		internal void CancelSlaveTransfers()
		{
			// The loop runs over a copy, so cancelling can change busyConnections without breaking
			// the enumeration. The lock is not taken here.
			foreach(ExFTPConnection conn in (ArrayList) busyConnections.Clone())
			{
                if (!IsMaster(conn))
				{
					conn.CancelTransfer();
				}
			}
		}
			
		/// <summary>
		/// Closes all slave connections in the pool.
		/// </summary>
		internal void CloseAll(bool abort, Exception cause)
		{
			lock(poolLock)
			{
				log.Log(Level.ALL, 
					"Closing all slave connections");

                // Loop through and close all connections
                ArrayList connections = new ArrayList();
				connections.AddRange(freeConnections);
				connections.AddRange(busyConnections);

				// Errors are logged per connection, so one failing close does not stop the others.
				// Retired connections are not closed here.
				foreach(ExFTPConnection conn in connections)
				{
					try
					{
						conn.Close(abort, cause);
						events.Detach(conn);
					}
					catch(Exception ex)
					{
						log.Error(ex);
					}
				}

				freeConnections.Clear();
				busyConnections.Clear();
            }
        }
	}
}
