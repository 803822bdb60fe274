/*
 * Holds five MpInteger values named as DSA key parameters and builds them from an SshPacketReader.
 * ReadDsaParameters drives the reader through a fixed call sequence, wraps each returned byte
 * array in an MpInteger and passes them to the constructor; the getters then just return the
 * stored values.
 */
using System;
using Kb9oMJZANrY52AJ8cXY;
using YkhqPuRAliSUgg1JyPZ;

namespace KeyBlobs
{
    internal class DsaParameters
    {
        public DsaParameters(MpInteger p, MpInteger q, MpInteger g, MpInteger x, MpInteger y)
        {
            prime = p;
            subPrime = q;
            generator = g;
            privateValue = x;
            publicValue = y;
        }

        public MpInteger GetGenerator()
        {
            return generator;
        }

        public MpInteger GetPrime()
        {
            return prime;
        }

        public MpInteger GetSubPrime()
        {
            return subPrime;
        }

        public MpInteger GetPrivateValue()
        {
            return privateValue;
        }

        public MpInteger GetPublicValue()
        {
            return publicValue;
        }

        /// <summary>
        /// The call order is fixed: WOgxAig5e(48) and m3G1CZWNy once, then WOgxAig5e(2) before each
        /// G26HuNIV6, and the first G26HuNIV6 result is discarded. Values are read as p, q, g, y,
        /// x, but the constructor takes x before y, so reordering either side swaps the private and
        /// public values.
        /// </summary>
        public static DsaParameters ReadDsaParameters(SshPacketReader reader)
        {
            reader.WOgxAig5e(48);
            reader.m3G1CZWNy();
            reader.WOgxAig5e(2);
            reader.G26HuNIV6();
            reader.WOgxAig5e(2);
            System.Byte[] p = reader.G26HuNIV6();
            reader.WOgxAig5e(2);
            System.Byte[] q = reader.G26HuNIV6();
            reader.WOgxAig5e(2);
            System.Byte[] g = reader.G26HuNIV6();
            reader.WOgxAig5e(2);
            System.Byte[] y = reader.G26HuNIV6();
            reader.WOgxAig5e(2);
            System.Byte[] x = reader.G26HuNIV6();
            DsaParameters result = new DsaParameters(new MpInteger(p), new MpInteger(q), new MpInteger(g), new MpInteger(x), new MpInteger(y));
            return result;
        }

        private MpInteger prime;
        private MpInteger subPrime;
        private MpInteger generator;
        private MpInteger privateValue;
        private MpInteger publicValue;
    }
}
