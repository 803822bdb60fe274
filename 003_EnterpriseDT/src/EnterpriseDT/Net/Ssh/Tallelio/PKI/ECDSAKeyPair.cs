using EnterpriseDT.BouncyCastle.Asn1;
using EnterpriseDT.BouncyCastle.Asn1.Nist;
using EnterpriseDT.BouncyCastle.Asn1.X9;
using EnterpriseDT.BouncyCastle.Crypto;
using EnterpriseDT.BouncyCastle.Crypto.Generators;
using EnterpriseDT.BouncyCastle.Crypto.Parameters;
using EnterpriseDT.BouncyCastle.Math;
using EnterpriseDT.BouncyCastle.Math.EC;
using EnterpriseDT.BouncyCastle.Security;
using EnterpriseDT.BouncyCastle.Utilities;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SshPackets;

namespace EnterpriseDT.Net.Ssh.Tallelio.PKI
{
  /// <summary>
  /// Represents an ECDSA public/private key pair
  /// </summary>
  public class ECDSAKeyPair : KeyPair, global::Ssh.Signatures.ISigner, global::Crypto.Verifiers.IVerifier
  {
    /// <summary>
    /// Bit length for ECDSA nistp256 key. Used for calling <see cref="GenerateNew"/>.
    /// </summary>
    public const int Nistp256 = 256;

    /// <summary>
    /// Bit length for ECDSA nistp384 key
    /// </summary>
    public const int Nistp384 = 384;

    /// <summary>
    /// Bit length for ECDSA nistp521 key
    /// </summary>
    public const int Nistp521 = 521;

    /// <summary>
    /// Raw private scalar d. The curve parameters that go with it live in the public key, not here.
    /// </summary>
    private readonly ECDsaPublicKey publicKey;
    private readonly BigInteger privateKey;

    /// <summary>
    /// The algorithm is stored as given and is not checked against the curve in the parameters.
    /// </summary>
    internal ECDSAKeyPair(
      ECPublicKeyParameters pubkeyParam,
      PublicKeyAlgorithm publicKeyAlgorithm,
      BigInteger d)
    {
      publicKey = new ECDsaPublicKey(pubkeyParam, publicKeyAlgorithm);
      privateKey = d;
    }

    internal ECDSAKeyPair(
      X9ECParameters x9EC,
      DerObjectIdentifier namedCurveOID,
      ECPoint QSPoint,
      BigInteger d)
    {
      // The algorithm comes from the curve OID. Cofactor and seed are carried over so that the
      // domain parameters match the named curve exactly.
      var QSKeyAlgorithm = AlgorithmNames.NamedCurveOID2KeyAlgorithm(namedCurveOID);
      var domainParams = new ECDomainParameters(x9EC.Curve, x9EC.G, x9EC.N, x9EC.H, x9EC.GetSeed());
      var pubkeyParam = new ECPublicKeyParameters(QSPoint, domainParams);
      publicKey = new ECDsaPublicKey(pubkeyParam, QSKeyAlgorithm);
      privateKey = d;
    }

    /// <summary>
    /// Gets or sets the key algorithm. This must be an ECDSA algorithm.
    /// </summary>
    public override PublicKeyAlgorithm KeyAlgorithm
    {
      get
      {
        return publicKey.KeyAlgorithm;
      }

      set
      {
        // Only the three NIST ECDSA algorithms pass. Any other value throws and leaves the public
        // key unchanged.
        if (value != PublicKeyAlgorithm.ECDSAsha2Nistp256 &&
          value != PublicKeyAlgorithm.ECDSAsha2Nistp384 &&
          value != PublicKeyAlgorithm.ECDSAsha2Nistp521)
        {
          throw new SSHException("KeyAlgorithm must be set to an ECDSA algorithm");
        }

        publicKey.KeyAlgorithm = value;
      }
    }

    /// <summary>
    /// Gets the key format
    /// </summary>
    public override PublicKeyAlgorithm KeyFormat
    {
      get
      {
        return publicKey.KeyFormat;
      }
    }

    /// <summary>
    /// Gets the public key
    /// </summary>
    public override PublicKey PublicKey
    {
      get
      {
        return publicKey;
      }
    }

    /// <summary>
    /// Exposes the bare scalar d. Callers must pair it with PublicKey's domain parameters to use
    /// it.
    /// </summary>
    internal BigInteger GetPrivateScalar()
    {
      return privateKey;
    }

    /// <summary>
    /// Creates a new ECDSA key of the given bit length.
    /// </summary>
    /// <param name="bitLength">Must be <see cref="Nistp256"/>,
    /// <see cref="Nistp384"/> or <see cref="Nistp521"/>.</param>
    public static ECDSAKeyPair GenerateNew(int bitLength)
    {
      // The algorithm is resolved before the curve. An unsupported length therefore throws here,
      // before any key is generated.
      PublicKeyAlgorithm publicKeyAlgorithm = BitLengthToKeyAlgorithm(bitLength);
      var x9EC = GetCurveForBitLength(bitLength);
      var domainParams = new ECDomainParameters(x9EC.Curve, x9EC.G, x9EC.N, x9EC.H, x9EC.GetSeed());
      // The cast relies on the "ECDH" generator being an ECKeyPairGenerator. EC key generation is
      // the same for ECDH and ECDSA.
      var kpgen = (ECKeyPairGenerator)GeneratorUtilities.GetKeyPairGenerator("ECDH");
      kpgen.Init(new ECKeyGenerationParameters(domainParams, new SecureRandom()));
      var keyPair = kpgen.GenerateKeyPair();
      var pubParam = (ECPublicKeyParameters)keyPair.Public;
      var privParam = (ECPrivateKeyParameters)keyPair.Private;
      return new ECDSAKeyPair(pubParam, publicKeyAlgorithm, privParam.D);
    }

    private static X9ECParameters GetCurveForBitLength(int bitLength)
    {
      if (bitLength == Nistp256)
      {
        // The third size is 521 bits (P-521), not 512.
        return NistNamedCurves.GetByName("P-256");
      }

      if (bitLength == Nistp384)
      {
        return NistNamedCurves.GetByName("P-384");
      }

      if (bitLength == Nistp521)
      {
        return NistNamedCurves.GetByName("P-521");
      }

      throw new SSHException("Could not find curve for bit length " + bitLength);
    }

    private static PublicKeyAlgorithm BitLengthToKeyAlgorithm(int bitLength)
    {
      if (bitLength == Nistp256)
      {
        return PublicKeyAlgorithm.ECDSAsha2Nistp256;
      }

      if (bitLength == Nistp384)
      {
        return PublicKeyAlgorithm.ECDSAsha2Nistp384;
      }

      if (bitLength == Nistp521)
      {
        return PublicKeyAlgorithm.ECDSAsha2Nistp521;
      }

      throw new SSHException("Could not find algorithm for bit length " + bitLength);
    }

    /// <summary>
    /// Signs the given data with an ECDSA signature.
    /// </summary>
    /// <param name="data">The data to be signed.</param>
    /// <returns>The digital signature as a byte array</returns>
    public byte[] Sign(byte[] data)
    {
      // use the appropriate signer algorithm: SHA256withECDSA, etc
      var signer = SignerUtilities.GetSigner(
        KeyAlgorithm == PublicKeyAlgorithm.ECDSAsha2Nistp521 ? "SHA512withECDSA" :
        KeyAlgorithm == PublicKeyAlgorithm.ECDSAsha2Nistp384 ? "SHA384withECDSA" : "SHA256withECDSA");

      // convert the private key to a ECPrivateKeyParameters object
      var privDSAParam = new ECPrivateKeyParameters(privateKey, publicKey.getParameters().Parameters);

      // init, update and generate the signature
      signer.Init(true, privDSAParam);
      // A null data array throws here.
      signer.BlockUpdate(data, 0, data.Length);
      // The signer returns a DER SEQUENCE of two INTEGERs, r then s.
      var sig = Asn1Sequence.GetInstance(signer.GenerateSignature());

      // get the raw integers from the DER encoded signature
      byte[] IPart = ((DerInteger)sig[0]).Value.ToByteArray();
      // ToByteArray gives signed big-endian bytes, with a leading zero when the top bit is set.
      // This matches the SSH mpint form, so no padding is added.
      byte[] SPart = ((DerInteger)sig[1]).Value.ToByteArray();

      // build the SSH signature from the raw integers
      var plainSshSig = new Ssh2PacketWriter();

      // r must be written before s; the verifier reads them in that order.
      plainSshSig.WriteByteString(IPart);
      plainSshSig.WriteByteString(SPart);

      // Only the r/s blob is returned. The algorithm name is not prepended.
      return plainSshSig.ToByteArray();
    }

    /// <summary>
    /// Verifies the given ECDSA signature
    /// </summary>
    /// <param name="data">Data.</param>
    /// <param name="expecteddata">Expecteddata.</param>
    public void Verify(byte[] data, byte[] expecteddata)
    {
      // Verification uses only the public key.
      publicKey.Verify(data, expecteddata);
    }
  }
}
