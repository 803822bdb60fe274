/*
 * In-memory byte queue that hands data from writers to a reader, with a ManualResetEvent
 * signalling when bytes are queued or the buffer closes. Write2 appends under a lock, and Read2
 * blocks until data arrives, the buffer closes or the timeout passes. Once Close2 has run, a
 * drained buffer reads as 0. An error stored with SetError is rethrown by writes in Write
 * direction and by Close2.
 */
using System;
using EnterpriseDT.Util.Debug;
using System.Threading;
using System.IO;

namespace Transfer
{
	/// <summary>
	/// Caution: currently, read operations must not overlap.
	/// </summary>
	internal class TransferBuffer
	{
		public enum Direction { Read, Write };

		public TransferBuffer( Direction dir, int timeout )
		{
			log = Logger.GetLogger( "TransferBuffer" );
			buffer = new MemoryStream();
			spareBuffer = new MemoryStream();
			dataAvailable = new ManualResetEvent( false );
			isOpen = true;

			direction = dir;
			// Timeout in milliseconds; zero or negative makes Read2 wait without limit.
			this.timeout = timeout;
		}

		public void WriteAll( byte[] data )
		{
			Write2( data, 0, data.Length );
		}

		public int ReadSome( byte[] data )
		{
			return Read2( data, 0, data.Length );
		}

		public void Write2( byte[] data, int offset, int length )
		{
			if( length > 0 )
			{
				lock( this )
				{
					if( direction == Direction.Write && error != null )
						throw error;
					buffer.Write( data, offset, length );
					dataAvailable.Set();
				}
			}
		}

		public int Read2( byte[] data, int offset, int length )
		{
			int available;
			lock( this )
				available = (int)buffer.Length;

			// Loops because the event can be set while the buffer is still empty, as Close2 does,
			// and a closed empty buffer then returns 0.
			while( available == 0 )
			{
				lock( this )
				{
					if( !isOpen ) return 0;
				}
				if( timeout > 0 )
				{
					log.Log( Level.ALL,
						"Wait begin: TransferBuffer.Read (timeout={0})",
						timeout
					);
					if( !dataAvailable.WaitOne( timeout, false ) )
					{
						log.Error
						(
							"TransferBuffer timeout (" + timeout + " ms)!"
						);
						throw new IOException( "Timed out while reading data" );
					}
				}
				else
				{
					log.Log( Level.ALL, "Wait begin: TransferBuffer.Read (no timeout)" );
					dataAvailable.WaitOne();
				}
				log.Log( Level.ALL, "Wait end: TransferBuffer.Read" );
				lock( this )
					available = (int)buffer.Length;
			}

			lock( this )
			{
				byte[] buf = buffer.GetBuffer();
				available = (int)buffer.Length;
				// Copies from the front and keeps the rest: with 10 bytes queued and length 4, 4
				// bytes are returned, the other 6 go into spareBuffer, and the swap makes that the
				// new buffer while the event stays set.
				length = Math.Min( length, available );
				Buffer.BlockCopy( buf, 0, data, offset, length );

				spareBuffer.SetLength( 0 );
				if( available - length > 0 )
					spareBuffer.Write( buf, length, available - length );
				MemoryStream tmp = buffer;
				buffer = spareBuffer;
				spareBuffer = tmp;
				// The event is reset only when nothing remains, so a later read does not block
				// while bytes are waiting.
				if( buffer.Length == 0 )
					dataAvailable.Reset();
			}
			return length;
		}

		public void Close2()
		{
			lock( this )
			{
				if( isOpen )
				{
					log.Debug( "Close() called when open" );
					// With an error stored, Close2 throws and leaves the buffer open, so blocked
					// readers are not woken.
					if( error != null )
						throw error;
					isOpen = false;
					dataAvailable.Set();
				}
			}
		}

		public Exception GetError()
		{
			lock( this )
			{
				return error;
			}
		}

		public void SetError( Exception e )
		{
			lock( this )
			{
				error = e;
			}
		}

		public long GetBufferedLength()
		{
			lock( this )
			{
				return buffer.Length;
			}
		}

		public int Timeout
		{
			get { return timeout; }

			set
			{
				timeout = value;
				log.Log( Level.ALL, "TransferBuffer timeout={0}", value );
			}
		}

		Logger log;
		Direction direction;
		MemoryStream buffer;
		MemoryStream spareBuffer;
		ManualResetEvent dataAvailable;
		bool isOpen;
		Exception error;
		int timeout;
	}
}
