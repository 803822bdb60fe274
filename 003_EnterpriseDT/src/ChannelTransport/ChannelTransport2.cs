/*
 * Adapts an SSH channel session to the TransportBase write and close interface. As an IStreamSink,
 * it also passes the channel's data, reset and error callbacks on to the current IChannelSink.
 * Writes and Close need SSHChannel to be set and the ready flag to be on, and only Close2 turns
 * that flag on.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Util.Debug;
using Ssh.Channels;
using Ssh.Streams;
using Transport;

namespace ChannelTransport;

internal class ChannelTransport2 : TransportBase, IStreamSink
{
	internal ChannelTransport2(IChannelSink handler, ILogTag logTag)
		: base(handler, logTag)
	{
		ready = false;
	}

	public string GetSourceName()
	{
		return "TCP";
	}

	internal ChannelSessions.ChannelSession SSHChannel
	{
		get
		{
			return channel;
		}
		set
		{
			channel = value;
		}
	}

	internal override void Write(byte[] data, int offset, int count)
	{
		// Throws until Close2 has run and SSHChannel has been assigned.
		if (!ready || channel == null)
		{
			throw new SSHException("channel not ready");
		}
		channel.SendBytes(data, offset, count);
	}

	internal override void WriteByte(byte value)
	{
		if (!ready || channel == null)
		{
			throw new SSHException("channel not ready");
		}
		byte[] data = new byte[1] { value };
		channel.SendBytes(data);
	}

	internal override bool HasPendingData()
	{
		return channel.GetConnection().IsDataAvailable();
	}

	internal override void Flush()
	{
	}

	internal override void Close()
	{
		if (!ready || channel == null)
		{
			throw new SSHException("channel not ready");
		}
		channel.Close();
		// The underlying connection is closed as well when this channel was its last one, meaning
		// a count of one or less.
		if (channel.GetConnection().GetChannelCount() <= 1)
		{
			channel.GetConnection().Close();
		}
	}

	public void OnData(byte[] data, int offset, int length)
	{
		Handler.OnData(data, offset, length);
	}

	public void Reset()
	{
		Handler.OnClosed();
	}

	public void ReportError(System.Exception error, string message)
	{
		Handler.OnError(error, message);
	}

	public void Flush2()
	{
		Handler.OnClosed();
	}

	public void Close2()
	{
		// This is the only place ready becomes true, so writes fail until the stream side calls
		// Close2.
		ready = true;
	}

	public void WriteTagged(int tag, byte[] data)
	{
	}

	public void WritePacket(byte type, byte[] data, int offset, int length)
	{
	}

	private bool ready;

	private ChannelSessions.ChannelSession channel;
}
