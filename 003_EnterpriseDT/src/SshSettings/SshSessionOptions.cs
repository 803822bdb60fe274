/*
 * Collects the settings for one SSH session: algorithm preference lists, authentication
 * credentials, terminal geometry, window and packet sizes, compression, keep-alive and a random
 * source. The constructor fills in defaults. Each Get/Set pair reads or replaces one field, and
 * SetKeepAlive is the only setter that changes its input. Clone yields a new instance carrying
 * every field. Randomness comes from the nested CryptoRandom, which overrides Random's sampling
 * methods so that callers holding a plain Random draw from a cryptographic generator.
 */
using System;

namespace SshSettings
{
    internal class SshSessionOptions : System.ICloneable
    {
        /// <summary>
        /// The defaults are password authentication, a vt100 80x25 terminal, the listed algorithm
        /// preferences, window size 131071, packet size 65535 and compression on.
        /// </summary>
        public SshSessionOptions()
        {
            // Each instance gets a fresh CryptoRandom; Clone replaces it with the source's random,
            // so clones share one generator.
            this.random = new CryptoRandom();
            this.authenticationType = EnterpriseDT.Net.Ssh.AuthenticationType.Password;
            this.terminalType = "vt100";
            this.terminalWidth = 80;
            this.terminalHeight = 25;
            this.cipherAlgorithms = new EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[]
            {
                EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES128,
                EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES192,
                EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES256,
                EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.Blowfish,
                EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.TripleDES
            };
            // The first entry is the enum's default value rather than a named member; the
            // compression and MAC lists follow the same pattern.
            this.publicKeyAlgorithms = new EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[]
            {
                default(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm), EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.RSA
            };
            this.compressionAlgorithms = new EnterpriseDT.Net.Ssh.Tallelio.SSHC.CompressionAlgorithm[]
            {
                default(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CompressionAlgorithm), EnterpriseDT.Net.Ssh.Tallelio.SSHC.CompressionAlgorithm.Zlib
            };
            this.macAlgorithms = new EnterpriseDT.Net.Ssh.Tallelio.SSHC.MACAlgorithm[]
            {
                default(EnterpriseDT.Net.Ssh.Tallelio.SSHC.MACAlgorithm), EnterpriseDT.Net.Ssh.Tallelio.SSHC.MACAlgorithm.HMACMD5
            };
            this.windowSize = 131071;
            this.packetSize = 65535;
            this.compression = true;
            // Field initializers run before this body, so keepAlive's initial -1 is overwritten
            // here, and a new instance reports 0 until SetKeepAlive is called.
            this.keepAlive = 0;
        }

        /// <summary>
        /// Returns the stored array itself, so element changes are seen by this instance and by any
        /// clone that shares the array.
        /// </summary>
        public EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[] GetCipherAlgorithms()
        {
            return cipherAlgorithms;
        }

        public void SetCipherAlgorithms(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[] b)
        {
            cipherAlgorithms = b;
        }

        public EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[] GetPublicKeyAlgorithms()
        {
            return publicKeyAlgorithms;
        }

        public void SetPublicKeyAlgorithms(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[] b)
        {
            publicKeyAlgorithms = b;
        }

        public EnterpriseDT.Net.Ssh.Tallelio.SSHC.CompressionAlgorithm[] GetCompressionAlgorithms()
        {
            return compressionAlgorithms;
        }

        public void SetCompressionAlgorithms(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CompressionAlgorithm[] b)
        {
            compressionAlgorithms = b;
        }

        public EnterpriseDT.Net.Ssh.Tallelio.SSHC.MACAlgorithm[] GetMacAlgorithms()
        {
            return macAlgorithms;
        }

        public void SetMacAlgorithms(EnterpriseDT.Net.Ssh.Tallelio.SSHC.MACAlgorithm[] b)
        {
            macAlgorithms = b;
        }

        public EnterpriseDT.Net.Ssh.AuthenticationType GetAuthenticationType()
        {
            return authenticationType;
        }

        public void SetAuthenticationType(EnterpriseDT.Net.Ssh.AuthenticationType b)
        {
            authenticationType = b;
        }

        public System.String GetHost()
        {
            return host;
        }

        public void SetHost(System.String b)
        {
            host = b;
        }

        public System.String GetUserName()
        {
            return userName;
        }

        public void SetUserName(System.String b)
        {
            userName = b;
        }

        public System.String GetPassword()
        {
            return password;
        }

        public void SetPassword(System.String b)
        {
            password = b;
        }

        public System.String GetPassphrase()
        {
            return passphrase;
        }

        public void SetPassphrase(System.String b)
        {
            passphrase = b;
        }

        public System.Byte[] GetPrivateKey()
        {
            return privateKey;
        }

        /// <summary>
        /// Keeps the caller's array reference, so later changes to that array show through
        /// GetPrivateKey and in clones.
        /// </summary>
        public void SetPrivateKey(System.Byte[] b)
        {
            privateKey = b;
        }

        public bs.SshIdentity GetIdentity()
        {
            return identity;
        }

        public void SetIdentity(bs.SshIdentity b)
        {
            identity = b;
        }

        internal System.Int32 GetKeepAlive()
        {
            return keepAlive;
        }

        /// <summary>
        /// Any value at or below zero is stored as -1, so SetKeepAlive(0) followed by
        /// GetKeepAlive() returns -1; positive values are kept as given.
        /// </summary>
        internal void SetKeepAlive(System.Int32 b)
        {
            if (b <= 0)
            {
                keepAlive = -1;
                return;
            }
            keepAlive = b;
        }

        public System.String GetTerminalType()
        {
            return terminalType;
        }

        public void SetTerminalType(System.String b)
        {
            terminalType = b;
        }

        public System.Int32 GetTerminalWidth()
        {
            return terminalWidth;
        }

        public void SetTerminalWidth(System.Int32 b)
        {
            terminalWidth = b;
        }

        public System.Int32 GetTerminalHeight()
        {
            return terminalHeight;
        }

        public void SetTerminalHeight(System.Int32 b)
        {
            terminalHeight = b;
        }

        public System.Int32 GetTerminalWidthPixels()
        {
            return terminalWidthPixels;
        }

        public void SetTerminalWidthPixels(System.Int32 b)
        {
            terminalWidthPixels = b;
        }

        public System.Int32 GetTerminalHeightPixels()
        {
            return terminalHeightPixels;
        }

        public void SetTerminalHeightPixels(System.Int32 b)
        {
            terminalHeightPixels = b;
        }

        public System.Random GetRandom()
        {
            return random;
        }

        public void SetRandom(System.Random b)
        {
            random = b;
        }

        public System.Boolean GetCompression()
        {
            return compression;
        }

        public void SetCompression(System.Boolean b)
        {
            compression = b;
        }

        public System.Int32 GetWindowSize()
        {
            return windowSize;
        }

        public void SetWindowSize(System.Int32 b)
        {
            windowSize = b;
        }

        public System.Int32 GetPacketSize()
        {
            return packetSize;
        }

        public void SetPacketSize(System.Int32 b)
        {
            packetSize = b;
        }

        /// <summary>
        /// Copies every field into a new instance. The copy is shallow: the algorithm arrays,
        /// privateKey and random are reference types, so the original and the clone share them.
        /// Strings and value fields cannot be changed through the other object.
        /// </summary>
        public System.Object Clone()
        {
            SshSessionOptions b;
            b = new SshSessionOptions();
            b.authenticationType = authenticationType;
            b.cipherAlgorithms = cipherAlgorithms;
            b.terminalHeight = terminalHeight;
            b.publicKeyAlgorithms = publicKeyAlgorithms;
            b.compressionAlgorithms = compressionAlgorithms;
            b.macAlgorithms = macAlgorithms;
            b.passphrase = passphrase;
            b.privateKey = privateKey;
            b.identity = identity;
            b.packetSize = packetSize;
            b.userName = userName;
            b.password = password;
            b.random = random;
            b.terminalType = terminalType;
            b.host = host;
            b.terminalWidth = terminalWidth;
            b.terminalWidthPixels = terminalWidthPixels;
            b.terminalHeightPixels = terminalHeightPixels;
            b.windowSize = windowSize;
            b.compression = compression;
            b.keepAlive = keepAlive;
            return b;
        }

        private EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[] cipherAlgorithms;
        private EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[] publicKeyAlgorithms;
        private EnterpriseDT.Net.Ssh.Tallelio.SSHC.CompressionAlgorithm[] compressionAlgorithms;
        private EnterpriseDT.Net.Ssh.Tallelio.SSHC.MACAlgorithm[] macAlgorithms;
        private EnterpriseDT.Net.Ssh.AuthenticationType authenticationType;
        private System.String host;
        private System.String userName;
        private System.String password;
        private System.String passphrase;
        private System.Byte[] privateKey;
        private bs.SshIdentity identity;
        private System.String terminalType;
        private System.Int32 terminalWidth;
        private System.Int32 terminalHeight;
        private System.Int32 terminalWidthPixels;
        private System.Int32 terminalHeightPixels;
        private System.Random random;
        private System.Boolean compression;
        private System.Int32 windowSize;
        private System.Int32 packetSize;
        private System.Int32 keepAlive = -1;

        /// <summary>
        /// Adapts a cryptographic RandomNumberGenerator to the System.Random API, so code that
        /// expects a Random draws from it.
        /// </summary>
        private sealed class CryptoRandom : System.Random
        {
            /// <summary>
            /// Each instance owns one generator, and every call locks on it, so concurrent users of
            /// a shared instance take turns in GetBytes.
            /// </summary>
            private readonly System.Security.Cryptography.RandomNumberGenerator rng = System.Security.Cryptography.RandomNumberGenerator.Create();

            /// <summary>
            /// Builds a 64-bit value from 8 generator bytes in BitConverter's platform byte order;
            /// every value is equally likely.
            /// </summary>
            private ulong NextUInt64()
            {
                byte[] buf = new byte[8];
                lock (rng) rng.GetBytes(buf);
                return BitConverter.ToUInt64(buf, 0);
            }

            /// <summary>
            /// Keeps the top 53 bits and scales them by 2^-53, giving a double in [0, 1) in which
            /// every step is exactly representable. For example, all bits set yields 1 - 2^-53,
            /// never 1.0.
            /// </summary>
            protected override double Sample()
            {
                return (NextUInt64() >> 11) * (1.0 / (1UL << 53));
            }

            public override double NextDouble()
            {
                return Sample();
            }

            /// <summary>
            /// Delegates with an exclusive upper bound, so the result lies in [0, int.MaxValue), as
            /// Random.Next() requires.
            /// </summary>
            public override int Next()
            {
                return Next(0, int.MaxValue);
            }

            /// <summary>
            /// A negative maxValue makes minValue 0 exceed it, so the call throws
            /// ArgumentOutOfRangeException naming minValue.
            /// </summary>
            public override int Next(int maxValue)
            {
                return Next(0, maxValue);
            }

            /// <summary>
            /// Draws from [minValue, maxValue) by rejection sampling. limit is the largest multiple
            /// of range that does not exceed ulong.MaxValue, and draws at or above it are retried
            /// so every residue is equally likely. For example, range 10 leaves a remainder of 5,
            /// so the top 6 values are rejected. Equal bounds return minValue without drawing.
            /// </summary>
            public override int Next(int minValue, int maxValue)
            {
                if (minValue > maxValue) throw new ArgumentOutOfRangeException("minValue");
                // Subtracting in long avoids int overflow: bounds from int.MinValue to
                // int.MaxValue give a range of 4294967295.
                ulong range = (ulong)((long)maxValue - minValue);
                if (range == 0) return minValue;
                ulong limit = ulong.MaxValue - (ulong.MaxValue % range);
                ulong v;
                do { v = NextUInt64(); } while (v >= limit);
                // v % range is below range, so minValue plus it stays below maxValue and fits the
                // int cast.
                return (int)(minValue + (long)(v % range));
            }

            /// <summary>
            /// Fills the whole buffer directly from the generator under the same lock.
            /// </summary>
            public override void NextBytes(byte[] buffer)
            {
                lock (rng) rng.GetBytes(buffer);
            }
        }
    }
}
