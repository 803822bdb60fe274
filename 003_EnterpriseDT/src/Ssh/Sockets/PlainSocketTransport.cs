/*
 * Sends bytes straight to a socket with Nagle's algorithm disabled and receives asynchronously
 * into one 64 KB buffer. BeginReceiving starts a chain in which each callback hands received bytes
 * to the sink and starts the next receive unless Close has run. A zero-byte read reports OnClosed
 * to the sink.
 */
using System;
using System.Net.Sockets;
using EnterpriseDT.Util.Debug;
using Ssh.Transport;
using ProtocolSinks;

namespace Ssh.Sockets
{
	internal class PlainSocketTransport : TransportBase
	{
		private static Logger log;

		private Socket socket;

		private byte[] receiveBuffer;

		private bool closed;

		internal PlainSocketTransport(Socket socket, IProtocolSink sink, ILogTag logTag)
			: base(sink, logTag)
		{
			this.socket = socket;
			this.socket.NoDelay = true;
			receiveBuffer = new byte[65536];
			closed = false;
		}

		internal override void Write(byte[] buffer, int offset, int count)
		{
			socket.Send(buffer, offset, count, SocketFlags.None);
		}

		internal override void WriteByte(byte value)
		{
			byte[] single = new byte[1];
			single[0] = value;
			socket.Send(single, 0, 1, SocketFlags.None);
		}

		internal override void Flush()
		{
		}

		internal override void Close()
		{
			socket.Close();
			closed = true;
		}

		internal void BeginReceiving()
		{
			socket.BeginReceive(receiveBuffer, 0, receiveBuffer.Length, SocketFlags.None, ReceiveCallback, null);
		}

		internal override bool DataAvailable()
		{
			return socket.Available > 0;
		}

		private void ReceiveCallback(IAsyncResult result)
		{
			Logger.SetTag(logTag);
			try
			{
				int num = socket.EndReceive(result);
				if (log.DebugEnabled)
				{
					log.Debug("RepeatCallback received " + num + " bytes");
				}
				if (num > 0)
				{
					// The sink gets the shared buffer itself; its bytes stay valid only until this
					// call returns, since the next receive into the same buffer starts after it.
					sink.OnDataReceived(receiveBuffer, 0, num);
					if (!closed)
					{
						socket.BeginReceive(receiveBuffer, 0, receiveBuffer.Length, SocketFlags.None, ReceiveCallback, null);
					}
				}
				else if (num < 0)
				{
					if (!closed)
					{
						socket.BeginReceive(receiveBuffer, 0, receiveBuffer.Length, SocketFlags.None, ReceiveCallback, null);
					}
				}
				else
				{
					sink.OnClosed();
				}
			}
			catch (Exception ex)
			{
				try
				{
					// A socket error with code 995 restarts receiving even after Close; other
					// errors reach the sink as errors while open and as a close once closed.
					if (ex is SocketException && ((SocketException)ex).ErrorCode == 995)
					{
						socket.BeginReceive(receiveBuffer, 0, receiveBuffer.Length, SocketFlags.None, ReceiveCallback, null);
					}
					else if (!closed)
					{
						sink.OnError(ex, ex.Message);
					}
					else
					{
						sink.OnClosed();
					}
				}
				catch (Exception ex2)
				{
					log.Error(ex2);
				}
			}
			finally
			{
				Logger.ClearTag();
			}
		}

		static PlainSocketTransport()
		{
			log = Logger.GetLogger("PlainSocket");
		}
	}
}
