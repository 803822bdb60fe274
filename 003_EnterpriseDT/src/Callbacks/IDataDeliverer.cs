/*
 * Contract for passing a byte buffer together with a key byte buffer to a receiver.
 */
namespace Callbacks
{
    internal interface IDataDeliverer
    {
        void Deliver(byte[] data, byte[] key);
    }
}
