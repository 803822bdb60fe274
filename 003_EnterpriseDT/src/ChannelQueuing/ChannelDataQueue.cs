/*
 * Holds ChannelDataPacket items in arrival order for a consumer and passes the channel's error and
 * close notices on through the event-source base class. Enqueue adds under a lock and raises the
 * data-available notice. Dequeue takes the oldest packet under the same lock and resets
 * AutoResetSignal once the list is empty.
 */
using System;
using System.Threading;
using System.Collections;

namespace ChannelQueuing
{
    internal class ChannelDataQueue : ChannelEventSourceBase, IChannelDataSink, IBaseHandler
    {
        internal ArrayList packets;

		internal ChannelDataQueue()
        {
			packets = new ArrayList();
        }

		public void Enqueue(ChannelDataPacket item)
        {
            lock (this)
            {
                packets.Add(item);
                if (packets.Count > 0)
                    NotifyDataAvailable();
            }
        }

		public void OnError(Exception ex, string name)
        {
            NotifyError(name);
        }

		public void OnClosed()
        {
            NotifyClosed();
        }

		public bool HasPackets()
        {
            return packets.Count > 0;
        }

		public ChannelDataPacket Dequeue()
        {
            ChannelDataPacket item;
            lock (this)
            {
                // An empty queue returns null at once instead of waiting for data.
                if (packets.Count == 0)
                    return null;
                item = (ChannelDataPacket)packets[0];
                packets.RemoveAt(0);
                if (packets.Count == 0)
                    AutoResetSignal.Reset();
                return item;
            }
        }
    }
}
