/*
 * Runs the client side of SSH key exchange that its subclasses share. SendKexInit builds the
 * SSH_MSG_KEXINIT packet from the session's configured algorithm arrays. HandleKexInitReply reads
 * the server's KEXINIT, settles the key exchange and host key algorithms, and passes the rest of
 * the reader to the subclass through ProcessKexReply. Subclasses supply the transport, the
 * name-to-algorithm lookups and key activation. This class supplies digest and curve selection,
 * the fixed Diffie-Hellman primes, and key derivation from a shared secret and exchange hash.
 * CurrentStatus moves from INITIAL through the WAIT_ states to FINISHED, which HandleNewKeysReply
 * sets.
 */
namespace KeyExchange;

using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;
using EnterpriseDT.BouncyCastle.Asn1;
using EnterpriseDT.BouncyCastle.Asn1.Nist;
using EnterpriseDT.BouncyCastle.Asn1.X9;
using EnterpriseDT.BouncyCastle.Crypto;
using EnterpriseDT.BouncyCastle.Crypto.Digests;
using EnterpriseDT.BouncyCastle.Crypto.Generators;
using EnterpriseDT.BouncyCastle.Crypto.Parameters;
using EnterpriseDT.BouncyCastle.Security;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using System;
using System.Text;
using System.Threading;
using SshPackets;
using Ssh.Compression;
using SshOptions;
using cCXLdJa6RU3XZN0eNvR;
using eZswKbGfNwrGCccgAPF;
using gS0HpZWHM6j4mba9cu1;
using gq3Bp7GQPKtL3JyGMFF;
using qpohd4GKQETmoyZXWlr;
using zQ1a7RiwIhtVUSeL5i7;
using IBlockCipher = Crypto.Modes.IBlockCipher;

/// <summary>
/// This class exchange keys and calculate various keys by using it.
/// </summary>
internal abstract class KeyExchanger {
    private static Logger Log = Logger.GetLogger("AbstractKeyExchanger");

    /// <summary>
    /// These caches are filled lazily by the DH_PRIME_GROUP properties at the end of the class.
    /// Because they are static, one parsed value is shared by every instance and subclass.
    /// </summary>
    protected static  BigInteger DhPrimeGroup1Cache = null;
    protected static  BigInteger DhPrimeGroup14Cache = null;
    protected static  BigInteger DhPrimeGroup15Cache = null;
    protected static  BigInteger DhPrimeGroup16Cache = null;
    protected static  BigInteger DhPrimeGroup17Cache = null;
    protected static  BigInteger DhPrimeGroup18Cache = null;

    /// <summary>
    /// Starts true. CheckAlgorithmSupported clears it whenever a checked algorithm is found in the
    /// server's list but not in first place, and no method in this class sets it back to true.
    /// </summary>
    protected  bool IsGuessUsable = true;

    /// <summary>
    /// Source of the key exchange, host key, cipher, MAC and compression arrays offered in KEXINIT,
    /// and of the object that fills the KEXINIT cookie.
    /// </summary>
    protected ChannelOptions Session = null;
    /// <summary>
    /// HandleKexInitReply writes the server's raw strings and the decided methods into this.
    /// SendKexInit, DeriveKey and DhPrime read their method choice back from it.
    /// </summary>
    protected KexConfig Config = null;
    /// <summary>
    /// The whole server KEXINIT payload, including its type byte, as set by HandleKexInitReply.
    /// </summary>
    protected byte[] ServerKexPayload = null;
    /// <summary>
    /// The exact bytes SendKexInit passed to SendPacket, kept after sending.
    /// </summary>
    protected byte[] ClientKexPayload = null;
    /// <summary>
    /// True after construction and Reset, and false after Restart. Only while it is true can
    /// SendKexInit enter the group-exchange wait state.
    /// </summary>
    protected bool InitialKexPending = true;
    protected Status CurrentStatus;

    protected bool IsHostKeyKnown;
    protected bool IsRekeying;
    protected BigInteger DhPrivateKey;
    protected BigInteger DhPeerPublicKey;
    protected BigInteger DhSharedSecret;
    protected BigInteger DhGenerator;
    protected BigInteger DhModulus;

    protected byte[] ExchangeHashBytes;
    /// <summary>
    /// Passed in through the constructor and appended last in the first block that DeriveKey
    /// hashes.
    /// </summary>
    protected byte[] SessionId;
    protected byte[] HostKeyBlob;

    protected AsymmetricKeyParameter HostKey;
    protected ECDomainParameters EcDomainParameters;

    protected IBlockCipher OutgoingCipher;
    protected IBlockCipher IncomingCipher;
    protected MacState OutgoingMac;
    protected MacState IncomingMac;

    protected ICompressor OutgoingCodec;
    protected ICompressor IncomingCodec;

    /// <summary>
    /// HandleNewKeysReply blocks on this event and then closes it. No method in this class assigns
    /// it, so it must hold an open event before each NEWKEYS reply is handled.
    /// </summary>
    protected System.Threading.ManualResetEvent NewKeysReceived;

    /// <summary>
    /// Name of the extension for determining signature types supported by the
    /// server
    ///
    /// https://datatracker.ietf.org/doc/html/rfc8308#page-5
    /// </summary>
    internal static string ServerSigAlgsExtension = "server-sig-algs";

    /**
     * The internal status for key exchange.
     */
    internal enum Status {
        /// <summary>
        /// Set by the constructor, Restart and Reset. SendKexInit moves the state away from it.
        /// </summary>
        INITIAL = 0,

        WAIT_KEXINIT = 1,
        WAIT_KEXDH_INIT = 2,
        WAIT_KEX_ECDH_INIT = 3,
        WAIT_KEXDH_REPLY = 4,
        WAIT_KEX_ECDH_REPLY = 5,
        WAIT_KEXDH_GEX_REQUEST = 6,
        WAIT_KEXDH_GEX_GROUP = 7,
        WAIT_KEXDH_GEX_INIT = 8,
        WAIT_KEXDH_GEX_REPLY = 9,
        WAIT_NEWKEYS = 10,

        /// <summary>
        /// Set by HandleNewKeysReply only after both key activations have returned without
        /// throwing.
        /// </summary>
        FINISHED = 11
    }

    /// <summary>
    /// The exchanger starts in INITIAL with InitialKexPending true, and nothing is sent until
    /// SendKexInit or Restart is called.
    /// </summary>
    internal KeyExchanger(ChannelOptions options, KexConfig config, byte[] sessionId) {
        Session = options;
        Config = config;

        SessionId = sessionId;

        CurrentStatus = Status.INITIAL;
        InitialKexPending = true;

    }

    internal PublicKeyAlgorithm HostKeyAlgorithm() {
        return Config.GetHostKeyAlgorithm();
    }

    internal Status State() { return CurrentStatus; }

    /// <summary>
    /// Begins a re-exchange. InitialKexPending is cleared before SendKexInit runs, so SendKexInit
    /// picks WAIT_KEXINIT even when a group-exchange method is configured.
    /// </summary>
    internal void Restart() {
        InitialKexPending = false;
        CurrentStatus = Status.INITIAL;

        SendKexInit();
    }

    /// <summary>
    /// Returns to the state of a new object without sending anything. The next SendKexInit is then
    /// treated as an initial exchange again.
    /// </summary>
    internal void Reset() {
        CurrentStatus = Status.INITIAL;
        InitialKexPending = true;
    }

    /// <summary>
    /// True until Restart is called, and true again after Reset.
    /// </summary>
    internal bool IsInitialExchange() { return InitialKexPending; }

    internal void SendKexInit() {
        Log.Debug("Sending SSH_MSG_KEXINIT");

        Ssh2PacketWriter m = new Ssh2PacketWriter();

        m.WritePacketType(PacketType.SSH_MSG_KEXINIT);
        // The 16 cookie bytes are filled by GetNonZeroBytes on the object returned by
        // Session.qj35txeOlY(), so none of them is zero.
        byte[] cookie = new byte[16];
        Session.qj35txeOlY().GetNonZeroBytes(cookie);
        m.Avld3ipkXJ(cookie);

        // The name lists follow the KEXINIT order: key exchange, host key, then cipher, MAC and
        // compression. Each of the last three is written twice because the client offers the same
        // list for both directions. Two empty strings follow them.
        m.l0sdf854aw(BuildKexAlgorithmList());
        m.l0sdf854aw(BuildHostKeyAlgorithmList());
        m.l0sdf854aw(BuildCipherList()); // client->server
        m.l0sdf854aw(BuildCipherList()); // server->client
        m.l0sdf854aw(BuildMacList()); // client->server
        m.l0sdf854aw(BuildMacList()); // server->client
        m.l0sdf854aw(BuildCompressionList()); // client->server
        m.l0sdf854aw(BuildCompressionList()); // server->client
        m.l0sdf854aw(""); // client->server
        m.l0sdf854aw(""); // server->client
        // A false flag and the reserved zero close the packet. In the SSH KEXINIT layout, this
        // flag tells the peer that no guessed key exchange packet follows.
        m.hTWdcDXVq6(false);
        m.SHxduyxFk4(0); // reserved for future extension

        // The payload is saved before SendPacket, so the field holds exactly what was transmitted.
        ClientKexPayload = m.YN1dSNZxbq();
        // Config.l00aYOodJu is read here before this round's HandleKexInitReply has set it. On a
        // first exchange it therefore holds whatever Config already had. Only an initial exchange
        // with a group-exchange method waits for GEX_REQUEST; every other case, including any
        // round started by Restart, waits for KEXINIT.
        if (InitialKexPending &&
            (Config.l00aYOodJu ==
                KeyExchangeMethod.DiffieHellmanGroupExchangeSha1 ||
             Config.l00aYOodJu ==
                KeyExchangeMethod.DiffieHellmanGroupExchangeSha256)) {
            CurrentStatus = Status.WAIT_KEXDH_GEX_REQUEST;
        }
        else {
            CurrentStatus = Status.WAIT_KEXINIT;
        }

        // The status changes before sending. If SendPacket throws, the state has already moved on.
        SendPacket(ClientKexPayload);

        Log.Debug("Sent SSH_MSG_KEXINIT");
    }

    internal void HandleKexInitReply(SshIncomingPackets.IncomingPacket m) {
        Log.Debug("Processing SSH_MSG_KEXINIT reply");
        ServerKexPayload = m.GetPayload();
        var data = new SSH2DataReader(ServerKexPayload);

        // Reads the message type byte and the 16-byte cookie together. Only the type byte is
        // checked; the server's cookie is not kept.
        byte[] b = data.Read(17);
        if (b[0] != (byte)PacketType.SSH_MSG_KEXINIT) {
            throw new SSHException(
                string.Format("Expecting SSH_MSG_KEXINIT but got {0}",
                              (object)b[0]));
        }

        Encoding ascii = Encoding.ASCII;

        string s;
        // The server's full name list is stored raw, and the subclass's GetKeyExchangeMethod turns
        // that list into the single method stored beside it. The host key list below gets the same
        // treatment.
        s = ascii.GetString(data.ReadString());
        Log.Debug("Remote kex alg=" + s);
        Config.RyQaajSQOH = s;
        Config.l00aYOodJu = GetKeyExchangeMethod(s);
        Log.Debug("Decided kex alg= " +
                         Config.l00aYOodJu.ToString());

        s = ascii.GetString(data.ReadString());
        Log.Debug("Remote hostkey alg=" + s);
        Config.Nuka9dMd4o = s;
        Config.yEQaVNUecy = GetPublicKeyAlgorithm(s);
        Log.Debug("Decided hostkey alg= " +
                         Config.yEQaVNUecy.ToString());

        // Everything after the host key list is left in the reader for the subclass's
        // ProcessKexReply, together with the same ASCII encoding.
        ProcessKexReply(ascii, data);

        Log.Debug("Processed SSH_MSG_KEXINIT reply");
    }

    protected void HandleNewKeysReply(SshIncomingPackets.IncomingPacket m) {
        Log.Debug("Processing SSH_MSG_NEWKEYS reply");
        try {
            byte[] data = m.GetPayload();
            // A payload whose first byte is any other message type throws. The finally block still
            // resets the exchange state.
            if (data[0] != (byte)PacketType.SSH_MSG_NEWKEYS) {
                throw new SSHException(
                    string.Format("Expecting SSH_MSG_NEWKEYS but got {0}",
                                  (object)data[0]));
            }
            // Blocks until other code signals the event, then closes it. A closed handle cannot be
            // waited on again, so a later exchange needs a new event in this field.
            NewKeysReceived.WaitOne();
            NewKeysReceived.Close();

            // Outgoing keys are switched before incoming ones. The status becomes FINISHED only if
            // both calls return.
            ActivateOutgoingKeys();
            ActivateIncomingKeys();

            CurrentStatus = Status.FINISHED;
        }
        finally {
            // Runs whether the type check, the wait or an activation throws, so the subclass's
            // per-exchange state is cleared on failure as well. The success log lines below are
            // reached only when nothing threw.
            ResetKexState();
        }
        
        Log.Debug("Processed SSH_MSG_NEWKEYS reply");
        Log.Debug("Negotiated new keys successfully");
    }

    /**
     * Returns the digest algorithm associated with the key exchange method.
     */
    internal IDigest GetHashDigest(KeyExchangeMethod method) {
        // Each call returns a new digest object. For example, DiffieHellmanGroup14Sha256 gives
        // SHA-256 while DiffieHellmanGroup14Sha1 gives SHA-1, and ECDHsha2Nistp521 shares SHA-512
        // with groups 15 to 18. Any method not listed here throws SSHException.
        if (method == KeyExchangeMethod.DiffieHellmanGroup1Sha1 ||
            method == KeyExchangeMethod.DiffieHellmanGroup14Sha1 ||
            method == KeyExchangeMethod.DiffieHellmanGroupExchangeSha1) {
            return new Sha1Digest();
        }
        else if (method == KeyExchangeMethod.DiffieHellmanGroupExchangeSha256 ||
                 method == KeyExchangeMethod.DiffieHellmanGroup14Sha256 ||
                 method == KeyExchangeMethod.ECDHsha2Nistp256) {
            return new Sha256Digest();
        }
        else if (method == KeyExchangeMethod.ECDHsha2Nistp384) {
            return new Sha384Digest();
        }
        else if (method == KeyExchangeMethod.ECDHsha2Nistp521 ||
                 method == KeyExchangeMethod.DiffieHellmanGroup15Sha512 ||
                 method == KeyExchangeMethod.DiffieHellmanGroup16Sha512 ||
                 method == KeyExchangeMethod.DiffieHellmanGroup17Sha512 ||
                 method == KeyExchangeMethod.DiffieHellmanGroup18Sha512) {
            return new Sha512Digest();
        }
        else {
            throw new SSHException("Unknown algorithm  " + method.ToString());
        }
    }

    protected X9ECParameters GetEcCurve(KeyExchangeMethod method) {
        // Only the three ECDH methods map to a curve. A Diffie-Hellman method passed here throws
        // SSHException rather than returning null.
        if (method == KeyExchangeMethod.ECDHsha2Nistp256) {
            return NistNamedCurves.GetByName("P-256");
        }
        else if (method == KeyExchangeMethod.ECDHsha2Nistp384) {
            return NistNamedCurves.GetByName("P-384");
        }
        else if (method == KeyExchangeMethod.ECDHsha2Nistp521) {
            return NistNamedCurves.GetByName("P-521");
        }
        else {
            throw new SSHException(
                "Could not find curve for kex method " + method.ToString());
        }
    }

    /// <summary>
    /// Stateless. It looks up the ECDH generator by name and casts it to ECKeyPairGenerator, which
    /// throws InvalidCastException if another type comes back. It is seeded with a new SecureRandom
    /// on every call, so each call gives a fresh key pair on the given domain.
    /// </summary>
    protected static AsymmetricCipherKeyPair GenerateEcKeyPair(
            ECDomainParameters domainParameters) {
        var ecKeyPairGenerator =
            (ECKeyPairGenerator)GeneratorUtilities.GetKeyPairGenerator("ECDH");
        ecKeyPairGenerator.Init(
            new ECKeyGenerationParameters(domainParameters, new SecureRandom()));

        return ecKeyPairGenerator.GenerateKeyPair();
    }

    /// <summary>
    /// Builds length bytes of key material from chained digest blocks. The first block hashes
    /// sharedSecret, exchangeHash, letter as one byte, and SessionId; each later block hashes
    /// sharedSecret, exchangeHash and all earlier blocks in order. Whole blocks are copied and the
    /// last one is cut short. Example with 20-byte results and length 32: block one gives 20 bytes,
    /// block two gives 20 more, and the 20 plus the first 12 of block two are returned. At most
    /// four blocks are made.
    /// </summary>
    protected byte[] DeriveKey(BigInteger sharedSecret, byte[] exchangeHash, char letter, int length) {
        byte[] buffer = new byte[length];
        var writer = new Ssh2PacketWriter();

        writer.Write(sharedSecret);
        writer.Avld3ipkXJ(exchangeHash);
        writer.mTWdONtIVB((byte)letter);
        writer.Avld3ipkXJ(SessionId);
        // The digest comes from Config.l00aYOodJu, so the negotiated method must be set before any
        // key is derived. The same digest object is passed for every block.
        IDigest digest = GetHashDigest(Config.l00aYOodJu);
        byte[] hash = KexHashUtil.U1EWlxT4jF(digest, writer.YN1dSNZxbq());

        // One block is enough when it covers the length. For example, asking for 16 bytes from a
        // 32-byte result copies only its first 16 bytes.
        if (hash.Length >= length) {
            Array.Copy(hash, 0, buffer, 0, length);
            return buffer;
        }

        // From the second block on, the letter and SessionId are left out and the previous block
        // results are appended instead.
        writer = new Ssh2PacketWriter();
        writer.Write(sharedSecret);
        writer.Avld3ipkXJ(exchangeHash);
        writer.Avld3ipkXJ(hash);
        byte[] hash2 = KexHashUtil.U1EWlxT4jF(digest, writer.YN1dSNZxbq());

        // For example, with 32-byte results and length 64, derivation stops here and takes 32
        // bytes from each block.
        if (hash.Length + hash2.Length >= length) {
            Array.Copy(hash, 0, buffer, 0, hash.Length);
            Array.Copy(hash2, 0, buffer, hash.Length, length - hash.Length);
            return buffer;
        }

        writer = new Ssh2PacketWriter();
        writer.Write(sharedSecret);
        writer.Avld3ipkXJ(exchangeHash);
        writer.Avld3ipkXJ(hash);
        writer.Avld3ipkXJ(hash2);
        byte[] hash3 = KexHashUtil.U1EWlxT4jF(digest, writer.YN1dSNZxbq());

        if (hash.Length + hash2.Length + hash3.Length >= length) {
            Array.Copy(hash, 0, buffer, 0, hash.Length);
            Array.Copy(hash2, 0, buffer, hash.Length, hash2.Length);
            Array.Copy(hash3, 0, buffer, hash.Length + hash2.Length,
                       length - (hash.Length + hash2.Length));
            return buffer;
        }

        writer = new Ssh2PacketWriter();
        writer.Write(sharedSecret);
        writer.Avld3ipkXJ(exchangeHash);
        writer.Avld3ipkXJ(hash);
        writer.Avld3ipkXJ(hash2);
        writer.Avld3ipkXJ(hash3);
        byte[] hash4 = KexHashUtil.U1EWlxT4jF(digest, writer.YN1dSNZxbq());

        if (hash.Length + hash2.Length + hash3.Length + hash4.Length >= length) {
            Array.Copy(hash, 0, buffer, 0, hash.Length);
            Array.Copy(hash2, 0, buffer, hash.Length, hash2.Length);
            Array.Copy(hash3, 0, buffer, hash.Length + hash2.Length,
                       hash3.Length);
            Array.Copy(hash4, 0, buffer, hash.Length + hash2.Length +
                                         hash3.Length,
                       length - (hash.Length + hash2.Length + hash3.Length));
            return buffer;
        }

        // Reached when four blocks together are still shorter than length. With 20-byte results,
        // that means anything over 80 bytes.
        throw new SSHException("necessary key length is too big");
    }

    /// <summary>
    /// Splits the server's comma-separated list and looks for an exact, case-sensitive match. A
    /// match anywhere passes, but a match not in first place clears IsGuessUsable. For the list
    /// "a,b,c", checking "a" leaves the flag alone, while "b" clears it. No match throws
    /// SSHException naming the category and the algorithm.
    /// </summary>
    protected void CheckAlgorithmSupported(string category, string serverList, string algorithm) {
        var list = serverList.Split(new char[] { ',' });
        for (int i = 0; i < list.Length; i++) {
            if (list[i] == algorithm) {
                if (i > 0) {
                    IsGuessUsable = false;
                }
                return;
            }
        }
        throw new SSHException("Server does not support " + algorithm +
                               " for " + category);
    }

    protected string BuildKexAlgorithmList() {
        // Joins the session's methods in their configured order, each turned into a name by
        // KexHashUtil.r8bWPv89n6. In SSH negotiation the client's order sets its preference. An
        // empty session array throws before anything is built.
        StringBuilder b = new StringBuilder();
        if (Session.i65iMnpMXZ().Length == 0) {
            throw new SSHException("No available key exchange method");
        }
        b.Append(KexHashUtil.r8bWPv89n6(Session.i65iMnpMXZ()[0]));
        for (int i = 1; i < Session.i65iMnpMXZ().Length; i++) {
            b.Append(',');
            b.Append(KexHashUtil.r8bWPv89n6(Session.i65iMnpMXZ()[i]));
        }

        // Extra names are appended as given after one comma. With two methods and extras "x", the
        // result is "name1,name2,x". A leading comma in the extras would add an empty entry.
        if (GetExtraKexMethods().Length > 0) {
            b.Append(',').Append(GetExtraKexMethods());
        }

        Log.Debug("key exchange method=" + b.ToString());

        return b.ToString();
    }

    protected string BuildHostKeyAlgorithmList() {
        // Uses the same joining scheme over GetHostKeyAlgorithms, which a subclass may override.
        // No extra names are appended, and an empty result throws.
        PublicKeyAlgorithm[] methods = GetHostKeyAlgorithms();
        StringBuilder b = new StringBuilder();
        if (methods.Length == 0) {
            throw new SSHException("No available host key algorithms");
        }
        b.Append(KexHashUtil.NFlWITIvSi(methods[0]));
        for (int i = 1; i < methods.Length; i++) {
            b.Append(',');
            b.Append(KexHashUtil.NFlWITIvSi(methods[i]));
        }
        Log.Debug("hostkey algorithms=" + b.ToString());
        return b.ToString();
    }

    protected virtual PublicKeyAlgorithm[] GetHostKeyAlgorithms() {
        // By default, offers exactly the session's host key algorithms in their configured order.
        return Session.O0P541It75();
    }

    /**
     * Returns the comma-delimited list of ciphers.
     */
    protected string BuildCipherList() {
        // SendKexInit calls this once per direction, so both directions offer the same cipher list
        // in session order. An empty session array throws.
        var b = new StringBuilder();

        if (Session.u9DinIB5Xi().Length == 0) {
            throw new SSHException("CipherAlgorithm is not set");
        }
        b.Append(CipherNameMapper.ErNGZ0u9sR(Session.u9DinIB5Xi()[0]));
        for (var i = 1; i < Session.u9DinIB5Xi().Length; i++) {
            b.Append(',');
            b.Append(CipherNameMapper.ErNGZ0u9sR(Session.u9DinIB5Xi()[i]));
        }

        if (Log.DebugEnabled) {
            Log.Debug("ciphers=" + b.ToString());
        }

        return b.ToString();
    }

    /**
	 * Returns the comma-delimited list of compression algorithms.
	 */
    protected string BuildCompressionList() {
        // Like the cipher list, this is built once per direction from the same session array, and
        // an empty array throws.
        var b = new StringBuilder();

        if (Session.waa5jSLkY3().Length == 0) {
            throw new SSHException("CompressionAlgorithm is not set");
        }
        b.Append(CompressionNameMapper.esxGcNqOiC(Session.waa5jSLkY3()[0]));
        for (var i = 1; i < Session.waa5jSLkY3().Length; i++) {
            b.Append(',');
            b.Append(CompressionNameMapper.esxGcNqOiC(Session.waa5jSLkY3()[i]));
        }

        if (Log.DebugEnabled) {
            Log.Debug("compression algorithms=" + b.ToString());
        }

        return b.ToString();
    }

    /**
	 * Returns the comma-delimited list of MAC algorithms.
	 */
    protected virtual string BuildMacList() {
        // Unlike the cipher and compression builders, this one is virtual, so a subclass can
        // change the MAC offer. The default joins Session.MacAlgorithms() in order and throws if
        // that array is empty.
        StringBuilder b = new StringBuilder();

        if (Session.MacAlgorithms().Length == 0) {
            throw new SSHException("MACAlgorithm is not set");
        }
        b.Append(MacNameMapper.w1kiUUf6iJ(Session.MacAlgorithms()[0]));
        for (int i = 1; i < Session.MacAlgorithms().Length; i++) {
            b.Append(',');
            b.Append(MacNameMapper.w1kiUUf6iJ(Session.MacAlgorithms()[i]));
        }

        if (Log.DebugEnabled) {
            Log.Debug("MACs=" + b.ToString());
        }

        return b.ToString();
    }

    protected BigInteger DhPrime() {
        // Maps the method from Config.bGaawB18DB() to a fixed prime. Group 1 and groups 15 to 18
        // each have their own prime, while both group 14 variants share DH_PRIME_GROUP14.
        // Group-exchange and ECDH methods fall through to the SSHException, so this method serves
        // only fixed-group exchanges.
        if (Config.bGaawB18DB() ==
            KeyExchangeMethod.DiffieHellmanGroup1Sha1) {
            Log.Debug("DH_PRIME_GROUP1");
            return DH_PRIME_GROUP1;
        }
        else if (Config.bGaawB18DB() ==
                KeyExchangeMethod.DiffieHellmanGroup14Sha1 ||
                 Config.bGaawB18DB() ==
                KeyExchangeMethod.DiffieHellmanGroup14Sha256) {
            Log.Debug("DH_PRIME_GROUP14");
            return DH_PRIME_GROUP14;
        }
        else if (Config.bGaawB18DB() ==
                KeyExchangeMethod.DiffieHellmanGroup15Sha512) {
            Log.Debug("DH_PRIME_GROUP15");
            return DH_PRIME_GROUP15;
        }
        else if (Config.bGaawB18DB() ==
                KeyExchangeMethod.DiffieHellmanGroup16Sha512) {
            Log.Debug("DH_PRIME_GROUP16");
            return DH_PRIME_GROUP16;
        }
        else if (Config.bGaawB18DB() ==
                KeyExchangeMethod.DiffieHellmanGroup17Sha512) {
            Log.Debug("DH_PRIME_GROUP17");
            return DH_PRIME_GROUP17;
        }
        else if (Config.bGaawB18DB() ==
                KeyExchangeMethod.DiffieHellmanGroup18Sha512) {
            Log.Debug("DH_PRIME_GROUP18");
            return DH_PRIME_GROUP18;
        }
        else {
            throw new SSHException("Unknown key exchange method " +
                                   Config.bGaawB18DB().ToString());
        }
    }

    /// <summary>
    /// The string appended verbatim after the session's methods in BuildKexAlgorithmList. An empty
    /// string adds nothing.
    /// </summary>
    protected abstract string GetExtraKexMethods();

    /// <summary>
    /// Transport hook that SendKexInit uses to send the KEXINIT payload it has just built.
    /// </summary>
    internal abstract void SendPacket(byte[] payload);

    /// <summary>
    /// Called by HandleNewKeysReply after NewKeysReceived is signaled, before ActivateIncomingKeys.
    /// </summary>
    internal abstract void ActivateOutgoingKeys();

    /// <summary>
    /// Called from HandleNewKeysReply's finally block, on success and on failure alike.
    /// </summary>
    internal abstract void ResetKexState();

    /// <summary>
    /// Called by HandleNewKeysReply right after ActivateOutgoingKeys returns.
    /// </summary>
    internal abstract void ActivateIncomingKeys();

    /// <summary>
    /// Receives the server's whole key exchange name list as sent. Its result is stored in
    /// Config.l00aYOodJu.
    /// </summary>
    protected abstract KeyExchangeMethod GetKeyExchangeMethod(string name);

    /// <summary>
    /// Receives the server's whole host key name list. Its result is stored in Config.yEQaVNUecy.
    /// </summary>
    protected abstract PublicKeyAlgorithm GetPublicKeyAlgorithm(string name);

    protected abstract CipherAlgorithm GetCipherAlgorithm(string name);

    protected abstract CompressionAlgorithm GetCompressionAlgorithm(string name);

    protected abstract MACAlgorithm GetMacAlgorithm(string name);

    /// <summary>
    /// Receives the reader positioned just after the server's host key algorithm list.
    /// </summary>
    protected abstract void ProcessKexReply(Encoding encoding, SSH2DataReader data);

    /// <summary>
    /// Parses the hex text on first read and caches it in DhPrimeGroup1Cache; later reads return
    /// the cached BigInteger. The text is split into pieces only for line length, and the value is
    /// their concatenation read in base 16.
    /// </summary>
    protected static BigInteger DH_PRIME_GROUP1 {
        get {
            if (DhPrimeGroup1Cache == null) {
                var b = new StringBuilder();
                b.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
                b.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
                b.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
                b.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
                b.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE65381");
                b.Append("FFFFFFFFFFFFFFFF");
                DhPrimeGroup1Cache = new BigInteger(b.ToString(), 16);
            }
            return DhPrimeGroup1Cache;
        }
    }

    /// <summary>
    /// Uses the same lazy parse and cache pattern, storing into DhPrimeGroup14Cache. DhPrime
    /// returns it for both group 14 methods.
    /// </summary>
    protected static BigInteger DH_PRIME_GROUP14 {
        get {
            if (DhPrimeGroup14Cache == null) {
                var b = new StringBuilder();
                b.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
                b.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
                b.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
                b.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
                b.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE45B3D");
                b.Append("C2007CB8A163BF0598DA48361C55D39A69163FA8FD24CF5F");
                b.Append("83655D23DCA3AD961C62F356208552BB9ED529077096966D");
                b.Append("670C354E4ABC9804F1746C08CA18217C32905E462E36CE3B");
                b.Append("E39E772C180E86039B2783A2EC07A28FB5C55DF06F4C52C9");
                b.Append("DE2BCBF6955817183995497CEA956AE515D2261898FA0510");
                b.Append("15728E5A8AACAA68FFFFFFFFFFFFFFFF");
                DhPrimeGroup14Cache = new BigInteger(b.ToString(), 16);
            }
            return DhPrimeGroup14Cache;
        }
    }

    /// <summary>
    /// Uses the same lazy parse on first read, stored in DhPrimeGroup15Cache and shared by all
    /// instances.
    /// </summary>
    protected static BigInteger DH_PRIME_GROUP15 {
        get {
            if (DhPrimeGroup15Cache == null) {
                var b = new StringBuilder();
                b.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
                b.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
                b.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
                b.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
                b.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE45B3D");
                b.Append("C2007CB8A163BF0598DA48361C55D39A69163FA8FD24CF5F");
                b.Append("83655D23DCA3AD961C62F356208552BB9ED529077096966D");
                b.Append("670C354E4ABC9804F1746C08CA18217C32905E462E36CE3B");
                b.Append("E39E772C180E86039B2783A2EC07A28FB5C55DF06F4C52C9");
                b.Append("DE2BCBF6955817183995497CEA956AE515D2261898FA0510");
                b.Append("15728E5A8AAAC42DAD33170D04507A33A85521ABDF1CBA64");
                b.Append("ECFB850458DBEF0A8AEA71575D060C7DB3970F85A6E1E4C7");
                b.Append("ABF5AE8CDB0933D71E8C94E04A25619DCEE3D2261AD2EE6B");
                b.Append("F12FFA06D98A0864D87602733EC86A64521F2B18177B200C");
                b.Append("BBE117577A615D6C770988C0BAD946E208E24FA074E5AB31");
                b.Append("43DB5BFCE0FD108E4B82D120A93AD2CAFFFFFFFFFFFFFFFF");
                DhPrimeGroup15Cache = new BigInteger(b.ToString(), 16);
            }
            return DhPrimeGroup15Cache;
        }
    }

    /// <summary>
    /// Uses the same lazy parse on first read, stored in DhPrimeGroup16Cache.
    /// </summary>
    protected static BigInteger DH_PRIME_GROUP16 {
        get {
            if (DhPrimeGroup16Cache == null) {
                var b = new StringBuilder();
                b.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
                b.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
                b.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
                b.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
                b.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE45B3D");
                b.Append("C2007CB8A163BF0598DA48361C55D39A69163FA8FD24CF5F");
                b.Append("83655D23DCA3AD961C62F356208552BB9ED529077096966D");
                b.Append("670C354E4ABC9804F1746C08CA18217C32905E462E36CE3B");
                b.Append("E39E772C180E86039B2783A2EC07A28FB5C55DF06F4C52C9");
                b.Append("DE2BCBF6955817183995497CEA956AE515D2261898FA0510");
                b.Append("15728E5A8AAAC42DAD33170D04507A33A85521ABDF1CBA64");
                b.Append("ECFB850458DBEF0A8AEA71575D060C7DB3970F85A6E1E4C7");
                b.Append("ABF5AE8CDB0933D71E8C94E04A25619DCEE3D2261AD2EE6B");
                b.Append("F12FFA06D98A0864D87602733EC86A64521F2B18177B200C");
                b.Append("BBE117577A615D6C770988C0BAD946E208E24FA074E5AB31");
                b.Append("43DB5BFCE0FD108E4B82D120A92108011A723C12A787E6D7");
                b.Append("88719A10BDBA5B2699C327186AF4E23C1A946834B6150BDA");
                b.Append("2583E9CA2AD44CE8DBBBC2DB04DE8EF92E8EFC141FBECAA6");
                b.Append("287C59474E6BC05D99B2964FA090C3A2233BA186515BE7ED");
                b.Append("1F612970CEE2D7AFB81BDD762170481CD0069127D5B05AA9");
                b.Append("93B4EA988D8FDDC186FFB7DC90A6C08F4DF435C934063199");
                b.Append("FFFFFFFFFFFFFFFF");
                DhPrimeGroup16Cache = new BigInteger(b.ToString(), 16);
            }
            return DhPrimeGroup16Cache;
        }
    }

    /// <summary>
    /// Uses the same lazy parse into DhPrimeGroup17Cache. The text is split into longer pieces than
    /// in the other properties, which changes nothing because only the concatenation is parsed.
    /// </summary>
    protected static BigInteger DH_PRIME_GROUP17 {
        get {
            if (DhPrimeGroup17Cache == null) {
                var b = new StringBuilder();
                b.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD129024E08");
                b.Append("8A67CC74020BBEA63B139B22514A08798E3404DDEF9519B3CD3A431B");
                b.Append("302B0A6DF25F14374FE1356D6D51C245E485B576625E7EC6F44C42E9");
                b.Append("A637ED6B0BFF5CB6F406B7EDEE386BFB5A899FA5AE9F24117C4B1FE6");
                b.Append("49286651ECE45B3DC2007CB8A163BF0598DA48361C55D39A69163FA8");
                b.Append("FD24CF5F83655D23DCA3AD961C62F356208552BB9ED529077096966D");
                b.Append("670C354E4ABC9804F1746C08CA18217C32905E462E36CE3BE39E772C");
                b.Append("180E86039B2783A2EC07A28FB5C55DF06F4C52C9DE2BCBF695581718");
                b.Append("3995497CEA956AE515D2261898FA051015728E5A8AAAC42DAD33170D");
                b.Append("04507A33A85521ABDF1CBA64ECFB850458DBEF0A8AEA71575D060C7D");
                b.Append("B3970F85A6E1E4C7ABF5AE8CDB0933D71E8C94E04A25619DCEE3D226");
                b.Append("1AD2EE6BF12FFA06D98A0864D87602733EC86A64521F2B18177B200C");
                b.Append("BBE117577A615D6C770988C0BAD946E208E24FA074E5AB3143DB5BFC");
                b.Append("E0FD108E4B82D120A92108011A723C12A787E6D788719A10BDBA5B26");
                b.Append("99C327186AF4E23C1A946834B6150BDA2583E9CA2AD44CE8DBBBC2DB");
                b.Append("04DE8EF92E8EFC141FBECAA6287C59474E6BC05D99B2964FA090C3A2");
                b.Append("233BA186515BE7ED1F612970CEE2D7AFB81BDD762170481CD0069127");
                b.Append("D5B05AA993B4EA988D8FDDC186FFB7DC90A6C08F4DF435C934028492");
                b.Append("36C3FAB4D27C7026C1D4DCB2602646DEC9751E763DBA37BDF8FF9406");
                b.Append("AD9E530EE5DB382F413001AEB06A53ED9027D831179727B0865A8918");
                b.Append("DA3EDBEBCF9B14ED44CE6CBACED4BB1BDB7F1447E6CC254B33205151");
                b.Append("2BD7AF426FB8F401378CD2BF5983CA01C64B92ECF032EA15D1721D03");
                b.Append("F482D7CE6E74FEF6D55E702F46980C82B5A84031900B1C9E59E7C97F");
                b.Append("BEC7E8F323A97A7E36CC88BE0F1D45B7FF585AC54BD407B22B4154AA");
                b.Append("CC8F6D7EBF48E1D814CC5ED20F8037E0A79715EEF29BE32806A1D58B");
                b.Append("B7C5DA76F550AA3D8A1FBFF0EB19CCB1A313D55CDA56C9EC2EF29632");
                b.Append("387FE8D76E3C0468043E8F663F4860EE12BF2D5B0B7474D6E694F91E");
                b.Append("6DCC4024FFFFFFFFFFFFFFFF");
                DhPrimeGroup17Cache = new BigInteger(b.ToString(), 16);
            }
            return DhPrimeGroup17Cache;
        }
    }

    /// <summary>
    /// Uses the same lazy parse into DhPrimeGroup18Cache. This is the longest text here, so it is
    /// the most expensive one to parse on its first read.
    /// </summary>
    protected static BigInteger DH_PRIME_GROUP18 {
        get {
            if (DhPrimeGroup18Cache == null) {
                var b = new StringBuilder();
                b.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
                b.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
                b.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
                b.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
                b.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE45B3D");
                b.Append("C2007CB8A163BF0598DA48361C55D39A69163FA8FD24CF5F");
                b.Append("83655D23DCA3AD961C62F356208552BB9ED529077096966D");
                b.Append("670C354E4ABC9804F1746C08CA18217C32905E462E36CE3B");
                b.Append("E39E772C180E86039B2783A2EC07A28FB5C55DF06F4C52C9");
                b.Append("DE2BCBF6955817183995497CEA956AE515D2261898FA0510");
                b.Append("15728E5A8AAAC42DAD33170D04507A33A85521ABDF1CBA64");
                b.Append("ECFB850458DBEF0A8AEA71575D060C7DB3970F85A6E1E4C7");
                b.Append("ABF5AE8CDB0933D71E8C94E04A25619DCEE3D2261AD2EE6B");
                b.Append("F12FFA06D98A0864D87602733EC86A64521F2B18177B200C");
                b.Append("BBE117577A615D6C770988C0BAD946E208E24FA074E5AB31");
                b.Append("43DB5BFCE0FD108E4B82D120A92108011A723C12A787E6D7");
                b.Append("88719A10BDBA5B2699C327186AF4E23C1A946834B6150BDA");
                b.Append("2583E9CA2AD44CE8DBBBC2DB04DE8EF92E8EFC141FBECAA6");
                b.Append("287C59474E6BC05D99B2964FA090C3A2233BA186515BE7ED");
                b.Append("1F612970CEE2D7AFB81BDD762170481CD0069127D5B05AA9");
                b.Append("93B4EA988D8FDDC186FFB7DC90A6C08F4DF435C934028492");
                b.Append("36C3FAB4D27C7026C1D4DCB2602646DEC9751E763DBA37BD");
                b.Append("F8FF9406AD9E530EE5DB382F413001AEB06A53ED9027D831");
                b.Append("179727B0865A8918DA3EDBEBCF9B14ED44CE6CBACED4BB1B");
                b.Append("DB7F1447E6CC254B332051512BD7AF426FB8F401378CD2BF");
                b.Append("5983CA01C64B92ECF032EA15D1721D03F482D7CE6E74FEF6");
                b.Append("D55E702F46980C82B5A84031900B1C9E59E7C97FBEC7E8F3");
                b.Append("23A97A7E36CC88BE0F1D45B7FF585AC54BD407B22B4154AA");
                b.Append("CC8F6D7EBF48E1D814CC5ED20F8037E0A79715EEF29BE328");
                b.Append("06A1D58BB7C5DA76F550AA3D8A1FBFF0EB19CCB1A313D55C");
                b.Append("DA56C9EC2EF29632387FE8D76E3C0468043E8F663F4860EE");
                b.Append("12BF2D5B0B7474D6E694F91E6DBE115974A3926F12FEE5E4");
                b.Append("38777CB6A932DF8CD8BEC4D073B931BA3BC832B68D9DD300");
                b.Append("741FA7BF8AFC47ED2576F6936BA424663AAB639C5AE4F568");
                b.Append("3423B4742BF1C978238F16CBE39D652DE3FDB8BEFC848AD9");
                b.Append("22222E04A4037C0713EB57A81A23F0C73473FC646CEA306B");
                b.Append("4BCBC8862F8385DDFA9D4B7FA2C087E879683303ED5BDD3A");
                b.Append("062B3CF5B3A278A66D2A13F83F44F82DDF310EE074AB6A36");
                b.Append("4597E899A0255DC164F31CC50846851DF9AB48195DED7EA1");
                b.Append("B1D510BD7EE74D73FAF36BC31ECFA268359046F4EB879F92");
                b.Append("4009438B481C6CD7889A002ED5EE382BC9190DA6FC026E47");
                b.Append("9558E4475677E9AA9E3050E2765694DFC81F56E880B96E71");
                b.Append("60C980DD98EDD3DFFFFFFFFFFFFFFFFF");
                DhPrimeGroup18Cache = new BigInteger(b.ToString(), 16);
            }
            return DhPrimeGroup18Cache;
        }
    }
}
