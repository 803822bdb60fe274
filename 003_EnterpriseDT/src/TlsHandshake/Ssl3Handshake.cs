/*
 * Implements the SSL 3.0 form of the shared handshake: it reports protocol Ssl3 and version 3.0,
 * and it derives the master secret with the SSL3 key derivation. The Finished message sent is
 * built by finishing the MD5 and SHA-1 running handshake hashes, each keyed with the master
 * secret, with the client sender label. The results are concatenated into a 36-byte body.
 * Verification repeats the same steps on the remote hashes with the server label and compares the
 * result byte by byte with the peer's message.
 */
using System;
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Mentalis.Security.Ssl.Shared;
using EnterpriseDT.Mentalis.Security.Cryptography;

namespace TlsHandshake
{
    internal class Ssl3Handshake : 
        TlsHandshakeCore.HandshakeBase
    {
        public Ssl3Handshake(TlsHandshakeContexts.HandshakeContext context, TlsSessionParameters.SessionParameters parameters)
            : base(context, parameters)
        {
        }

        public Ssl3Handshake(TlsProtocolConfig.ProtocolConfig config)
            : base(config)
        {
        }

        public override SecureProtocol GetProtocol()
        {
            return SecureProtocol.Ssl3;
        }

        /// <summary>
        /// The premaster secret and both hello randoms feed SSL3's own derivation, with the client
        /// random passed before the server random.
        /// </summary>
        protected override byte[] GenerateMasterSecret(byte[] premasterSecret, byte[] clientRandom, byte[] serverRandom)
        {
            return SslKeyDerivation.Ssl3KeyDerivation.ComputeMasterSecret(premasterSecret, clientRandom, serverRandom);
        }

        protected override byte[] GetFinishedMessage()
        {
            // The 36-byte body holds a 16-byte MD5 digest followed by a 20-byte SHA-1 digest.
            TlsHandshakeMessages.FinishedMessage message = new TlsHandshakeMessages.FinishedMessage(
                HandshakeType.Finished, new byte[36] );
            // Seeded with the locally kept running hashes, so the digest covers the handshake
            // messages as this side saw them.
            SslHandshakeDigests.DigestComputer md5 = new SslHandshakeDigests.DigestComputer(
                HashType.MD5, localMD5Hash, masterSecret ); 
            SslHandshakeDigests.DigestComputer sha1 = new SslHandshakeDigests.DigestComputer( 
                HashType.SHA1, localSHA1Hash, masterSecret ); 
            
            md5.TransformFinalBlock(
                new byte[4]{67, 76, 78, 84}, 0, 4 ); // 'CLNT'
            sha1.TransformFinalBlock(
                new byte[4]{67, 76, 78, 84}, 0, 4 ); // 'CLNT'
            // MD5 fills bytes 0 to 15 and SHA-1 fills bytes 16 to 35; VerifyFinishedMessage
            // expects this same layout.
            Buffer.BlockCopy( md5.Hash, 0, message.Body, 0, 16 );
            Buffer.BlockCopy( sha1.Hash, 0, message.Body, 16, 20 );
            md5.Clear();
            sha1.Clear();
            return message.ToBytes();
        }
        
        protected override void VerifyFinishedMessage(byte[] peerMessage)
        {
            // This length check comes before the loop, so indexing peerMessage up to 35 cannot go
            // out of range.
            if ( peerMessage.Length != 36 )
            {
                throw new SslException( AlertDescription.IllegalParameter,
                    "The ServerHelloDone message is invalid."); 
            }
            
            byte[] hash = new byte[36];
            // Uses the remote running hashes, so the expected value reflects the transcript from
            // the peer's side.
            SslHandshakeDigests.DigestComputer md5 = new SslHandshakeDigests.DigestComputer(
                HashType.MD5, remoteMD5Hash, masterSecret ); 
            SslHandshakeDigests.DigestComputer sha1 = new SslHandshakeDigests.DigestComputer( 
                HashType.SHA1, remoteSHA1Hash, masterSecret ); 

            md5.TransformFinalBlock(
                new byte[4]{83, 82, 86, 82}, 0, 4 ); // 'SRVR'
            sha1.TransformFinalBlock(
                new byte[4]{83, 82, 86, 82}, 0, 4 ); // 'SRVR'
            Buffer.BlockCopy( md5.Hash, 0, hash, 0, 16 );
            Buffer.BlockCopy( sha1.Hash, 0, hash, 16, 20 );
            // The first differing byte raises a HandshakeFailure alert; only a full 36-byte match
            // lets the handshake continue.
            for ( int i = 0; i < hash.Length; i++ )
            {
                if ( hash[i] != peerMessage[i] )
                {
                    throw new SslException(AlertDescription.HandshakeFailure,
                        "The computed hash verification does not correspond " +
                        "with the one of the client."); 
                }
            }
            md5.Clear();
            sha1.Clear();
        }
       
        public override TlsProtocolVersions.ProtocolVersion GetVersion()
        {
            // Major 3, minor 0 is the SSL 3.0 version number used in the record and hello fields.
            return new TlsProtocolVersions.ProtocolVersion(3, 0);
        }
    }
}
