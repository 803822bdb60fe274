using System.IO;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Zlib;
using XiINZ6rykkHoifF0VSI;

namespace ZlibCompression
{
	/// <summary>
	/// Compression class
	/// using zlib compression
	/// </summary>
	internal class ZlibCompressor : CompressorBase
	{
		private ZStream z;
		private CompressionType type;
		private MemoryStream outputStream;
		private MemoryStream buffer;
		private const int BUFFER_SIZE = 16384;
		private byte[] tmpbuf;

		/// <summary>
		/// Constructor
		/// </summary>
		public ZlibCompressor()
		{
			z = new ZStream();
			tmpbuf = new byte[BUFFER_SIZE];
			outputStream = new MemoryStream(BUFFER_SIZE);
			buffer = new MemoryStream(BUFFER_SIZE);
		}

		/// <summary>
		/// Initialise the compression layer with
		/// the supplied algorithm and level
		/// </summary>
		/// <param name="alg">compression algorithm to use</param>
		/// <param name="level">level of compression</param>
		public void Init(CompressionType alg, int level)
		{
			this.type = alg;

			// Any other type leaves the stream uninitialised, so Init must be called with DEFLATER
			// or INFLATER before use.
			if(alg == CompressionType.DEFLATER)
				z.deflateInit(level);
			else if (alg == CompressionType.INFLATER)
				z.inflateInit();
		}

		/// <summary>
		/// Compress the array using the initialised type
		/// </summary>
		/// <param name="buf">source buffer to compress</param>
		/// <returns>compressed buffer</returns>
		public byte[] Compress(byte[] buf)
		{
			// The buffer is reused on every call; ToArray hands back a copy, so later calls never
			// change an earlier result.
			buffer.Position = 0;
			buffer.SetLength(0);

			z.next_in = buf;
			z.next_in_index = 0;
			z.avail_in = buf.Length;

			int got;
			do
			{
				z.next_out = tmpbuf;
				z.next_out_index = 0;
				z.avail_out = BUFFER_SIZE;
				// A partial flush sends out all pending output for this packet and keeps the
				// dictionary for the next one.
				got = z.deflate(JZlib.Z_PARTIAL_FLUSH);

				if (got != JZlib.Z_OK)
					throw new IOException("compress: deflate returned error status: " + got); 

				int count = BUFFER_SIZE - z.avail_out;
				buffer.Write(tmpbuf, 0, count);
			} while(z.avail_out == 0);

			return buffer.ToArray();
		}
		/// <summary>
		/// Uncompress the source data
		/// </summary>
		/// <param name="buf">source buffer to uncompress</param>
		/// <returns>uncompressed data</returns>
		public byte[] Decompress(byte[] buf)
		{
			outputStream.Position = 0;
			outputStream.SetLength(0);

			z.next_in = buf;
			z.next_in_index = 0;
			z.avail_in = buf.Length;
			int got;
			while (true)
			{
				z.next_out = tmpbuf;
				z.next_out_index = 0;
				z.avail_out = BUFFER_SIZE;
				// Each round drains up to 16384 bytes; the loop runs until zlib can make no
				// further progress.
				got = z.inflate(JZlib.Z_PARTIAL_FLUSH);
				switch (got)
				{
					case JZlib.Z_OK:
						outputStream.Write(tmpbuf, 0, BUFFER_SIZE - z.avail_out);
						break;
					case JZlib.Z_STREAM_END:
						outputStream.Write(tmpbuf, 0, BUFFER_SIZE - z.avail_out);
						return outputStream.ToArray();
					// With partial flush, this status just means the input is used up and the
					// output is complete for this packet, not that something went wrong.
					case JZlib.Z_BUF_ERROR:
						return outputStream.ToArray();
					default:
						throw new IOException("uncompress: inflate returned error status: " + got);
				}
			}
		}
	}
}
