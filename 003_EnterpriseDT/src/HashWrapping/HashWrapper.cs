/*
 * Wraps a HashAlgorithm that subclasses must set. It offers one-shot hashing, or incremental
 * hashing by calling Reset, then UpdateHash any number of times, then TransformFinalBlock.
 */
namespace HashWrapping;
using System.Security.Cryptography;

internal abstract class HashWrapper
{
       protected HashAlgorithm hashAlgorithm;

       public abstract int Size
       {
               get;
       }

       public virtual byte[] ComputeHash(byte[] data)
       {
               // Resetting first keeps bytes fed by an earlier UpdateHash out of this result.
               hashAlgorithm.Initialize();
               return hashAlgorithm.ComputeHash(data);
       }

       public void Reset()
       {
               hashAlgorithm.Initialize();
       }

       public void UpdateHash(byte[] data, int offset, int count)
       {
               // The output buffer is the input itself, so TransformBlock copies each block onto
               // itself and leaves data unchanged.
               hashAlgorithm.TransformBlock(data, offset, count, data, offset);
       }

       public virtual byte[] TransformFinalBlock(byte[] data, int offset, int count)
       {
               hashAlgorithm.TransformFinalBlock(data, offset, count);
               return hashAlgorithm.Hash;
       }
}
