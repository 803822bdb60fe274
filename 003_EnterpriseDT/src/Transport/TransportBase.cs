/*
 * Common base for byte transports. Subclasses implement writing, flushing, closing and the
 * pending-data check, while incoming events go to the IChannelSink, which SetHandler can replace
 * after construction.
 */
using EnterpriseDT.Util.Debug;
using Ssh.Channels;

namespace Transport;

internal abstract class TransportBase
{
	internal abstract void Write(byte[] data, int offset, int count);

	internal abstract void WriteByte(byte value);

	internal abstract void Flush();

	internal abstract void Close();

	internal abstract bool HasPendingData();

	protected TransportBase(IChannelSink handler, ILogTag logTag)
	{
		Handler = handler;
		LogTag = logTag;
	}

	public void SetHandler(IChannelSink handler)
	{
		Handler = handler;
	}

	protected IChannelSink Handler;

	protected ILogTag LogTag;
}
