using System;
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Mentalis.Security.Ssl.Shared;
namespace Tls12Handshake
{
    /// <summary>
    /// Implements the TLS 1.2 protocol.
    /// </summary>
    internal class Tls12ClientFinished : TlsHandshakeBase
    {
        /// <summary>
        /// Creates a new Tls12ClientFinished instance.
        /// </summary>
        /// <param name="context">The SSL context.</param>
        /// <param name="options">The protocol options.</param>
        public Tls12ClientFinished(SslContext context, ProtocolOptions options) : base(context, options) { }
        /// <summary>
        /// Creates a new Tls12ClientFinished instance.
        /// </summary>
        /// <param name="session">The session context.</param>
        public Tls12ClientFinished(SessionContext session) : base(session) { }

        /// <summary>
        /// Returns the Ssl protocol version.
        /// </summary>
        /// <returns>Returns the Ssl protocol version.</returns>
        public override SecureProtocol GetSecureProtocol() { return SecureProtocol.Tls12; }

        /// <summary>
        /// Computes the PRF hash required later on by the change cipher message and the
        /// Finished message.
        /// </summary>
        /// <param name="secret">the shared secret which is used in this PRF</param>
        /// <param name="seed">the seed value that is added to the PRF-hash</param>
        /// <param name="label">the PRF-hash identification</param>
        /// <returns>Returns the computed PRF-hash.</returns>
        protected override byte[] ComputePrf(byte[] secret, byte[] seed, byte[] label)
        {
            prfHash.TransformFinalBlock(new byte[0], 0, 0);
            prfHash256.TransformFinalBlock(new byte[0], 0, 0);
            byte[] hash = TlsVersionInfo.HashMode == 2 ? prfHash256.Hash : prfHash.Hash;
            // store the session hash for the master secret calculation
            _context.SecurityParameters.SessionHash = hash;
            return EnterpriseDT.BouncyCastle.Crypto.Tls.TlsUtilities.CalculateMasterSecret(_context, secret);
        }
        /// <summary>
        /// Creates the Finished message. The Finished message should be send afther the
        /// change cipher message.
        /// </summary>
        /// <returns>Returns a byte array containing the Finished message.</returns>
        protected override byte[] ComputeVerifyData()
        {
            HandshakeMessage msg = new HandshakeMessage(HandshakeType.Finished, null);

            localHash.TransformFinalBlock(new byte[0], 0, 0);
            localHash256.TransformFinalBlock(new byte[0], 0, 0);
            byte[] ServerHello = TlsVersionInfo.HashMode == 2 ? localHash256.Hash : localHash.Hash;
            msg.Body = EnterpriseDT.BouncyCastle.Crypto.Tls.TlsUtilities.PRF(_context, mixedMasterSecret, "client finished",
                ServerHello, 12);
            return msg.ToBytes();
        }
        /// <summary>
        /// Verifies the hash of the received Finished message.
        /// </summary>
        /// <param name="hash">Byte array containing the finish hash.</param>
        protected override void VerifyFinished(byte[] hash)
        {
            if (hash.Length != 12) throw new SslException(AlertDescription.IllegalParameter, "The ServerHelloDone message is invalid.");
            remoteHash.TransformFinalBlock(new byte[0], 0, 0);
            remoteHash256.TransformFinalBlock(new byte[0], 0, 0);
            byte[] ServerHello = TlsVersionInfo.HashMode == 2 ? remoteHash256.Hash : remoteHash.Hash;
            byte[] answer = EnterpriseDT.BouncyCastle.Crypto.Tls.TlsUtilities.PRF(_context, mixedMasterSecret, "server finished",
                ServerHello, 12);
            for(int i = 0; i < answer.Length; i++)
                if (answer[i] != hash[i]) throw new SslException(AlertDescription.HandshakeFailure, "The computed hash verification does not correspond with the one of the client.");
        }
        /// <summary>
        /// Returns the highest supported Ssl protocol version.
        /// </summary>
        /// <returns>Returns the version number of the highest supported version number.</returns>
        public override ProtocolVersion GetProtocolVersion()
        {
            ProtocolVersion version = new ProtocolVersion(3, 3);
            return version;
        }
    }
}
