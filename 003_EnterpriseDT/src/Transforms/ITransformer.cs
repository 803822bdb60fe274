/*
 * Contract for checking a byte buffer and producing a transformed byte buffer.
 */
namespace Transforms
{
    internal interface ITransformer
    {
        bool Verify(byte[] data);
        byte[] Transform(byte[] data);
    }
}
