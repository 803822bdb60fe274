/*
 * Describes one cipher suite by its algorithm id, key exchange, cipher and MAC types, key, IV,
 * block and digest sizes, hash and export flag. Instances are set once through the constructor,
 * and consumers read the public fields directly.
 */
using System;

using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Mentalis.Security.Ssl.Shared;

namespace CipherSuites
{
    internal struct CipherSuiteInfo
    {
        public SslAlgorithms Algorithm;
        /// <summary>
        /// Holds the type itself rather than an instance, so each user creates its own cipher
        /// object from it.
        /// </summary>
        public Type CipherType;
        public int KeySize;
        public int IvSize;
        public int BlockSize;
        public Type MacType;
        public int DigestSize;
        public bool Exportable;
        public HashType HashAlgorithm;
        public KeyExchangeAlgorithm KeyExchange;

        /// <summary>
        /// The parameters come in a different order from the fields: key exchange is second, and
        /// the hash comes before the digest size, so positional calls must follow this order.
        /// </summary>
        public CipherSuiteInfo(SslAlgorithms algorithm, KeyExchangeAlgorithm keyExchange, Type cipherType, int keySize, int ivSize, int blockSize, Type macType, HashType hashAlgorithm, int digestSize, bool exportable)
        {
            KeyExchange = keyExchange;
            Algorithm = algorithm;
            CipherType = cipherType;
            KeySize = keySize;
            IvSize = ivSize;
            BlockSize = blockSize;
            MacType = macType;
            HashAlgorithm = hashAlgorithm;
            DigestSize = digestSize;
            Exportable = exportable;
        }
    }
}
