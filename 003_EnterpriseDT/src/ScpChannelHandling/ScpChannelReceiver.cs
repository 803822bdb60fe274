/*
 * Receives events from an SSH channel for an SCP transfer. Incoming data is logged and handed to
 * the attached ScpDataSink, and channel errors are stored on that sink. When the channel closes,
 * the receiver calls the sink's GZAkVbtSne and detaches it. The end flag is set only by MarkEof
 * and not by OnChannelEof, and IsEof reads it under the same lock.
 */
using System.Threading;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp.Ssh;

namespace ScpChannelHandling
{
    internal class ScpChannelReceiver : IScpChannelListener
    {
        private static Logger log;
        private ScpDataSink dataSink;
        private bool eof;
        private SshChannel channel;

        public ScpChannelReceiver(SshChannel session)
        {
			channel = session;
        }

        internal ScpDataSink DataSink()
        {
            return dataSink;
        }
        internal void SetDataSink(ScpDataSink value)
        {
            dataSink = value;
        }

		public string ProtocolName()
        {
            return "SCP";
        }

		public void OnData2(byte[] data, int offset, int length)
        {
            log.Debug("OnData(len=" + length + ")");
            if (dataSink != null)
            {
                dataSink.tssk0MhrUL(data, offset, length);
            }
            else
            {
                log.Warn("Null buffer!");
            }
        }

		internal bool IsEof()
        {
            lock (this)
            {
                // IsEof throws SFTPException instead of returning the flag whenever the channel's
                // A72vJ6YS2 call returns true.
                if (channel.A72vJ6YS2())
                    throw new SFTPException("Connection closed unexpectedly");
                return eof;
            }
        }

		public void OnChannelClosed()
        {
            log.Debug("Channel closed");
            if (dataSink != null)
            {
                dataSink.GZAkVbtSne();
                // With the sink cleared, later data only logs a warning and later errors are no
                // longer stored.
                dataSink = null;
            }
        }

		public void OnChannelEof()
        {
            log.Debug("Channel EOF");
        }

		public void OnExtendedData(int code, byte[] data)
        {
            log.Debug("Extended data received");
        }

		public void MarkEof()
        {
            lock (this)
            {
                eof = true;
            }
        }

		public void OnChannelError(System.Exception ex, string msg)
        {
            log.Error("Received channel error: " + msg);
            if (dataSink != null)
            {
                dataSink.Exception = ex;
            }
        }

		public void OnChannelRequest(byte reqv, byte[] data, int off, int len)
        {
        }

        static ScpChannelReceiver()
        {
			log = Logger.GetLogger("SCPChannelReceiver");
        }
    }
}
