using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Security.Cryptography;

using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SshPackets;
using Ssh.Writers;

namespace EnterpriseDT.Net.Ssh.Tallelio.PKI
{
  /// <summary>
  /// Base class for public keys
  /// </summary>
  public abstract class PublicKey
  {
    /// <summary>
    /// Cached after the first GetFingerprint call.
    /// </summary>
    private string fingerprint;

    internal abstract void WriteKeyBody(IBigIntegerWriter writer);

    internal abstract PublicKeyAlgorithm KeyAlgorithm { get; set; }

    internal abstract PublicKeyAlgorithm KeyFormat { get; }

    internal abstract int Length { get; }

    /// <summary>
    /// Gets the 'display' key fingerprint
    /// </summary>
    public string GetDisplayFingerprint()
    {
      string keyFormat = AlgorithmNames.AlgorithmName(KeyFormat);
      string keyLength = Length.ToString();

      StringBuilder display = new StringBuilder();

      display.Append(keyFormat).Append(" ").Append(keyLength).Append(" ").Append(GetFingerprint());

      return display.ToString();
    }

    /// <summary>
    /// Gets the standard key fingerprint
    /// </summary>
    public string GetFingerprint()
    {
      // Not synchronised. Concurrent first calls may each compute it, but they get the same
      // string.
      if (fingerprint == null)
      {
        StringBuilder rfc4716Fingerprint = new StringBuilder();
        // Uses KeyFormat, not KeyAlgorithm, so the fingerprint depends on the key's format name.
        String keyFormat = AlgorithmNames.AlgorithmName(KeyFormat);

        // The blob is the format name string followed by the key body, the same bytes as the
        // base64 export body.
        Ssh2PacketWriter keyBlob = new Ssh2PacketWriter();
        keyBlob.WriteString(keyFormat);
        WriteKeyBody(keyBlob);

        byte[] serialisedPK = keyBlob.ToByteArray();

        // calculate MD5 on the serialised public key
        // and return the fingerprint formatted RFC4716
        MD5 md5 = new MD5CryptoServiceProvider();
        // MD5 gives 16 bytes, which become 16 hex pairs joined by 15 colons: 47 characters such as
        // "0a:1b:…:ff".
        byte[] digest = md5.ComputeHash(serialisedPK);
        for (int i = 0; i < digest.Length; i++)
        {
          rfc4716Fingerprint.Append(digest[i].ToString("X2"));

          if ((i + 1) < digest.Length)
          {
            rfc4716Fingerprint.Append(":");
          }
        }

        // Lower-cased after formatting because "X2" emits upper-case hex.
        fingerprint = rfc4716Fingerprint.ToString().ToLower();
      }

      return fingerprint;
    }

    /// <summary>
    /// Writes the key in SECSH format
    /// </summary>
    public void WriteSECSH(Stream dest, String comment)
    {
      // ASCII encoding turns non-ASCII comment characters into '?'.
      StreamWriter sw = new StreamWriter(dest, Encoding.ASCII);
      sw.WriteLine("---- BEGIN SSH2 PUBLIC KEY ----");
      // A null comment drops the Comment line. An empty string still writes "Comment: ".
      if (comment != null)
      {
        KeyTextWriter.DumpPEM(sw, "Comment: " + comment, true);
      }

      KeyTextWriter.DumpPEM(sw, FormatBase64EncodedPublicKeyBody(), false);

      sw.WriteLine("---- END SSH2 PUBLIC KEY ----");
      // Closing the writer also closes dest.
      sw.Close();
    }

    /// <summary>
    /// Converts key to byte array in SECSSH format
    /// </summary>
    public byte[] ToByteArraySECSH(String comment)
    {
      using (MemoryStream buffer = new MemoryStream())
      {
        // MemoryStream.ToArray still works after WriteSECSH has closed the stream.
        WriteSECSH(buffer, comment);
        return buffer.ToArray();
      }
    }

    /// <summary>
    /// Converts SECSH key to String
    /// </summary>
    public String ToStringSECSH(String comment)
    {
      // The bytes are ASCII, so decoding them as UTF-8 gives the same text.
      return Encoding.UTF8.GetString(ToByteArraySECSH(comment));
    }

    /// <summary>
    /// Writes key in OpenSSH format
    /// </summary>
    public void WriteOpenSSH(Stream dest, String comment)
    {
      WriteOpenSSH(dest, comment, true);
    }

    /// <summary>
    /// Writes key in OpenSSH format
    /// </summary>
    public void WriteOpenSSH(Stream dest, String comment, bool closeStream)
    {
      StreamWriter sw = new StreamWriter(dest, Encoding.ASCII);
      // The prefix uses KeyAlgorithm, while the base64 body is named by KeyFormat.
      sw.Write(AlgorithmNames.AlgorithmName(KeyAlgorithm));
      sw.Write(' ');
      sw.Write(FormatBase64EncodedPublicKeyBody());
      sw.Write(' ');
      // A null comment leaves the line ending in a trailing space.
      sw.WriteLine(comment);
      // The flush is needed so the bytes reach dest even when the stream is left open.
      sw.Flush();
      if (closeStream)
      {
        sw.Close();
      }
    }

    /// <summary>
    /// Converts ope SSH key to String
    /// </summary>
    public String ToStringOpenSSH(String comment)
    {
      return Encoding.UTF8.GetString(ToByteArrayOpenSSH(comment));
    }

    /// <summary>
    /// Converts key to byte array in OpenSSH format
    /// </summary>
    public byte[] ToByteArrayOpenSSH(String comment)
    {
      using (MemoryStream buffer = new MemoryStream())
      {
        // This overload closes buffer; ToArray still works on a closed MemoryStream.
        WriteOpenSSH(buffer, comment);
        return buffer.ToArray();
      }
    }

    /// <summary>
    /// Formats the base64 encoded public key body
    /// </summary>
    public String FormatBase64EncodedPublicKeyBody()
    {
      Ssh2PacketWriter bout = new Ssh2PacketWriter();
      bout.WriteString(AlgorithmNames.AlgorithmName(KeyFormat));
      WriteKeyBody(bout);
      return Encoding.ASCII.GetString(Base64Helper.encode(bout.ToByteArray()));
    }
  }
}
