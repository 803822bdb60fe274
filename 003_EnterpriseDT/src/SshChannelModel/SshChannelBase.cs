/*
 * Holds the identifiers, window and options of one SSH channel and builds its outgoing messages.
 * Each message is addressed by the remote channel id and handed to the subclass's SendPacket.
 * Subclasses supply the transport-facing parts: SendPacket, SendBytes, Disconnect and the IsClosed
 * test. Close sends a channel close once, then polls IsClosed until it turns true or the option
 * timeout runs out; on timeout the connection is disconnected.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;
using SshPackets;
using System;
using System.Threading;

namespace SshChannelModel;

internal abstract class SshChannelBase
{
	internal abstract bool IsClosed { get; }

	internal int GetChannelId()
	{
		return ChannelId;
	}

	internal int GetRemoteChannelId()
	{
		return RemoteChannelId;
	}

	internal uint GetRemoteMaxPacket()
	{
		return RemoteMaxPacket;
	}

	internal uint GetLocalWindowSize()
	{
		// The local window size is read from the LocalWindowSize field.
		return LocalWindowSize;
	}

	internal int GetExitStatus()
	{
		return ExitStatus;
	}

	internal void AdjustRemoteWindow(int bytes)
	{
		// Delegates to the shared window object, passing the byte count to be sent.
		window.WaitForWindowSpace(bytes);
	}

	internal void SetError(Exception error = null)
	{
		// Stops the window with an optional error; a null error is passed through unchanged.
		window.StopChannelDataWindow(error);
	}

	internal void SendChannelData(byte[] data, int offset, int length)
	{
		using Ssh2PacketWriter writer = new Ssh2PacketWriter(length);
		writer.WritePacketType(PacketType.SSH_MSG_CHANNEL_DATA);
		writer.WriteInt(RemoteChannelId);
		writer.WriteByteRange(data, offset, length);
		byte[] packet = writer.GetBytes();
		SendPacket(packet);
	}

	internal void SendEof()
	{
		if (!IsClosed)
		{
			Ssh2PacketWriter writer = new Ssh2PacketWriter();
			writer.WritePacketType(PacketType.SSH_MSG_CHANNEL_EOF);
			writer.WriteInt(RemoteChannelId);
			SendPacket(writer.GetBytes());
			log.Debug("Channel " + ChannelId + ": sent SSH_MSG_CHANNEL_EOF");
		}
	}

	internal abstract void SendPacket(byte[] packet);

	internal virtual void Close()
	{
		if (IsClosed)
		{
			log.Debug("Channel " + ChannelId + " already closed");
			return;
		}
		// CloseSent makes a second Close return at once instead of sending another close message.
		if (CloseSent)
		{
			log.Debug("Closed already sent");
			return;
		}
		CloseSent = true;
		SendClose();
		DateTime started = DateTime.Now;
		int checks = 0;
		while (!IsClosed)
		{
			// The channel is polled every 50 ms, and progress is logged on every tenth check,
			// about every half second. For example, with a timeout of 2000 ms the loop gives up
			// after about 40 checks.
			if (checks++ % 10 == 0)
			{
				log.Debug("Waiting for connection to close ...");
			}
			Thread.Sleep(50);
			// Options.Timeout is compared in milliseconds. When it expires, the whole connection
			// is disconnected and the loop is left.
			if ((long)(DateTime.Now - started).TotalMilliseconds > Options.Timeout)
			{
				log.Info("Timed out waiting for close reply");
				Disconnect("Timed out");
				break;
			}
		}
		log.Debug("Channel " + ChannelId + " closed");
	}

	internal void SendClose()
	{
		log.Debug("Closing channel " + ChannelId);
		Ssh2PacketWriter writer = new Ssh2PacketWriter();
		writer.WritePacketType(PacketType.SSH_MSG_CHANNEL_CLOSE);
		writer.WriteInt(RemoteChannelId);
		SendPacket(writer.GetBytes());
		log.Debug("Channel " + ChannelId + ": sent SSH_MSG_CHANNEL_CLOSE");
	}

	internal void SendRequestFailure()
	{
		Ssh2PacketWriter writer = new Ssh2PacketWriter();
		// Writes only the message byte, with no channel id or other payload.
		writer.WriteByte(82);
		SendPacket(writer.GetBytes());
		log.Debug("Channel " + ChannelId + ": sent SSH_MSG_REQUEST_FAILURE");
	}

	internal void SendWindowAdjust(int bytesToAdd)
	{
		Ssh2PacketWriter writer = new Ssh2PacketWriter();
		writer.WritePacketType(PacketType.SSH_MSG_CHANNEL_WINDOW_ADJUST);
		writer.WriteInt(RemoteChannelId);
		writer.WriteInt(bytesToAdd);
		SendPacket(writer.GetBytes());
		log.Debug("Channel " + ChannelId + ": sent SSH_MSG_CHANNEL_WINDOW_ADJUST");
	}

	internal void SendEnvironment(string name, string value)
	{
		Ssh2PacketWriter writer = new Ssh2PacketWriter();
		writer.WritePacketType(PacketType.SSH_MSG_CHANNEL_REQUEST);
		writer.WriteInt(RemoteChannelId);
		writer.WriteString("env");
		// No reply is requested for env, unlike SendBreak, which asks for one.
		writer.WriteBool(false);
		writer.WriteString(name);
		writer.WriteString(value);
		SendPacket(writer.GetBytes());
		log.Debug("Channel " + ChannelId + ": sent SSH_MSG_CHANNEL_REQUEST (env)");
	}

	internal void SendBreak(int breakLength)
	{
		Ssh2PacketWriter writer = new Ssh2PacketWriter();
		writer.WritePacketType(PacketType.SSH_MSG_CHANNEL_REQUEST);
		writer.WriteInt(RemoteChannelId);
		writer.WriteString("break");
		writer.WriteBool(true);
		writer.WriteInt(breakLength);
		SendPacket(writer.GetBytes());
		log.Debug("Channel " + ChannelId + ": sent SSH_MSG_CHANNEL_REQUEST (break)");
	}

	internal abstract void SendBytes(byte[] data);

	internal abstract void Disconnect(string msg);

	internal abstract void SendBytes(byte[] data, int offset, int count);

	private EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("SSHChannel");

	protected int ChannelId;

	protected int RemoteChannelId;

	protected uint RemoteMaxPacket;

	protected uint LocalMaxPacket;

	protected int ExitStatus;

	protected bool EofReceived;

	protected ChannelData.ChannelDataWindow window = new ChannelData.ChannelDataWindow();

	protected uint LocalWindowSize = 131072u;

	protected SshOptions.ChannelOptions Options;

	protected bool CloseSent;

	protected bool EofSent;

	protected SshChannelBase(int channelId, SshOptions.ChannelOptions options)
	{
		ChannelId = channelId;
		Options = options;
	}
}
