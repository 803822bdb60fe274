/*
 * Counting semaphore built on a monitor: TryAcquire takes a permit, waiting while none is
 * available, and Release or raising the count with SetCount adds permits and wakes one waiter per
 * permit added. Lowering the count drops permits without waking anyone.
 */
using System;
using System.Threading;

namespace Threading.Counting
{
	internal class CountingSemaphore
	{
		private object syncLock;

		private long count;

		private int waiters;

		internal CountingSemaphore(int initialCount)
		{
			syncLock = new object();
			count = initialCount;
		}

		internal long Count()
		{
			return count;
		}

		internal void SetCount(long value)
		{
			if (value < 0)
			{
				throw new ArgumentOutOfRangeException("count must be non-negative");
			}
			if (value == count)
			{
				return;
			}
			lock (syncLock)
			{
				if (count < value)
				{
					while (count < value)
					{
						Monitor.Pulse(syncLock);
						count++;
					}
				}
				else
				{
					count = value;
				}
			}
		}

		internal int WaiterCount()
		{
			return waiters;
		}

		internal bool TryAcquire(int timeout)
		{
			lock (syncLock)
			{
				bool acquired = false;
				if (count > 0)
				{
					acquired = true;
				}
				else
				{
					try
					{
						waiters++;
						// A timeout of zero or less waits without limit, until a permit is
						// actually available on waking; it does not return at once.
						if (timeout <= 0)
						{
							while (count <= 0)
							{
								Monitor.Wait(syncLock);
							}
							acquired = true;
						}
						else if (Monitor.Wait(syncLock, timeout) && count > 0)
						{
							acquired = true;
						}
					}
					finally
					{
						waiters--;
					}
				}
				if (acquired)
				{
					count--;
				}
				return acquired;
			}
		}

		internal void Release()
		{
			lock (syncLock)
			{
				count++;
				Monitor.Pulse(syncLock);
			}
		}
	}
}
