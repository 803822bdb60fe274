/*
 * Declares a single operation that accepts a BigInteger value to write.
 */
namespace BigIntegerWriters
{
    internal interface IBigIntegerWriter
    {
        void Write(EnterpriseDT.Util.BigInteger val);
    }
    
}
