/*
 * Returns random ints by seeding a new System.Random with four bytes from the cryptographic
 * generator on every range request.
 */
namespace Randomness
{
    using Randomization;
    using System;
    using System.Security.Cryptography;
    
    internal class SecureRandom2
    {
        private readonly RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider();

        public int GenerateSeed()
        {
            var bytes = new byte[4];

            rng.GetBytes(bytes);

            return BitConverter.ToInt32(bytes, 0);
        }

        public int NextBelow(int maxValue)
        {
            return NextInRange(0, maxValue);
        }

        public int NextInRange(int minValue, int maxValue)
        {
            var random = new Random(GenerateSeed());
            // The upper bound is exclusive, and Next throws when minValue exceeds maxValue.
            return random.Next(minValue, maxValue);
        }
    }
}
