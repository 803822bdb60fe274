using System;
using System.Threading;

namespace Synchronization
{
	/// <summary>
	/// Class that represents a semaphore. An object of this class maintains a count of the number of 
	/// permits that are available on it, along with the number of threads that are waiting to acquire
	/// a permit. Permits are acquired by calling TryAcquire(). If there is at least one permit available,
	/// this call is serviced immediately and the number of permits is decremented. If there are no
	/// permits available, the calling thread waits until a permit is released or the timeout elapses.
	/// 
	/// Permits are added to a semaphore by calling Release() or by raising Permits.
	/// 
	/// One use of this class is when you have two threads, one which produces data, and one which consumes
	/// it. The semaphore is initialized with a number of permits that reflect the amount of data ready to
	/// be consumed. As data is produced, permits are released, telling the consumer thread how much is
	/// available. The consumer thread obtains permits by calling TryAcquire(), which means that if
	/// insufficient data has been produced yet, it must wait for it to be.
	/// 
	/// Monitors are used to synchronise access to the permit count and the number of waiting threads.
	/// </summary>
	class CountingSemaphore
	{
		/// <summary>
		/// The current count of permits. The lowest value this can go to is zero.
		/// </summary>
		long permits;

		/// <summary>
		/// The number of threads currently waiting to acquire a permit.
		/// </summary>
		int waiterCount;

		object syncRoot = new object();

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="count">The initial number of permits.</param>
		internal CountingSemaphore(int count)
		{
			// No range check is made here, so a negative count is stored as given and TryAcquire
			// then blocks until enough Release calls bring it above zero.
			permits = count;
		}
	
		/// <summary>
		/// Gets or sets the current number of permits.
		/// </summary>
		internal long Permits
		{
			get
			{
				return permits;
			}
			set
			{
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException(
						"count must be non-negative");
				}

				// This comparison is made before taking the lock, so the value read may be out of
				// date by the time the lock is held.
				if (value == permits)
				{
					return;
				}

				lock (syncRoot)
				{
					// Since we are holding the lock, this is atomic
					if (permits < value)
					{
						while(permits < value)
						{
							// Each added permit pulses one waiter, so raising from 2 to 5 wakes up
							// to three threads waiting in TryAcquire.
							Monitor.Pulse(syncRoot);
							permits++;
						}
					}
					else
					{
						// Lowering never pulses; waiting threads keep waiting for a later Release
						// or raise.
						permits = value;
					}
				}
			}
		}

		/// <summary>
		/// The number of threads that are currently waiting to obtain a permit.
		/// </summary>
		internal int WaiterCount
		{
			get
			{
				return waiterCount;
			}
		}

		/// <summary>
		/// Obtains a single permit for the calling thread.
		/// </summary>
		/// <param name="timeoutMs">The maximum time to wait in milliseconds. If this time elapses, the function
		/// returns. Zero or less waits indefinitely.</param>
		/// <returns>True if a permit was obtained, false otherwise.</returns>
		internal bool TryAcquire(int timeoutMs)
		{
			lock (syncRoot)
			{
				bool gotPermit = false;

				if (permits > 0)
				{
					gotPermit = true;
				}
				else
				{
					try
					{
						waiterCount++;

						// Zero or a negative timeout waits with no limit, until a permit is
						// actually available on waking.
						if (timeoutMs <= 0)
						{
							while (permits <= 0)
								Monitor.Wait(syncRoot);
							gotPermit = true;
						}
						else
						{
							// A false result means the timeout elapsed without a pulse, so no
							// permit is taken and permits is left unchanged.
							if (Monitor.Wait(syncRoot, timeoutMs) && permits > 0)
								gotPermit = true;
						}

					}
					finally
					{
						// Runs even if Wait throws, so WaiterCount never counts a thread that has
						// left.
						waiterCount--;
					}
				}

				// Decrementing after the wait, still under the lock, keeps the permit handed over
				// by the pulse from being counted twice.
				if (gotPermit)
					permits--;

				return gotPermit;
			}
		}

		/// <summary>
		/// Adds a permit for another thread to use.
		/// </summary>
		internal void Release()
		{
			lock (syncRoot)
			{
				// Increment permit count by one
				permits++;
				// Pulse a single thread
				Monitor.Pulse(syncRoot);
			}
		}
	}
}
