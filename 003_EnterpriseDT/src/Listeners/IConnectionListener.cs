/*
 * Callback contract for a connection that closes or fails with an exception and a message.
 */
using System;

namespace Listeners
{
    internal interface IConnectionListener
    {
        void OnClosed();
        void OnError(Exception exception, string message);
    }
}
