/*
 * Turns a stream of received bytes into SSH packets. Incoming chunks are appended to a growable
 * buffer, and ConstructPacket pulls out each complete packet. The packet is either plain and
 * length-prefixed, or encrypted: the first cipher block is decrypted to learn the length, then the
 * rest waits for enough bytes plus the MAC. Each packet is optionally decompressed, passed to the
 * handler, and the leftover bytes are moved to the front. SetAlgorithms and SetCompressor change
 * how later packets are read. SetReceiving gates packet extraction through a wait handle.
 */
using EnterpriseDT.Util.Debug;
using System;
using System.Text;
using System.Threading;
namespace Ssh.Packets
{
	internal class SshPacketBuilder : Listeners.IConnectionListener, KWiToBjLsRxvShCPpxg.Connection
	{
		private static Logger log = Logger.GetLogger("SSH2PacketBuilder");
		private Events.INotificationSink handler;
		private byte[] buffer;
		/// <summary>
		/// Holds the decrypted first block of a packet whose remainder has not arrived. Its bytes
		/// are already consumed from the buffer, so it is kept across calls.
		/// </summary>
		private byte[] firstBlock;
		/// <summary>
		/// Unconsumed data lies between readOffset and writeOffset in buffer.
		/// </summary>
		private int readOffset;
		private int writeOffset;
		/// <summary>
		/// Counts packets in both modes and is passed to mz with each encrypted packet.
		/// </summary>
		private int sequence;
		private SshBlockCiphers.BlockCipherBase cipher;
		private KeyedHashing.KeyedHashBase mac;
		private SshCompression.PacketCompressor compressor;
		private ManualResetEvent receiveEvent;
		public SshPacketBuilder(Events.INotificationSink handler)
		{
			this.handler = handler;
			buffer = new byte[4096];
			readOffset = 0;
			writeOffset = 0;
			sequence = 0;
			cipher = null;
			mac = null;
			compressor = null;
			firstBlock = null;
		}
		/// <summary>
		/// Reset makes every later ConstructPacket wait up to 3 seconds and then fail. Set lets
		/// extraction proceed.
		/// </summary>
		public void SetReceiving(bool noWait)
		{
			if (receiveEvent == null)
			{
				receiveEvent = new ManualResetEvent(true);
			}
			if (noWait)
			{
				receiveEvent.Set();
			}
			else
			{
				receiveEvent.Reset();
			}
		}
		public void SetAlgorithms(SshBlockCiphers.BlockCipherBase enc, KeyedHashing.KeyedHashBase mac)
		{
			cipher = enc;
			this.mac = mac;
		}
		public void SetCompressor(SshCompression.PacketCompressor comp)
		{
			compressor = comp;
		}
		public Events.INotificationSink Handler
		{
			get
			{
				return handler;
			}
			set
			{
				handler = value;
			}
		}
		public void dev3AQAjll(byte[] buf, int off, int len)
		{
			try
			{
				// The buffer doubles until the chunk fits. With 4096 bytes, writeOffset 4000 and
				// len 10000, it grows to 8192 and then 16384.
				while (buffer.Length - writeOffset < len)
				{
					GrowBuffer();
				}
				Array.Copy(buf, off, buffer, writeOffset, len);
				writeOffset += len;
				// All complete packets in the buffer are delivered before compaction. A partial
				// packet stays for the next chunk.
				for (Notifications.NotificationData packet = ConstructPacket(); packet != null; packet = ConstructPacket())
				{
					handler.OnNotified(packet);
				}
				CompactBuffer();
			}
			catch (Exception ex)
			{
				// Errors, including the wait timeout and bad lengths, go to the handler instead of
				// the caller.
				OnError(ex, ex.Message);
			}
		}
		private Notifications.NotificationData ConstructPacket()
		{
			Notifications.NotificationData packet = null;
			if (receiveEvent != null && !receiveEvent.WaitOne(3000, exitContext: false))
			{
				throw new Exception("ConstructPacket: waithandle timed out");
			}
			if (cipher == null)
			{
				if (writeOffset - readOffset < 4)
				{
					return null;
				}
				int length = SshUtilities.SshUtil.DecodeInt32(buffer, readOffset);
				// A plain packet needs 4 length bytes plus length: a length of 12 needs 16
				// buffered bytes.
				if (length < 0 || (long)writeOffset - readOffset < 4L + length)
				{
					return null;
				}
				packet = Notifications.NotificationData.PxOA9JAEg(buffer, readOffset);
				readOffset += 4 + length;
				sequence++;
			}
			else
			{
				if (firstBlock == null)
				{
					if (writeOffset - readOffset < cipher.BlockSize)
					{
						return null;
					}
					firstBlock = new byte[cipher.BlockSize];
					byte[] encryptedBlock = new byte[cipher.BlockSize];
					Array.Copy(buffer, readOffset, encryptedBlock, 0, encryptedBlock.Length);
					readOffset += encryptedBlock.Length;
					cipher.eg3V24coau(encryptedBlock, 0, encryptedBlock.Length, firstBlock, 0);
				}
				int packetLength = SshUtilities.SshUtil.DecodeInt32(firstBlock, 0);
				// The packet must at least fill the first block. With 16-byte blocks, a length
				// under 12 throws.
				if (packetLength < 0 || 4L + packetLength < firstBlock.Length)
				{
					throw new Exception("ConstructPacket: invalid packet length " + packetLength);
				}
				// Needed after the first block: 4 + length - blockSize + mac.Size. Length 60,
				// block 16 and MAC 20 needs 68 bytes.
				if ((long)writeOffset - readOffset < 4L + packetLength - firstBlock.Length + mac.Size)
				{
					return null;
				}
				packet = Notifications.NotificationData.mz(firstBlock, buffer, readOffset, cipher, sequence++, mac);
				readOffset += 4 + packetLength - firstBlock.Length + mac.Size;
				firstBlock = null;
			}
			if (packet != null && compressor != null)
			{
				// The pre-decompression length is taken before SetPayload replaces the payload,
				// only for the debug message.
				int compressedLength = packet.mw().Length;
				byte[] payload = compressor.aci(packet.mw());
				packet.SetPayload(payload);
				if (log.DebugEnabled)
				{
					StringBuilder stringBuilder = new StringBuilder("Decompressed payload (");
					stringBuilder.Append(compressedLength).Append(" => ").Append(payload.Length)
						.Append(")");
					log.Debug(stringBuilder.ToString());
				}
			}
			return packet;
		}
		private void GrowBuffer()
		{
			byte[] newBuffer = new byte[buffer.Length * 2];
			Array.Copy(buffer, 0, newBuffer, 0, buffer.Length);
			buffer = newBuffer;
		}
		/// <summary>
		/// Leftover bytes are copied through a temporary array to the front, so both offsets
		/// restart near 0 and the buffer does not keep growing.
		/// </summary>
		private void CompactBuffer()
		{
			if (readOffset == writeOffset)
			{
				readOffset = 0;
				writeOffset = 0;
				return;
			}
			byte[] remaining = new byte[writeOffset - readOffset];
			Array.Copy(buffer, readOffset, remaining, 0, remaining.Length);
			Array.Copy(remaining, 0, buffer, 0, remaining.Length);
			readOffset = 0;
			writeOffset = remaining.Length;
		}
		public void OnError(Exception ex, string message)
		{
			handler.OnError(ex, message);
		}
		public void OnClosed()
		{
			// The handler is told first, then the wait handle is released.
			handler.OnClosed();
			if (receiveEvent != null)
			{
				receiveEvent.Close();
			}
		}
	}
}
