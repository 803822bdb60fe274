using System;
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Mentalis.Security.Ssl.Shared;
namespace Ssl3Handshake
{
    /// <summary>
    /// Implements the SSL 3.0 protocol.
    /// </summary>
    internal class Ssl3ServerFinished : SslHandshakeBase
    {
        /// <summary>
        /// Creates a new Ssl3ServerFinished instance.
        /// </summary>
        /// <param name="context">The SSL context.</param>
        /// <param name="options">The protocol options.</param>
        public Ssl3ServerFinished(SslContext context, ProtocolOptions options) : base(context, options) { }
        /// <summary>
        /// Creates a new Ssl3ServerFinished instance.
        /// </summary>
        /// <param name="session">The session context.</param>
        public Ssl3ServerFinished(SessionContext session) : base(session) { }

        /// <summary>
        /// Returns the Ssl protocol version.
        /// </summary>
        /// <returns>Returns the Ssl protocol version.</returns>
        public override SecureProtocol GetSecureProtocol() { return SecureProtocol.Ssl3; }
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
            return Ssl3Prf.Compute(secret, seed, label); 
        }
        /// <summary>
        /// Creates the Finished message. The Finished message should be send afther the
        /// change cipher message.
        /// </summary>
        /// <returns>Returns a byte array containing the Finished message.</returns>
        protected override byte[] ComputeVerifyData()
        {
            HandshakeMessage msg = new HandshakeMessage(HandshakeType.Finished, new byte[36]);
            HashTransform m = new HashTransform(HashType.MD5, localMD5Hash, mixedMasterSecret);
            HashTransform s = new HashTransform(HashType.SHA1, localSHA1Hash, mixedMasterSecret);

            m.TransformFinalBlock(new byte[] { 83, 82, 86, 82 }, 0, 4);
            s.TransformFinalBlock(new byte[] { 83, 82, 86, 82 }, 0, 4);
            Buffer.BlockCopy(m.Hash, 0, msg.Body, 0, 16);
            Buffer.BlockCopy(s.Hash, 0, msg.Body, 16, 20);
            dataFinished = msg.Body;
            m.Clear();
            s.Clear();
            return msg.ToBytes();
        }
        /// <summary>
        /// Verifies the hash of the received Finished message.
        /// </summary>
        /// <param name="hash">Byte array containing the finish hash.</param>
        protected override void VerifyFinished(byte[] hash)
        {
            if (hash.Length != 36) throw new SslException(AlertDescription.IllegalParameter, "The message is invalid.");
            byte[] answer = new byte[36];
            HashTransform m = new HashTransform(HashType.MD5, remoteMD5Hash, mixedMasterSecret);
            HashTransform s = new HashTransform(HashType.SHA1, remoteSHA1Hash, mixedMasterSecret);
            m.TransformFinalBlock(new byte[] { 67, 76, 78, 84 }, 0, 4);
            s.TransformFinalBlock(new byte[] { 67, 76, 78, 84 }, 0, 4);
            Buffer.BlockCopy(m.Hash, 0, answer, 0, 16);
            Buffer.BlockCopy(s.Hash, 0, answer, 16, 20);
            for(int i = 0; i < answer.Length; i++)
                if (answer[i] != hash[i]) throw new SslException(AlertDescription.HandshakeFailure, "The computed hash verification does not correspond with the one of the client.");
            m.Clear();
            s.Clear();
        }
        /// <summary>
        /// Returns the highest supported Ssl protocol version.
        /// </summary>
        /// <returns>Returns the version number of the highest supported version number.</returns>
        public override ProtocolVersion GetProtocolVersion()
        {
            ProtocolVersion version = new ProtocolVersion(3, 0);

            return version;
        }
    }
}
