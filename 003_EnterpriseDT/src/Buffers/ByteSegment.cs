namespace Buffers
{
    internal class ByteSegment
    {
        internal byte[] Data;
        internal int Length;
        /// <summary>
        /// Keeps the caller's array reference, not a copy, alongside the given length.
        /// </summary>
        internal ByteSegment(byte[] data, int length)
        {
            Data = data;
            Length = length;
        }
    }
}
