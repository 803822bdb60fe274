/*
 * Connection states valued zero through four, from Idle to Closed.
 */
namespace StatusCodes
{
    internal enum StateCode
    {
        Idle = 0,
        Connecting = 1,
        Connected = 2,
        Closing = 3,
        Closed = 4,
    }
}
