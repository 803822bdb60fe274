namespace SftpChannel;

using GhhGdiKMrhBeYFytJ3;
using hxnZn3snWNCDhElsJl8;
using ETZpDkggcq5pUONjmeK;
using MQKrAYCDZQWGpdd2jxr;
using TnrRE3sVAppYLs9f7va;
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Util.Debug;
using EpdVrJC2gQoRljBZbUK;
using rOnEb5sHbovlyUxBqyA;

/// <summary>
/// A wrapper for incoming SFTP messages to the client.
/// </summary>
internal class SftpChannelReceiver : ChannelBase, IChannelEvents, ISftpMessageProcessor
{
    /// <summary>
    /// The logger. </summary>
    private static Logger log = Logger.GetLogger("SFTPChannelReceiver");

    /// <summary>
    /// True if EOF has been received.
    /// </summary>
    private bool eofReceived;

    /// <summary>
    /// SFTP object </summary>
    private SftpSession session;

    /// <summary>
    /// The handler for received channel data
    /// </summary>
    private ChannelDataHandler dataHandler;

    /// <summary>
    /// Receives processed messages, errors and exit status.
    /// </summary>
    private ChannelCallbacks callbacks;
    /// <summary>
    /// dataHandler is built with this receiver, so data is routed back through ParseMessage and
    /// ProcessMessage.
    /// </summary>
    internal SftpChannelReceiver(ChannelCallbacks lio)
    {
        this.dataHandler = new ChannelDataHandler(this);
        this.callbacks = lio;
    }

    public string ProtocolName()
    {
        return "SFTP";
    }

    /// <summary>
    /// If all EOF's have been received this will return true. Otherwise false.
    /// </summary>
    /// <returns> True if all EOFs are received, false otherwise </returns>
    internal bool EofReceived()
    {
        // Locks to match MarkEof, which may run on the receiving thread.
        lock (this)
        {
            // A closed channel is reported as an exception rather than as "no EOF yet".
            if (IsClosed()) throw new SFTPException("Channel closed unexpectedly");
            return eofReceived;
        }
    }

    /// <summary>
    /// Sets the SFTP object
    /// </summary>
    /// <value>The SFTP object.</value>
    internal SftpSession Session
    {
        set
        {
            session = value;
        }
    }

    public SFTPMessage ParseMessage(byte[] buf)
    {
        // Parsing needs the session, so Session must be set before any data arrives.
        return SftpMessageParsing.SftpMessageFactory.Create(buf, session.iKuxsQJJT3());
    }

    public SFTPMessage ParseMessage(byte[] buf, int off, int len)
    {
        return SftpMessageParsing.SftpMessageFactory.Create(buf, off, len, session.iKuxsQJJT3());
    }

    public void ProcessMessage(SFTPMessage msg)
    {
        callbacks.OnMessageReceived(msg);
    }

    public override void OnError(System.Exception e, string reason)
    {
        // The base class handles the error first. The callbacks are told next, and the session is
        // cleaned up last.
        base.OnError(e, reason);
        callbacks.OnError(e);
        // cleanup resources
        session.Cleanup();
    }

    /// <summary>
    /// Called to signal the end of this channel.   All other IO has been received
    /// </summary>
    public void OnChannelClosed()
    {
        log.Debug("Channel closed");
        // Session cleanup happens before the session is notified with an empty string.
        session.Cleanup();
        session.obKxPh1ODG().OBCUxMLnixQ("");
    }

    public override void OnExitStatus(int p, string dr)
    {
        base.OnExitStatus(p, dr);
        callbacks.OnExitStatus(new ExitStatusEventArgs(p, dr));
    }

    public void OnChannelEof()
    {
        // On EOF the flag is recorded; the session stays open.
        MarkEof();
        log.Debug("Channel EOF");
    }

    /// <summary>
    /// Passes received channel data to the data handler
    /// </summary>
    public void OnData(byte[] data, int off, int length)
    {
        dataHandler.HandleData(data, off, length);
    }

    public void OnExtendedData(int pt, byte[] dt)
    {
        log.Debug("Extended data received");
    }

    public void MarkEof()
    {
        lock (this)
        {
            // Set under the lock that EofReceived also takes.
            eofReceived = true;
        }
    }

    public void OnChannelError(System.Exception cause, string error)
    {
        log.Error("Received channel error: " + error);
    }
    /// <summary>
    /// Unhandled message types are ignored without logging.
    /// </summary>
    public void OnUnhandledMessage(byte type, byte[] recepient_chanel, int windowSize, int packetSize)
    {

    }

}
