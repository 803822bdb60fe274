/*
 * Maps SSH compression settings to compressor objects, and converts algorithms to and from their
 * negotiated names "none" and "zlib". Only these two algorithms are handled, and any other value
 * or name throws SSHException.
 */
using Ba2P4jWn4QDKIUSL1cy;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Util.Debug;
using xOsdRfW64ys8cLCkTTA;

namespace SshCompressionFactory
{
    internal class CompressionFactory
    {
        public CompressionFactory()
        {
        }

        static CompressionFactory()
        {
            CompressionFactory.log = Logger.GetLogger("CompressionFactory");
        }

        /// <summary>
        /// Returns null for None, so callers must treat null as no compression. The compress flag
        /// picks the direction, so each direction gets its own compressor instance.
        /// </summary>
        internal static ICompressor CreateCompressor(CompressionAlgorithm algorithm, bool compress)
        {
            switch (algorithm)
            {
                case CompressionAlgorithm.None:
                    return null;
                case CompressionAlgorithm.Zlib:
                    {
                        CompressionFactory.log.Debug("Using zlib compression");
                        ZlibCompressor compressor = new ZlibCompressor();
                        if (compress)
                        {
                            // Outgoing data is set up as a deflater with 6 as the second Init
                            // argument.
                            compressor.Init(CompressionType.DEFLATER, 6);
                        }
                        else
                        {
                            // Incoming data is set up as an inflater with 0 as the second Init
                            // argument.
                            compressor.Init(CompressionType.INFLATER, 0);
                        }
                        return compressor;
                    }
            }
            // This is reached by any enum value that has no case in the switch.
            throw new SSHException("Unknown algorithm " + algorithm);
        }

        /// <summary>
        /// This is the inverse of ParseAlgorithm.
        /// </summary>
        internal static string GetAlgorithmName(CompressionAlgorithm algorithm)
        {
            if (algorithm == CompressionAlgorithm.None)
            {
                return "none";
            }
            if (algorithm != CompressionAlgorithm.Zlib)
            {
                throw new SSHException("Unknown algorithm " + algorithm);
            }
            return "zlib";
        }

        /// <summary>
        /// Matching is exact and case-sensitive, so "ZLIB" or " zlib" throws.
        /// </summary>
        internal static CompressionAlgorithm ParseAlgorithm(string name)
        {
            if (name == "none")
            {
                return CompressionAlgorithm.None;
            }
            if (name == "zlib")
            {
                return CompressionAlgorithm.Zlib;
            }
            throw new SSHException("Unknown algorithm " + name);
        }

        private static Logger log;
    }
}
