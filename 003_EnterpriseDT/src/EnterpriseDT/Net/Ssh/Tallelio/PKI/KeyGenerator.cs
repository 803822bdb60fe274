using System.Linq;
using System.IO;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace EnterpriseDT.Net.Ssh.Tallelio.PKI
{
  /// <summary>
  /// Generates instances of SSH2 private keys.
  /// </summary>
  public class KeyGenerator
  {
    /// <summary>
    /// Generates SSH2 RSA Key
    /// </summary>
    /// <param name="password">Password to encrypt file.  If empty, not encrypted</param>
    /// <returns>Private key</returns>
    public static byte[] GenerateRSAKey(string password)
    {
      // The key size is RSAKeyPair.defaultLength; callers cannot choose it.
      var sshkey = new PuttyKeyFileWriter(RSAKeyPair.GenerateNew(RSAKeyPair.defaultLength));
      MemoryStream dest = new MemoryStream();

      // The comment is always empty. An empty password saves the file unencrypted.
      sshkey.Save(dest, "", password);
      return dest.ToArray();
    }

    /// <summary>
    /// Generates DSA key.
    /// </summary>
    /// <param name="password">Password to encrypt file.  If empty, not encrypted</param>
    /// <returns>Private key</returns>
    public static byte[] GenerateDSAKey(string password)
    {
      var sshkey = new PuttyKeyFileWriter(DSAKeyPair.GenerateNew());
      MemoryStream dest = new MemoryStream();

      sshkey.Save(dest, "", password);
      return dest.ToArray();
    }

    /// <summary>
    /// Generates new ECDSA key
    /// </summary>
    /// <param name="password">Password to encrypt file. If empty, not encrypted</param>
    /// <param name="bitLength">256, 384 or 521</param>
    /// <returns>Private key</returns>
    public static byte[] GenerateECDSAKey(string password, int bitLength)
    {
      var sshkey = new PuttyKeyFileWriter(ECDSAKeyPair.GenerateNew(bitLength));
      MemoryStream dest = new MemoryStream();

      // ECDSA keys go through SaveECDSA rather than Save.
      sshkey.SaveECDSA(dest, "", password);
      return dest.ToArray();
    }
  }
}
