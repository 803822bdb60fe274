/*
 * Converts between an array of PublicKeyAlgorithm values and an SSHPublicKeyAlgorithm flag set;
 * only DSA and RSA are mapped, in either direction.
 */
using System.Collections;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Util.Debug;
namespace SshKeyAlgorithms {
using EnterpriseDT.Net.Ssh;
internal class SshKeyAlgorithmConverter {
internal static SSHPublicKeyAlgorithm ToSshPublicKeyAlgorithm(PublicKeyAlgorithm[] algorithms) {
// Starts at 0, so an empty array gives no flags, and duplicate entries OR in harmlessly.
SSHPublicKeyAlgorithm result = 0;
for (int i=0; i<algorithms.Length; i++) {
if (algorithms[i] == PublicKeyAlgorithm.DSA) result |= SSHPublicKeyAlgorithm.DSA;
if (algorithms[i] == PublicKeyAlgorithm.RSA) result |= SSHPublicKeyAlgorithm.RSA;
}
return result;
}
internal static PublicKeyAlgorithm[] ToTallelioAlgorithms(SSHPublicKeyAlgorithm algorithms) {
ArrayList result = new ArrayList();
if ((algorithms & SSHPublicKeyAlgorithm.DSA) != 0)
result.Add(PublicKeyAlgorithm.DSA);
if ((algorithms & SSHPublicKeyAlgorithm.RSA) != 0)
result.Add(PublicKeyAlgorithm.RSA);
// The order is fixed: DSA|RSA gives [DSA, RSA], and no flags gives an empty array.
return (PublicKeyAlgorithm[])result.ToArray(typeof (PublicKeyAlgorithm));
}
}
}
