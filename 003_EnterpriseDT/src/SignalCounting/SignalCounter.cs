/*
 * Keeps a non-negative count that threads change with ++, --, + and -, and lets other threads
 * block until it reaches zero. Each operator holds _lock around its read and write through
 * SetCount. SetCount takes the same lock again, which Monitor allows for the owning thread. When
 * the count becomes zero, it wakes every waiter. The operators change and return the same
 * instance.
 */
namespace SignalCounting
{
    using System;
    using System.Threading;

    internal class SignalCounter
    {
        private object _lock = new object();
        private long _readerCount;

        internal SignalCounter() : this(0)
        {
        }

        internal SignalCounter(int initialReaderCount)
        {
            this._readerCount = initialReaderCount;
        }

        /// <summary>
        /// Reads without taking the lock; the operators hold the lock around their read-modify-write
        /// so concurrent changes are not lost.
        /// </summary>
        public long GetCount()
        {
            return this._readerCount;
        }

        private void SetCount(long value)
        {
            if (value < 0L)
            {
                // Example: at count 0, applying -- computes -1 and throws here, leaving the count
                // at 0.
                throw new ArgumentOutOfRangeException("count must be non-negative");
            }
            // Writing an unchanged value skips the lock and the pulse, so waiters are not woken
            // spuriously.
            if (value != this._readerCount)
            {
                lock (this._lock)
                {
                    this._readerCount = value;
                    if (this._readerCount == 0L)
                    {
                        // PulseAll wakes every thread waiting in WaitUntilZero.
                        Monitor.PulseAll(this._lock);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true at once if the count is already zero. Otherwise it waits up to timeout
        /// milliseconds and returns Monitor.Wait's result: true if a pulse arrived, false if the
        /// time ran out.
        /// </summary>
        public bool WaitUntilZero(int timeout)
        {
            lock (this._lock)
            {
                if (this._readerCount == 0L)
                {
                    return true;
                }
                return Monitor.Wait(this._lock, timeout);
            }
        }

        /// <summary>
        /// Returns the same object, so x-- and --x both leave the variable referring to this
        /// instance.
        /// </summary>
        public static SignalCounter operator --(SignalCounter a)
        {
            lock (a._lock)
            {
                a.SetCount(a.GetCount() - 1L);
            }
            return a;
        }

        /// <summary>
        /// A negative b acts as subtraction and goes through the same non-negative check in
        /// SetCount.
        /// </summary>
        public static SignalCounter operator +(SignalCounter a, int b)
        {
            lock (a._lock)
            {
                a.SetCount(a.GetCount() + b);
            }
            return a;
        }

        public static SignalCounter operator ++(SignalCounter a)
        {
            lock (a._lock)
            {
                a.SetCount(a.GetCount() + 1L);
            }
            return a;
        }

        /// <summary>
        /// Example: at count 5, subtracting 5 sets the count to 0 and wakes all threads blocked in
        /// WaitUntilZero.
        /// </summary>
        public static SignalCounter operator -(SignalCounter a, int b)
        {
            lock (a._lock)
            {
                a.SetCount(a.GetCount() - b);
            }
            return a;
        }
    }
}
