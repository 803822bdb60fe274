using System;
using System.Threading;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Util.Debug;

using Logger = EnterpriseDT.Util.Debug.Logger;

namespace ChannelData
{
	/// <summary>
	/// This class manages the channel data window, which is responsible for
	/// regulating the flow of data between the end points of an SSH connection.
	/// Initially the window is open, meaning that the other party can send data
	/// as soon as he pleases. When the window fills up, the other party must
	/// wait for an adjustment to the window space before sending any more data.
	/// </summary>
	internal class ChannelDataWindow
	{
		/// <summary>
		/// Number defining how many milliseconds the data window will wait
		/// for an adjust.
		/// <br>
		/// Defaults to 2 minutes.
		/// </summary>
		internal long Timeout 
		{			
			set
			{
				this.timeout = value;
			}
			get
			{
				return timeout;
			}
		}

		internal UInt32 GetRemoteWindowSize()
		{
			lock (windowLock) 
			{
				return this.windowSpace;
			}
		}

		internal void SetRemoteWindowSize(UInt32 value)
		{
			lock (windowLock) 
			{
				this.windowSpace = value;		
				// Pulse wakes one waiter, which checks the new size against its own count.
				Monitor.Pulse(windowLock);		

				log.Debug("Remote window size set to " 
					+ windowSpace.ToString());			
			}
		}

		/// <summary>
		/// Waits until there is "count" space available in the window
		/// then decreases the window space by "count".
		/// </summary>
		/// <param name="count"></param>
		/// <exception cref="EnterpriseDT.Net.Ftp.Ssh.SFTPException">
		/// If the window is stopped or if it waits too long for window space.
		/// </exception>
		internal void ConsumeWindowSpace(int count)
		{
			log.Log(Level.ALL, 
				"ConsumeWindowSpace: windowSpace={0}, count={1}", 
				new Object[] {this.windowSpace,count});		

			// This check runs outside the lock, so a stop that races with it is only seen through
			// the wait loop.
			if (this.stopped) 
			{
				String msg = "ChannelDataWindow is stopped";
				log.Log(Level.WARN, msg);
				throw new SFTPException(msg, this.stopException);
			}	


			// lock scope
			lock (windowLock) 
			{
				if (this.windowSpace < count)
				{
					// The loop guards against spurious wakeups and a pulse that brings too little
					// space, and it ends when stopped even if space is still short.
					while (this.windowSpace < count && (this.stopped == false))
					{
						// The timeout applies to each wait, so steady small adjustments that are
						// never enough can block for longer than it.
						if (!Monitor.Wait(this.windowLock, (int)this.timeout))
						{
							// wait timed out
							String message = String.Format(
								"ConsumeWindowSpace ({0}) timed out", count);
							log.Error(message);
							throw new SFTPException(message);
						}	
					}	
					if (this.stopped) 
					{
						String msg = "ChannelDataWindow is stopped";
						log.Log(Level.WARN, msg);
						throw new SFTPException(msg, this.stopException);
					}	
				}
		
				// After the loop, space is at least count, because a stop during the
				// wait throws above.
				windowSpace -= (uint)count;
				log.Debug("Remote window size decreased to " 
					+ windowSpace.ToString());
			}
		}

		/// <summary>
		/// Increases the window space by "delta" amount
		/// </summary>
		/// <param name="delta"></param>
		internal void IncreaseWindowSpace(int delta)
		{
			lock (windowLock) 
			{
				windowSpace += (uint)delta;		
				Monitor.Pulse(windowLock);		
				log.Debug("Increased window space by " + delta.ToString()
					+ " to " + windowSpace.ToString());
			}
		}

		/// <summary>
		/// Stops the window, which causes all threads trying to acquire windowspace,
		/// to abort. This method is called when a transfer is terminated. This method
		/// is not cleared.
		/// </summary>
		internal void StopChannelDataWindow(Exception ioe)
		{
			lock (windowLock) 
			{
				stopped  = true;			
				stopException = ioe;			
				// PulseAll is needed so that every blocked sender sees the stop, not just one.
				Monitor.PulseAll(windowLock);		
				log.Debug("Stopped channel data window");			
			}
		}

		/// <summary>
		/// Blocks until there is enough window space available.
		/// </summary>
		/// <param name="needed">The amount of bytes to wait for.</param>
		/// <exception cref="SFTPException">
		/// If the window is stopped or a timeout occurs.
		/// </exception>
		internal void WaitForWindowSpace(int needed)
		{
			lock (windowLock) 
			{
				// Unlike ConsumeWindowSpace, this checks for a stop inside the loop and leaves the
				// space unchanged.
				while (windowSpace < needed) 
				{
					if (this.stopped) 
					{
						String msg = "ChannelDataWindow is stopped";
						log.Log(Level.WARN, msg);
						throw new SFTPException(msg, this.stopException);
					}	

					if (!Monitor.Wait(this.windowLock, (int)this.timeout))
					{
						// wait timed out
						String message = "WaitForWindowSpace timed out";
						log.Error(message);
						throw new SFTPException(message);
					}	
				}		
				log.Debug("Sufficient window space is available.");		
			}	
		}

		private long timeout = 120000;  // 2 minutes

		private uint windowSpace;
		private bool stopped = false;
		private readonly object windowLock = new object();
		private Exception stopException;

		private static readonly Logger log = Logger.GetLogger("ChannelDataWindow");
	}
}
