/*
 * Listener contract that adds notification delivery to the close and error callbacks it inherits.
 */
using Listeners;
using Notifications;

namespace Events
{
    internal interface INotificationSink : IConnectionListener
    {
        void OnNotified(NotificationData notification);
    }
}
