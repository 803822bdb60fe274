using SftpFiles;

using System;
using System.IO;
using EnterpriseDT.Net.Ftp;

namespace SftpStreams
{
	/// <summary>
	/// Represents an SFTP handle allowing input and output to/from the remote system
	/// as a naive .NET stream object. This is useful for the hooking of third-party
	/// libraries that require a stream object (e.g. XML serialisation).
	/// </summary>
	/// <remarks>The class supports only sequential IO, therefore many of the methods in the Stream
	/// class will always throw an exception. See the IBM specification for details
	/// on the semantics of concurrent access to files.</remarks>
	internal class SftpFileStream : Stream
	{
        /// <summary>
		/// The file to be used for the stream.
		/// </summary>
		private SftpFiles.SftpFile file;
		/// <summary>
		/// Used to store the position in the stream.
		/// </summary>
		private long position;
		
		/// <summary>
		/// Creates a stream object using the specified file handle.
		/// </summary>
		public SftpFileStream(SftpFiles.SftpFile file, bool append)
		{
			// Both the handle and the subsystem are checked up front because every Write goes
			// through them.
			if (file.ahd() == null) throw new System.IO.IOException("The file does not have a valid handle!");
			if (file.VFYMQVGgD() == null) throw new System.IO.IOException("The file is not attached to an SFTP subsystem!");
			this.file = file;
			if (append)
			{
				// In append mode writing starts at the size reported for the file; otherwise it
				// starts at offset 0.
				this.position = file.tWfK3cCYb().GetSize();
			}
		}

		/// <summary>
		/// Indicates whether this stream supports reading.
		/// </summary>
		public override bool CanRead
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Indicates whether this stream supports seeking.
		/// </summary>
		public override bool CanSeek
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Indicates whether this stream supports writing.
		/// </summary>
		public override bool CanWrite
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// The stream length, which is the number of bytes written so far.
		/// </summary>
		public override long Length
		{
			// The value is the current write offset, so after an append it includes the bytes that
			// were already there.
			get
			{
				return this.position;
			}
		}

		/// <summary>
		/// The stream position.
		/// </summary>
		public override long Position
		{
			get
			{
				return this.position;
			}
			set
			{
                throw new NotSupportedException("Cannot set Position");
			}
		}

		/// <summary>
		/// No-op
		/// </summary>
		public override void Flush()
		{	
		}

		/// <summary>
		/// Raises a NotSupportedException.
		/// </summary>
		public override void SetLength(long value)
		{
			throw new System.NotSupportedException("SetLength not supported");
		}

		/// <summary>
		/// Reads from the remote file. (Not supported)
		/// </summary>
		public override int Read(byte [] buf, int offset, int count)
		{
            // Returns 0, which callers read as end of stream, rather than throwing; CanRead is
            // false.
            return 0;
		}
		
		/// <summary>
		/// Raises a NotSupportedException.
		/// </summary>
		public override long Seek(long offset, SeekOrigin origin)
		{
			throw new System.NotSupportedException("Seek not supported");
		}

		/// <summary>
		/// Writes data to the file.
		/// </summary>
		public override void Write(byte [] buf, int offset, int count)
		{
			int pos = 0;
			int chunkSize;
            // The window size is read once per call, so each portion is capped by that snapshot
            // and not by later changes.
            int remoteWindowSize = (this.file.VFYMQVGgD().cfKi4Eu0P());
			while (pos < count)
			{
				// Each portion is the smaller of the two limits from the subsystem. For example,
				// limits 32768 and 65536 with count 100000 give writes of 32768, 32768, 32768 and
				// 1696.
				int portion = this.file.VFYMQVGgD().BoWqZZZqD() < remoteWindowSize ? this.file.VFYMQVGgD().BoWqZZZqD() : remoteWindowSize;
				chunkSize = portion < count - pos ? portion : count - pos;
                // Every portion is sent at the running position, so offsets stay contiguous across
                // calls.
                this.file.VFYMQVGgD().pg(this.file.ahd(), position, buf, offset + pos, chunkSize);
				this.position += chunkSize;
				pos += chunkSize;
			}
		}

		/// <summary>
		/// Writes the specified byte.
		/// </summary>
		public override void WriteByte(byte theByte)
		{
            byte[] buf = new byte[] { theByte };
            this.file.VFYMQVGgD().pg(this.file.ahd(), this.position, buf, 0, 1);
			this.position += 1;
		}

		/// <summary>
		/// Closes the stream if the underlying file representation has
		/// not been closed beforehand.
		/// </summary>
		public override void Close()
		{
            // Close does not call base.Close, so Dispose runs only through this override.
            this.file.USj9n52vW();
		}
	}
}
