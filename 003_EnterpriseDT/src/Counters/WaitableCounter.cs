using System;
using System.Threading;

namespace Counters
{	
	/// <summary>
	/// Counter that a thread can wait upon until it reaches zero.
	/// </summary>
	class WaitableCounter : Object
	{
		/// <summary>
		/// The number of latches left, after which a thread awaiting the counter
		/// will be able to continue its work
		/// </summary>
		long count;		

		/// <summary>
		/// Constructor, creates a counter of size zero. Useful when the number of latches required
		/// will not be known until later.
		/// </summary>
		internal WaitableCounter() : this (0)
		{
		}

		object syncRoot = new object();

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="count">The initial number of latches to wait upon</param>
		internal WaitableCounter(int count)
		{
			this.count = count;
		}

		/// <summary>
		/// Gets the current number of latches to wait upon, or sets the number of
		/// latches that must be dealt with until a waiting thread continues.
		/// </summary>
		/// <remarks>The property has to be decremented until it reaches zero</remarks>
		public long Count
		{
			get
			{
				return count;
			}
			private set
			{
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException(
						"count must be non-negative");
				}

				// This check is made before the lock, so a setter racing another change may skip
				// the store.
				if (value == count)
				{
					return;
				}

				lock (syncRoot)
				{
					count = value;

					if (count == 0)
					{
						// Only one waiter is woken when the count reaches zero; with several
						// threads in WaitUntilZero the others stay blocked until their timeout.
						Monitor.Pulse(syncRoot);
					}
				}
			}
		}

		/// <summary>
		/// Returns once the latch count is zero
		/// </summary>
		/// <param name="timeoutMs">The maximum time to wait in milliseconds. If this time elapses, the function
		/// returns.</param>
		/// <returns>True if the count reached zero, false if the timeout elapsed first.</returns>
		public bool WaitUntilZero(int timeoutMs)
		{
			lock (syncRoot)
			{
				if (count == 0)
				{
					return true;
				}

				// A pulse sent while no thread is waiting is lost, so the count must still be
				// nonzero when this call starts waiting, or the thread sleeps until the timeout.
				return Monitor.Wait(syncRoot, timeoutMs);
			}
		}

		/// <summary>
		/// Operator to decrement the latch	count
		/// </summary>
		/// <param name="a">Latch To decrement</param>
		/// <returns>Updated latch</returns>
		public static WaitableCounter operator --(WaitableCounter a)
		{
			// This copies the reference only, so the operator changes the caller's counter in
			// place.
			WaitableCounter clone = a;

			lock (clone.syncRoot)
			{
				long count = clone.Count;
				// Read and write happen under one lock, so concurrent decrements do not lose
				// an update; decrementing below zero throws ArgumentOutOfRangeException.
				clone.Count = count - 1;
			}
			return a;
		}

		/// <summary>
		/// Increments the latch count
		/// </summary>
		/// <param name="a">Latch to increment</param>
		/// <returns>Updated latch</returns>
		public static WaitableCounter operator ++(WaitableCounter a)
		{
			WaitableCounter clone = a;

			long count = clone.Count;
			clone.Count = count + 1;
			return a;
		}

		/// <summary>
		/// Increases the latch count
		/// </summary>
		/// <param name="a">Latch to increase</param>
		/// <param name="b">Increment value</param>
		/// <returns>Updated latch</returns>
		public static WaitableCounter operator +(WaitableCounter a, int b)
		{
			// A negative b acts as a decrement and throws if the result falls below zero.
			a.Count = a.Count + b;
			return a;
		}

		/// <summary>
		/// Decreases the latch count
		/// </summary>
		/// <param name="a">Latch to decrease</param>
		/// <param name="b">Decrement value</param>
		/// <returns>Updated latch</returns>
		public static WaitableCounter operator -(WaitableCounter a, int b)
		{
			a.Count = a.Count - b;
			return a;
		}		
	}
}
