using System;
using System.Security.Cryptography;

namespace App.Hashing {
    /// <summary>
    /// Serves as the abstract class that all Hash algorithms must inherit from
    /// </summary>
    internal abstract class HashAlgorithmBase : HashAlgorithm {
        /// <summary>
        /// Constructor. Sets the hash size to 160 bits.
        /// </summary>
        protected HashAlgorithmBase() {
            // HashSize reports this value, so a subclass producing a different digest length must
            // overwrite it.
            HashSizeValue = 160;
        }

        /// <summary>
        /// Constructs an instance of a RIPEMD160 hash algorithm.
        /// </summary>
        /// <returns>A RIPEMD160 hash algorithm object.</returns>
        public static HashAlgorithmBase CreateRipemd160()
        {
            // Can still return null if construction fails, because Create swallows every
            // exception.
            return Create("RIPEMD160");
        }

        /// <summary>
        /// Constructs an instance of the specified hash algorithm.
        /// </summary>
        /// <returns>A hash algorithm object.</returns>
        public static HashAlgorithmBase Create(string algorithmName){
			
            try{		
				// Matching ignores case, so "ripemd160" and "Ripemd" both match; a null name
				// throws inside the try and yields null.
				if (algorithmName.ToUpper() == "RIPEMD160" || algorithmName.ToUpper() == "RIPEMD" || algorithmName.ToLower() == "enterprisedt.mentalis.security.cryptography.ripemd160") 
				{
					return new App.Ripemd.Ripemd160Managed();
				}
			}
			catch{}

			// Any other name, and any failure above, returns null rather than throwing, so callers
			// must check for null.
			return null;
		}
	} // HashAlgorithmBase
} // App.Hashing
