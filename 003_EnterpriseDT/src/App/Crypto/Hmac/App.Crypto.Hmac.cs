namespace App.Crypto.Hmac {
    using System;
    using System.Runtime;
    using System.Security;
    using System.Security.Cryptography;
    using HashAlgorithmTypes;

    /// <summary>
    /// Keyed MAC built on MD5 or SHA-1 with padding.
    /// </summary>
    sealed class HmacHashAlgorithm : KeyedHashAlgorithm {
        private HashAlgorithm hashAlgorithm;
        private bool disposed = false;
        private int padLength;
        
        /// <summary>
        /// Creates an HMAC.
        /// </summary>
        /// <param name="hash">hash algorithm</param>
        public HmacHashAlgorithm(
                    HashAlgorithmType hash) : 
                        this(hash, new byte[0]) {
        }

        /// <summary>
        /// Creates an HMAC
        /// </summary>
        /// <param name="hashType">name of hash algorithm</param>
        /// <param name="rgbKey">secret key</param>
        public HmacHashAlgorithm(
                    HashAlgorithmType hashType,
                    byte[] rgbKey) {
            if (rgbKey == null)
                throw new ArgumentNullException();

            if (hashType == HashAlgorithmType.MD5) {
                hashAlgorithm = new MD5CryptoServiceProvider();
                // Pad lengths are 48 bytes for MD5 and 40 for SHA-1. The MAC is H(key, 0x5C pad,
                // H(data, key, 0x36 pad)).
                padLength = 48;
            }
            else {
                hashAlgorithm = new SHA1CryptoServiceProvider();
                padLength = 40;
            }

            // The key is cloned so later changes to the caller's array do not alter the MAC.
            KeyValue = (byte[])rgbKey.Clone();
            disposed = false;
            // Only this constructor calls Initialize; the next one uses the supplied hash in
            // whatever state it is in.
            Initialize();
        }

        /// <summary>
        /// Creates an HMAC using the supplied hash algorithm, hash type and key
        /// </summary>
        /// <param name="hashType">the type of hash</param>
        /// <param name="hash">the hash algorithm to use</param>
        /// <param name="rgbKey">the key</param>
        public HmacHashAlgorithm(
                    HashAlgorithmType hashType, 
                    HashAlgorithm hash,
                    byte[] rgbKey) {
            if (rgbKey == null)
                throw new ArgumentNullException();
            
            if (hashType == HashAlgorithmType.MD5)
                padLength = 48;
            else
                padLength = 40;
            
            // The supplied hash becomes owned here: Dispose and the finalizer clear it.
            hashAlgorithm = hash;
            KeyValue = (byte[])rgbKey.Clone();
            disposed = false;
        }

        /// <summary>
        /// Initialize this class with current settings. Better to
        /// use the constructor as that handles more parameters.
        /// </summary>
        public override void Initialize() {
            if (disposed)
                throw new ObjectDisposedException(this.GetType().FullName);

            hashAlgorithm.Initialize();
            State = 0;
        }

        /// <summary>
        /// Compute the MAC from the supplied data
        /// </summary>
        /// <param name="array">input array</param>
        /// <param name="offset">offset byte in input array</param>
        /// <param name="count">number of bytes to process</param>
        protected override void HashCore(byte[] array, int offset, int count) {
            if (disposed)
                throw new ObjectDisposedException(this.GetType().FullName);

            // Data feeds only the inner hash; output goes back into the same array region, so the
            // input is unchanged.
            hashAlgorithm.TransformBlock(array, offset, count, array, offset);
        }

        /// <summary>
        /// Wrap up the hash
        /// </summary>
        /// <returns>Byte array containing MAC</returns>
        protected override byte[] HashFinal() {
            if (disposed)
                throw new ObjectDisposedException(this.GetType().FullName);

            // The key follows all data in the inner hash, then 0x36 pad bytes close it. With MD5,
            // 10 data bytes and a 16-byte key give 74 inner bytes.
            hashAlgorithm.TransformBlock(KeyValue, 0, KeyValue.Length, 
                KeyValue, 0);

            byte[] mar2 = new byte[padLength];
            int i;
            for (i=0; i<mar2.Length; i++) {
                mar2[i] = 0x36;
            }

            hashAlgorithm.TransformFinalBlock(mar2, 0, mar2.Length);
            byte[] test1 = hashAlgorithm.Hash;
            for (i=0; i<mar2.Length; i++) {
                mar2[i] = 0x5C;
            }

            // The inner result is already copied into test1, so the hash can be reset for the
            // outer pass.
            hashAlgorithm.Initialize();
            hashAlgorithm.TransformBlock(Key, 0, Key.Length, Key, 0);
            hashAlgorithm.TransformBlock(mar2, 0, mar2.Length, mar2, 0);
            hashAlgorithm.TransformFinalBlock(test1, 0, test1.Length);

            return hashAlgorithm.Hash;
        }

        /// <value>
        /// Gets the hash value
        /// </value>
        public override int HashSize {
            // Reported in bits: 128 for MD5 and 160 for SHA-1.
            get {return hashAlgorithm.HashSize;}
        }

        /// <summary>
        /// Dispose of any managed resources
        /// </summary>
        protected override void Dispose(bool disposing) {
            // After this, Initialize, HashCore and HashFinal throw ObjectDisposedException.
            base.Dispose(disposing);
            disposed = true;
            hashAlgorithm.Clear();
            
            try {
                GC.SuppressFinalize(this);
            }
            catch {}
        }

        /// <summary>
        /// Destructor
        /// </summary>
        ~HmacHashAlgorithm() {
            // Only the hash object is cleared here; it may be null if a constructor threw before
            // setting it.
            if (hashAlgorithm != null)
                hashAlgorithm.Clear();
        }
    }
}
