/*
 * Wraps an ISigner as an IBlockResult. Collect asks the signer for its signature, and the buffer
 * overload copies that signature into destination at offset and returns its length.
 */
using EnterpriseDT.Util.Debug;
using EnterpriseDT.BouncyCastle.Crypto;

namespace Signing{
  internal class SignatureResult : IBlockResult{
    private readonly ISigner signer;
    internal SignatureResult(ISigner signer){
    this.signer = signer;
  }
  public byte[] Collect(){
    return signer.GenerateSignature();
  }public int Collect(byte[] destination, int offset){
    byte[] result = Collect();
    System.Array.Copy(result, 0, destination, offset, result.Length);
    return result.Length;
    }}}
