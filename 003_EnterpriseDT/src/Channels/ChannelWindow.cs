using EnterpriseDT.Util.Debug;

using System.Runtime.CompilerServices;
using System.Threading;

namespace Channels
{
    /// <summary>
    /// Represents a sliding window capability
    /// used for channels.
    /// 
    /// A mutex on a sshchannel is required to
    /// ensure that the remote window size
    /// is not altered accidentally (which can
    /// be checked using GetRemoteWindow).
    /// </summary>
    internal class ChannelWindow
    {
        /// <summary>
        /// The window size of the remote site.
        /// This should never be less than 0.
        /// </summary>
        private int remoteWindow;

        /// <summary>
        /// All instances share one logger, so window messages from every channel interleave in a
        /// single log stream.
        /// </summary>
        private static Logger log = Logger.GetLogger("ChannelDataWindow");

        [MethodImpl(MethodImplOptions.Synchronized)]
        internal int GetRemoteWindow()
        {
            return remoteWindow;
        }

		[MethodImpl(MethodImplOptions.Synchronized)]
        internal void SetRemoteWindow(int b)
        {
            remoteWindow = b;
            log.Debug("Remote window size set to " + remoteWindow);
        }

        /// <summary>
        /// Blocks until space is available.
        /// </summary>
        internal void ConsumeWindow(int b)
        {
            // The lock is dropped while waiting so that IncreaseWindow, which is synchronized on
            // the same object, can add space; holding it would stall forever.
            System.Threading.Monitor.Enter(this);
            if (remoteWindow < b)
            {
                while (remoteWindow < b)
                {
                    Monitor.Exit(this);
                    log.Debug("Waiting for window space to be increased");
                    // Polls every 50 ms rather than waiting on a signal, so a wait can run up to
                    // 50 ms past the point where space arrives.
                    Thread.Sleep(50);
                    Monitor.Enter(this);
                }
            }
            // The check and the subtraction run under one lock, so two writers cannot both claim
            // the same space.
            remoteWindow -= b;
            log.Debug("Remote window size decreased to " + remoteWindow);
            Monitor.Exit(this);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        internal void IncreaseWindow(int b)
        {
            this.remoteWindow += b;
            log.Debug("Increased window space by " + b + " to " + remoteWindow);
        }
    }
}
