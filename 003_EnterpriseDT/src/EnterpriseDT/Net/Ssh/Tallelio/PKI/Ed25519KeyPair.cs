using EnterpriseDT.BouncyCastle.Crypto;
using EnterpriseDT.BouncyCastle.Crypto.Generators;
using EnterpriseDT.BouncyCastle.Crypto.Parameters;
using EnterpriseDT.BouncyCastle.Crypto.Signers;
using EnterpriseDT.BouncyCastle.Security;
using EnterpriseDT.BouncyCastle.Utilities;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace EnterpriseDT.Net.Ssh.Tallelio.PKI
{
  /// <summary>
  /// Represents an Ed25519 public/private key pair
  /// </summary>
  public class Ed25519KeyPair : KeyPair, global::Ssh.Signatures.ISigner, global::Crypto.Verifiers.IVerifier
  {
    private readonly Ed25519PublicKey publicKey;
    /// <summary>
    /// Kept as Bouncy Castle parameters so that Sign and GetEncodedPrivateKey can use them
    /// directly.
    /// </summary>
    private readonly Ed25519PrivateKeyParameters privateKey;

    internal Ed25519KeyPair(
      Ed25519PublicKeyParameters publicKeyParam,
      Ed25519PrivateKeyParameters privateKeyParam)
    {
      publicKey = new Ed25519PublicKey(publicKeyParam);
      privateKey = privateKeyParam;
    }

    /// <summary>
    /// Returns the raw private key bytes with no encryption or framing.
    /// </summary>
    internal byte[] GetEncodedPrivateKey()
    {
      return privateKey.GetEncoded();
    }

    /// <summary>
    /// Gets or sets the key algorithm. This must be an Ed25519 algorithm.
    /// </summary>
    public override PublicKeyAlgorithm KeyAlgorithm
    {
      get
      {
        return PublicKeyAlgorithm.Ed25519;
      }

      set
      {
        // The algorithm is fixed. Setting Ed25519 does nothing, and any other value throws.
        if (value != PublicKeyAlgorithm.Ed25519)
        {
          throw new SSHException("KeyAlgorithm must be set to Ed25519");
        }
      }
    }

    /// <summary>
    /// Gets the key format
    /// </summary>
    public override PublicKeyAlgorithm KeyFormat
    {
      get
      {
        return PublicKeyAlgorithm.Ed25519;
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
    /// Creates a new Ed25519 key
    /// </summary>
    public static Ed25519KeyPair GenerateNew()
    {
      var random = new SecureRandom();
      var parameters = new Ed25519KeyGenerationParameters(random);
      var ed25519Generator = new Ed25519KeyPairGenerator();
      ed25519Generator.Init(parameters);
      var keyPair = ed25519Generator.GenerateKeyPair();
      var pubParam = (Ed25519PublicKeyParameters)keyPair.Public;
      var privParam = (Ed25519PrivateKeyParameters)keyPair.Private;
      return new Ed25519KeyPair(pubParam, privParam);
    }

    /// <summary>
    /// Signs the given data with an Ed25519 signature.
    /// </summary>
    /// <param name="data">The data to be signed.</param>
    /// <returns>The digital signature as a byte array</returns>
    public byte[] Sign(byte[] data)
    {
      // init, update and generate the signature
      var signer = new Ed25519Signer();
      // A new signer is made for each call, so no state carries over between signatures. Ed25519
      // signs the message itself rather than a separate hash.
      signer.Init(true, privateKey);
      // A null data array throws here.
      signer.BlockUpdate(data, 0, data.Length);
      // The raw signature is returned without any SSH name or length framing.
      return signer.GenerateSignature();
    }

    /// <summary>
    /// Verifies the given Ed25519 signature
    /// </summary>
    /// <param name="data">Data.</param>
    /// <param name="expecteddata">Expecteddata.</param>
    public void Verify(byte[] data, byte[] expecteddata)
    {
      publicKey.Verify(data, expecteddata);
    }
  }
}
