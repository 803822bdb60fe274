/*
 * Receives SCP channel events and passes them to an IDataSink: data goes to HandleData, errors to
 * HandleError, and closing the channel closes and drops the sink. End of data is tracked by a flag
 * set only through SetEofReceived and read by IsEndOfData, both under a lock on the instance.
 */
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Util.Debug;
namespace ScpReceiver
{
	/// <summary>
	/// SCP Channel Layer Receiver
	/// </summary>
    internal class ScpChannelReceiver: ChannelReceiverBase
    {
        static private Logger log=Logger.GetLogger("SCPChannelReceiver");
        /// <summary>
        /// The handler that will handle the received data.
        /// </summary>
        private IDataSink handler;
        private bool eof=false;
        private ISshSession conn;

        public ScpChannelReceiver(ISshSession conn)
        {
            this.conn = conn;
        }

        internal IDataSink GetDataSink()
        {
            return handler;
        }

        internal void SetDataSink(IDataSink handler)
        {
            this.handler = handler;
        }

        public string GetProtocolName()
        {
            return "SCP";
        }

        /// <summary>
        /// Data arriving before a sink is set, or after the channel has closed, is logged and
        /// dropped.
        /// </summary>
        public void OnData2(byte[] l5_data,int pos,int len) 
        {
            log.Debug("OnData(len=" + len + ")");
            if(handler!=null)
                handler.HandleData(l5_data,pos,len);
            else log.Warn("Null buffer!");
        }

        internal bool IsEndOfData()
        {
            lock(this) 
            {
                // Throws whenever the session is closed, even if eof is already set, so a dropped
                // connection surfaces as an error to a polling caller.
                if(conn.IsClosed())throw new SFTPException("Connection closed unexpectedly");
                return eof;
            }
        }

        public void OnChannelClosed() 
        {
            log.Debug("Channel closed");
            if(handler!=null)
            {
                handler.Close();
                // Clearing the sink after Close means later data and errors are dropped and Close
                // is not repeated.
                handler=null;
            }
        }

        public void OnEof() 
        {
            // Only logs; the eof flag is not changed here.
            log.Debug("Channel EOF");
        }

        public void OnExtendedData(int type,byte[] data) 
        {
            log.Debug("Extended data received");
        }
        
        public void SetEofReceived() 
        {
            lock(this) 
            {
                eof=true;
            }
        }
        
        public void OnChannelError(Exception error,string reason) 
        {
            log.Error("Received channel error: "+reason);
            if(handler!=null)handler.HandleError(error);
        }
        
        public void OnChannelMessage(byte type, byte[] packet, int offset, int length)
        {
        }
    }
}
