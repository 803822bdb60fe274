/*
 * Abstract byte transport holding a log tag and the sink that receives incoming data; SetSink
 * swaps that consumer after construction, and subclasses supply writing, flushing, closing and
 * availability checks.
 */
using EnterpriseDT.Util.Debug;
using ProtocolSinks;

namespace Ssh.Transport
{
	internal abstract class TransportBase
	{
		protected IProtocolSink sink;

		protected ILogTag logTag;

		internal abstract void Write(byte[] buffer, int offset, int count);

		internal abstract void WriteByte(byte value);

		internal abstract void Flush();

		internal abstract void Close();

		internal abstract bool DataAvailable();

		protected TransportBase(IProtocolSink sink, ILogTag logTag)
		{
			this.sink = sink;
			this.logTag = logTag;
		}

		public void SetSink(IProtocolSink sink)
		{
			this.sink = sink;
		}
	}
}
