using System;
using System.IO;
using System.Threading;
using EnterpriseDT.Util.Debug;

namespace SshBuffering 
{
    /// <summary>
    /// Used to transfer data from one thread to another.
    /// Multiple Writers, Multiple Readers, all blocking if needed.
    /// Reader and Writer methods can be interleaved
    /// </summary>
    internal class TransferBuffer
    {
        #region Direction

        /// <summary>
        /// Used in the constructor
        /// </summary>
        public enum Direction : int 
        {
            Write = 0, 
            Read = 1
        }
        #endregion

        #region Class Data

        private Direction myDirection;

        private MemoryStream temp;
        
        /// <summary>
        /// The error associated with this buffer
        /// </summary>
        private Exception myException;

        /// <summary>
        /// Used to track the open state of the stream
        /// </summary>
        private bool myDataIsSourceOpen = true;
        /// <summary>
        /// Holds the data waiting to be read
        /// </summary>
        private MemoryStream buffer_a = new MemoryStream();
        /// <summary>
        /// Receives the unread bytes after a read
        /// </summary>
        private MemoryStream buffer_b = new MemoryStream();

        /// <summary>
        /// Signals whether data is available in the buffer.
        /// </summary>
        private ManualResetEvent myBlockingEvent = new ManualResetEvent(false);

        /// <summary>
        /// How long to wait for queued bytes to become available
        /// </summary>
        private int myTimeoutMillis;

        /// <summary>
        /// For logging
        /// </summary>
        private Logger log = Logger.GetLogger("TransferBuffer");


        #endregion

        #region Constructors

        /// <summary>
        /// Constructor that allows a direction and a timeout
        /// </summary>
        /// <param name="dir">the direction of the buffer</param>
        /// <param name="timeoutMillis">the timeout to apply to read operations
        /// or 0 for no timeout</param>
        public TransferBuffer(Direction dir, int timeoutMillis) 
        {
            myDirection = dir;
            myTimeoutMillis = timeoutMillis;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Write method; writes an array of bytes to the buffer, resizing the
        /// Memory stream as needed
        /// </summary>
        /// <param name="b">the array of bytes to write</param>
        public void Write(byte[] b) 
        {
            Write(b, 0, b.Length);
        }

        /// <summary>
        /// Read method: read bytes from the buffer.  Blocks until at least
        /// one byte is available in the buffer or a timeout occurs if set
        /// </summary>
        /// <param name="b">the byte array to read into</param>
        /// <returns>the number of bytes actually read</returns>
        public int Read(byte[] b) 
        {
            return Read(b, 0, b.Length);
        }

        /// <summary>
        /// Write method; writes an array of bytes to the buffer, resizing the
        /// Memory stream as needed
        /// </summary>
        /// <param name="bytes">the array of bytes to write</param>
        /// <param name="start">the start position</param>
        /// <param name="count">the number of bytes to write</param>

        public void Write(byte[] bytes, int start, int count) 
        {
            if (count > 0) 
            {
                lock(this) 
                {
                    if (myDirection == Direction.Read && myException != null)
                    {
                        throw myException;
                    }

                    buffer_a.Write(bytes, start, count);

                    myBlockingEvent.Set();
                }
            }
        }
        
        /// <summary>
        /// Read method
        /// </summary>
        /// <param name="bytes">the byte array to read into</param>
        /// <param name="start">the position to start reading into the array</param>
        /// <param name="count">the length of bytes to read</param>
        /// <returns>the actual number of bytes read</returns>
        public int Read(byte[] bytes, int start, int count) 
        {
            int available;

            // Get the available number of bytes
            lock(this) 
            {
                available = (int) buffer_a.Length;
            }

            // Block until the requested bytes are available or timeout
            while (available == 0) 
            {
                lock(this) 
                {
                    if (!myDataIsSourceOpen) 
                    {
                        return 0;
                    }
                }

                // If timeout is on, wait only for the specified time
                if (myTimeoutMillis > 0) 
                {
                    if (!myBlockingEvent.WaitOne(myTimeoutMillis, false))
                    {
                        log.Error("TransferBuffer timeout (" + myTimeoutMillis 
                            + " ms)!");
                        throw new IOException("Timed out while reading data");
                    }
                }

                // Wait until data is ready
                log.Log(EnterpriseDT.Util.Debug.Level.ALL, 
                    "Wait begin: TransferBuffer.Read");
                myBlockingEvent.WaitOne();
                log.Log(EnterpriseDT.Util.Debug.Level.ALL, 
                    "Wait end: TransferBuffer.Read");

                lock(this) 
                {
                    available = (int) buffer_a.Length;
                }
            }

            // We have data
            lock(this) 
            {
                byte[] tempBytes;

                tempBytes = buffer_a.GetBuffer(); 

                available = (int) buffer_a.Length;
                count = Math.Min(count, available);
                        
                Array.Copy(tempBytes, 0, bytes, start, count);

                // Copy the unread bytes to the other buffer
                buffer_b.SetLength(0);
                if ((available - count) > 0) 
                {
                    buffer_b.Write(tempBytes, count, available - count);
                }

                // Swap the buffers
                this.temp = buffer_a;
                buffer_a = buffer_b;
                buffer_b = this.temp;

                if (buffer_a.Length == 0) 
                {
                    myBlockingEvent.Reset();
                }
            }

            return count;
        }

        /// <summary>
        /// Close the output on this buffer.  This is a notification that the
        /// writer is finished.
        /// </summary>
        public void Close2() 
        {
            lock(this) 
            {
                if (myDataIsSourceOpen) 
                {
                    log.Debug("Close() called when open");

                    if (myException != null) 
                    {
                        throw myException;
                    }

                    myDataIsSourceOpen = false;
                    myBlockingEvent.Set();
                }
            }
        }
        #endregion

        #region Accessors
        /// <summary>
        /// Gets the Exception (if any) associated with this TransferBuffer.
        /// </summary>
        public Exception GetError() 
        {
            lock(this) 
            {
                return myException;
            }
        }

        /// <summary>
        /// Sets the Exception associated with this TransferBuffer.
        /// </summary>
        public void SetError(Exception value) 
        {
            lock(this) 
            {
                myException = value;
            }
        }

        /// <summary>
        /// Get the length of the available data. Can be
        /// used in a thread to check for available data
        /// </summary>
        public long GetPendingLength() 
        {
            lock(this) 
            {
                return buffer_a.Length;
            }
        }
        #endregion	
    }
}
