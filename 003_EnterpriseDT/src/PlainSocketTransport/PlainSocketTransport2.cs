/*
 * Sends bytes over a socket that is already connected. Once StartReceive is called, it runs a
 * receive loop that hands each chunk to the IChannelSink. Each completed receive starts the next
 * one until the transport is closed. Receiving zero bytes ends the loop with OnClosed, and any
 * exception ends it with OnError; in both cases the socket is closed first.
 */
using EnterpriseDT.Util.Debug;
using Ssh.Channels;
using System;
using System.Net.Sockets;
using Transport;

namespace PlainSocketTransport;

internal class PlainSocketTransport2 : TransportBase
{
	internal PlainSocketTransport2(Socket connectedSocket, IChannelSink handler, int timeout, ILogTag logTag)
		: base(handler, logTag)
	{
		socket = connectedSocket;
		socket.NoDelay = true;
		socket.ReceiveTimeout = timeout;
		socket.SendTimeout = timeout;
		// One 64 KiB buffer is reused for every receive, so a handler must copy any bytes it keeps
		// after OnData returns.
		receiveBuffer = new byte[65536];
		closed = false;
	}

	internal override void Write(byte[] data, int offset, int count)
	{
		socket.Send(data, offset, count, SocketFlags.None);
		if (log.DebugEnabled)
		{
			log.Debug("Sent {0} bytes (NoDelay={1}, SendBufferSize={2}, ReceiveBufferSize={3})", count, socket.NoDelay, socket.SendBufferSize, socket.ReceiveBufferSize);
		}
	}

	internal override void WriteByte(byte value)
	{
		byte[] buffer = new byte[1] { value };
		socket.Send(buffer, 0, 1, SocketFlags.None);
		if (log.DebugEnabled)
		{
			log.Debug("Sent 1 byte (NoDelay={0}, SendBufferSize={1}, ReceiveBufferSize={2})", socket.NoDelay, socket.SendBufferSize, socket.ReceiveBufferSize);
		}
	}

	internal override void Flush()
	{
	}

	internal override void Close()
	{
		socket.Close();
		closed = true;
	}

	internal void StartReceive()
	{
		socket.BeginReceive(receiveBuffer, 0, receiveBuffer.Length, SocketFlags.None, OnReceive, null);
	}

	internal override bool HasPendingData()
	{
		return socket.Available > 0;
	}

	private void OnReceive(IAsyncResult result)
	{
		// The callback runs on a pool thread, so the log tag is set here and cleared in finally.
		Logger.SetTag(LogTag);
		try
		{
			int received = socket.EndReceive(result);
			if (log.DebugEnabled)
			{
				log.Debug("RepeatCallback received " + received + " bytes");
			}
			if (received > 0)
			{
				Handler.OnData(receiveBuffer, 0, received);
				// Does not start another receive when the handler closed the transport during
				// OnData.
				if (!closed)
				{
					socket.BeginReceive(receiveBuffer, 0, receiveBuffer.Length, SocketFlags.None, OnReceive, null);
				}
			}
			else
			{
				Close();
				Handler.OnClosed();
			}
		}
		catch (Exception ex)
		{
			Close();
			Handler.OnError(ex, ex.Message);
		}
		finally
		{
			Logger.ClearTag();
		}
	}

	private Socket socket;

	private byte[] receiveBuffer;

	private bool closed;

	private static Logger log = Logger.GetLogger("PlainSocket");
}
