using System;
using System.Collections;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using FtpEventHubs;

namespace FtpConnectionPooling
{
	/// <summary>
	/// Summary description for ExFTPConnectionPool.
	/// </summary>
	internal class ConnectionPool
	{
		/// <summary>
		/// Default for falling back to the master connection
		/// </summary>
		internal const bool AllowMasterFallback = false;

		/// <summary>
		/// Default pool mode
		/// </summary>
		internal const PoolMode DefaultPoolMode = PoolMode.Automatic;

		/// <summary>
		/// Default number of extra connections
		/// </summary>
		internal const int DefaultMaxConnections = 2;

		/// <summary>
		/// Default for using the GUI thread
		/// </summary>
		internal const bool UseGuiThreadByDefault = true;

		/// <summary>
		/// Default for automatically requeueing failed tasks
		/// </summary>
		internal const bool EnableAutoRequeueByDefault = true;

		private Logger log = Logger.GetLogger("FTPConnectionPool");

		/// <summary>
		/// Stores idle connections
		/// </summary>
		private ArrayList idleConnections = new ArrayList();

		/// <summary>
		/// Stores active connections
		/// </summary>
		private ArrayList activeConnections = new ArrayList();

		/// <summary>
		/// Stores currently disconnecting connections
		/// </summary>
		private ArrayList retiredConnections = new ArrayList();

		/// <summary>
		/// True if we are allowed to use secondary connections
		/// </summary>
		private bool enabled = false;

		/// <summary>
		/// True if we should automatically put failed tasks back in the queue
		/// </summary>
		private bool autoRequeue = true;

		/// <summary>
		/// EnableMode for pool connections.
		/// </summary>
		private PoolMode poolMode = PoolMode.Automatic;

		/// <summary>
		/// True if poolMode says we should use UI connection for pool.
		/// </summary>
		private bool useMaster = false;

		/// <summary>
		/// Should failed pool tasks be backported to the master connection?
		/// </summary>
		private bool fallBackToMain = true;

		/// <summary>
		/// Maximum number of extra connections we can make.
		/// </summary>
		private int maxExtraConnections = 2;

		/// <summary>
		/// For synchronizing pool
		/// </summary>
		private Object poolLock = new Object();

		/// <summary>
		/// The FTPConnection who owns us
		/// </summary>
		private ExFTPConnection master;

		private TransferEventHub eventHub;

		/// <summary>
		/// True if the transfer connection is currently in use.
		/// </summary>
		private bool masterBusy = false;


		/// <summary>
		/// Sets the associated FTPConnection
		/// </summary>
		/// <param name="connection"></param>
		internal ConnectionPool(ExFTPConnection connection)
		{
			// The pool keeps this reference for its whole life, and IsMaster tells the main
			// connection apart from clones only by this reference.
			master = connection;
			// Each clone made in GetNextConnection is registered with this hub, and is passed to
			// it again when retired or closed.
			eventHub = master.NewEventAggregator();
		}

		/// <summary>
		/// Called automatically at start of a transfer to prepare
		/// us for the next task.
		/// </summary>
		public void Reset()
		{
			// Decides for this transfer whether the main connection may also serve as a pool slot.
			switch (PoolMode)
			{
				case PoolMode.UseMainConnection:
					useMaster = true;
					break;
				case PoolMode.ReserveMainConnection:
					useMaster = false;
					break;
				default:
				{
					// automatic - use UI thread if available
					useMaster = (System.Windows.Forms.Form.ActiveForm == null);
					break;
				}
			}

			// move things along
			idleConnections.Clear();
			activeConnections.Clear();
			retiredConnections.Clear();
		}

		// PROPERTIES


		/// <summary>
		/// True if the secondary connection pool is enabled
		/// </summary>
		public bool Enabled
		{
			get { return enabled; }
			set {
				// The master's check runs before the value is stored, so if it throws, the setting
				// keeps its old value.
				master.CheckConnection(false);
				enabled = value;
			}
		}

		/// <summary>
		/// How we "enable" existing control thread - as main connection,
		/// reserved, or automatically.
		/// </summary>
		public PoolMode PoolMode
		{
			get { return poolMode; }
			set {
				master.CheckConnection(false);
				poolMode = value;
			}
		}

		/// <summary>
		/// True when we consider the existing control thread to be el-enabled. 
		/// </summary>
		public bool IsMasterUsable()
		{
			return useMaster;
		}

		/// <summary>
		/// Maximum total connections, including the original "main connection"
		/// </summary>
		public int MaxConnections
		{
			// The stored count leaves out the main connection. With 2 extras this returns 3.
			get { return maxExtraConnections + 1; }
			set
			{
				// A value of 1 means no extra connections, because the main one is always counted.
				if (value < 1)
				{
					throw new ArgumentOutOfRangeException("MaxConnections must be at least 1");
				}
				master.CheckConnection(false);
				maxExtraConnections = value-1;
			}
		}

		/// <summary>
		/// If true, failed tasks will be put back in the queue for a secondary connection.
		/// </summary>
		public bool AutoRequeue
		{
			get { return autoRequeue; }
			set
			{
				master.CheckConnection(false);
				autoRequeue = value;
			}
		}

		/// <summary>
		/// True if failed tasks can be sent back to the master connection.
		/// </summary>
		public bool FallBackToMainConnection
		{
			get { return fallBackToMain; }
			set { fallBackToMain = value; }
		}

		/// <summary>
		/// Current total number of connections, including the main one.
		/// </summary>
		/// <returns>Total number of connections</returns>
		internal int TotalConnectionCount() 
		{
			lock (poolLock) 
			{
				// Retired connections still count until Reset clears them, so failed spares keep
				// using up slots. The main connection counts only while IsMasterUsable is true.
				return idleConnections.Count + activeConnections.Count + retiredConnections.Count + 
					(IsMasterUsable() ? 1 : 0);
			}

		}

		/// <summary>
		/// Total number of currently connected connections
		/// </summary>
		internal int ConnectedCount() 
		{
			lock (poolLock) 
			{
				int i = 0;
				foreach (ExFTPConnection c in idleConnections) 
				{
					if (c.IsConnected) i++;
				}
				foreach (ExFTPConnection c in activeConnections) 
				{
					if (c.IsConnected) i++;
				}
				return i;
			}
		}

		/// <summary>
		/// True if no spare connections left
		/// </summary>
		internal bool IsRetiredFull() 
		{
			// True once as many spares have failed as may exist. GetNextConnection then allows
			// falling back to the main connection.
			return retiredConnections.Count == maxExtraConnections;
		}

		/// <summary>
		/// True if we are currently using any spare connections
		/// </summary>
		internal bool IsAnySlaveTransferring()
		{
			lock (poolLock) 
			{
				foreach (ExFTPConnection c in activeConnections) 
				{
					if (IsMaster(c) == false && c.IsTransferring)
						return true;
				}
				return false;
			}
		}

		/// <summary>
		/// Get the next connection to use.
		/// </summary>
		/// <returns>The spare connection</returns>
		internal ExFTPConnection GetNextConnection() 
		{
			lock(poolLock) 
			{
				ExFTPConnection c = null;

				// Order of choice: reuse an idle spare, then clone a new one, then the main
				// connection if pooled, then the main connection as a fallback. Example: with 2
				// extras, the main connection usable and one spare active, the count is 2, not
				// below 2, so no new clone is made.
				if (idleConnections.Count > 0) 
				{
					c = (ExFTPConnection) idleConnections[0];
					idleConnections.RemoveAt(0);
					activeConnections.Add(c);
					log.Log(Level.ALL, 
						"Got slave connection {0} - {1}", c.dTqxsh892Y(), TotalConnectionCount());
				}
				else if (TotalConnectionCount() < maxExtraConnections) 
				{
					// Create a new slave
					c = (ExFTPConnection) master.Clone();
					// A clone must not start its own pool or use the GUI thread. It gets the
					// master's licence values so it can run by itself.
					eventHub.Attach(c);
					c.ConcurrentTransferSettings.Enabled = false;
					c.UseGuiThreadIfAvailable = false;
					c.LicenseOwner = master.LicenseOwner;
					c.LicenseKey   = master.LicenseKey;
					activeConnections.Add(c);
					log.Log(Level.ALL, 
						"Created slave {0} - {1}", c.dTqxsh892Y(), TotalConnectionCount());
				}
				else if (masterBusy == false && useMaster) 
				{
					// Try primary connection
					masterBusy = true;
					c = master;
					log.Log(Level.ALL, 
						"Got master (pool) connection {0} - {1}", c.dTqxsh892Y(), TotalConnectionCount());
				}
				else if (masterBusy == false && IsRetiredFull() == true 
					&& FallBackToMainConnection) 
				{
					// Fall back to primary if possible but no secondary connections left
					masterBusy = true;
					c = master;
					log.Log(Level.ALL, 
						"Fell back to master {0} - {1}", c.dTqxsh892Y(), TotalConnectionCount());
				}
				else 
				{
					// A null result means every slot is taken. The caller must wait for a release.
					c = null ; // no more
					log.Log(Level.ALL, 
						"No pool connections available {0}", TotalConnectionCount());
				}

				return c;
			}

		}

		/// <summary>
		/// True if the connection is the master connection (reference equality)
		/// </summary>
		/// <param name="connection"></param>
		/// <returns></returns>
		private bool IsMaster(ExFTPConnection connection) 
		{
			// Clones are separate objects, so equality by reference is what keeps them apart from
			// the main connection.
			return Object.ReferenceEquals(connection, master);
		}

		/// <summary>
		/// Get the connection which currently owns the transfer channel.
		/// And mark it as in-use.
		/// </summary>
		/// <returns>The connection</returns>
		internal ExFTPConnection GetMasterConnection() 
		{
			lock (poolLock) 
			{
				// Returns null, not the master, while a pool task or an earlier caller holds it.
				// Release it with ReleaseConnection.
				if (masterBusy) 
				{
					log.Log(Level.ALL, "Master connection busy");
					return null;
				}
		
				masterBusy = true;
				log.Log(Level.ALL, "Got master connection {0}", 
					master.dTqxsh892Y());
				return master;
			}
		}

		/// <summary>
		/// Cancel a transfer task by task ID
		/// </summary>
		/// <param name="taskId"></param>
		internal FTPTask CancelTask(int taskId)
		{
			lock(poolLock) 
			{
				// The main connection is checked first. The first connection whose current task
				// has this ID gets cancelled.
				FTPTask t = CancelTaskOn(master, taskId);
				if (t != null) 
				{
					log.Debug(
						"Cancelled task {0} on master", taskId);
					return t;
				}

				foreach (ExFTPConnection c in activeConnections) 
				{
					t = CancelTaskOn(c, taskId);
					if (t != null) 
					{
						log.Debug(
							"Cancelled task {0} on slave {1}", taskId, c.dTqxsh892Y());
						return t;
					}
				}
				log.Debug(
					"Could not cancel task {0}", taskId);
				return null;
			}
		}

		/// <summary>
		/// Cancel task on given connection
		/// </summary>
		/// <param name="connection"></param>
		/// <param name="taskId"></param>
		/// <returns></returns>
		private FTPTask CancelTaskOn(ExFTPConnection connection, int taskId) 
		{
			FTPTask t = connection.CurrentTask;
			// Cancels only the task now running. A queued task with this ID is not found here.
			if (t != null && t.TaskID == taskId) 
			{
				connection.CancelTransfer();
				return t;
			}
			return null;
		}

		/// <summary>
		/// Free the current transfer connection
		/// </summary>
		/// <param name="connection"></param>
		internal void ReleaseConnection(ExFTPConnection connection) 
		{
			lock(poolLock) 
			{
				// Actual transfer channel can be claimed again.
				if (IsMaster(connection)) 
				{
					// The main connection is never put in the idle list, so it can only be handed
					// out again through the busy flag.
					masterBusy = false;
					log.Log(Level.ALL, 
						"Freed master connection {0} - {1}", connection.dTqxsh892Y(), TotalConnectionCount());
				}
				else 
				{
					// Others are returned to idle state
					activeConnections.Remove(connection);
					idleConnections.Add(connection);
				}
			}
		}

		/// <summary>
		/// Tell the main thread to dispose of a connection - because it has failed.
		/// </summary>
		/// <param name="connection"></param>
		internal void RetireConnection(ExFTPConnection connection) 
		{
			lock(poolLock) 
			{
				// Only clones can be retired. The main connection's life is not run by the pool.
				if (IsMaster(connection)) throw new FTPException("Cannot retire master connection");
				activeConnections.Remove(connection);
				// Staying in the retired list, the connection still counts toward the total and
				// toward IsRetiredFull.
				retiredConnections.Add(connection);
				eventHub.Detach(connection);
				log.Log(Level.ALL, 
					"Killed slave connection {0} - {1}", connection.dTqxsh892Y(), TotalConnectionCount());
			}
		}

		/// <summary>
		/// Cancel the current slave's transfers without closing the connection.
		/// </summary>
		internal void CancelSlaveTransfers() 
		{
			// Loops over a copy, so the list may change while transfers are being cancelled.
			foreach (ExFTPConnection c in (ArrayList) activeConnections.Clone()) 
			{
				if (IsMaster(c) == false) 
				{
					c.CancelTransfer();
				}
			}
		}

		/// <summary>
		/// Close both pools
		/// </summary>
		/// <param name="abort"></param>
		/// <param name="ex"></param>
		internal void CloseAll(bool abort, Exception ex) 
		{
			lock (poolLock) 
			{
				log.Log(Level.ALL, 
					"Closing all slave connections");
				// Idle and active connections are gathered into one list first, so both kinds are
				// closed in the same loop.
				ArrayList t = new ArrayList();

				// Go through everything
				t.AddRange(idleConnections);
				t.AddRange(activeConnections);
				foreach (ExFTPConnection c in t) 
				{
					try 
					{
						// A failure on one connection is logged and does not stop the others from
						// closing.
						c.Close(abort, ex);
						eventHub.Detach(c);
					} 
					catch (Exception e) 
					{
						log.Error(e);
					}
				}

				// Clear idle ones
				idleConnections.Clear();
				activeConnections.Clear();
			}
		}
	}
}
