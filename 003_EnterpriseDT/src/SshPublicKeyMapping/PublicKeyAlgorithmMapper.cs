/*
 * Converts between an array of SSHC public key algorithms and an SSHPublicKeyAlgorithm flags
 * value. Combining ORs one flag per matching entry, so order and duplicates are lost. Splitting
 * lists the set flags in a fixed order: the ECDSA curves, then DSA, then RSA. The one exception is
 * the exact value AllPreferRSA, which moves RSA to the front.
 */
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh;

namespace SshPublicKeyMapping
{
	/// <summary>
	/// Converts public key algorithms to their actuals.
	/// </summary>
	internal sealed class PublicKeyAlgorithmMapper
	{
		internal static SSHPublicKeyAlgorithm CombinePublicKeyAlgorithms(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[] types)
		{
			// 0 means no algorithms, and an empty array returns it unchanged.
			SSHPublicKeyAlgorithm val = 0;

			for (int i=0;i<types.Length;i++) {
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.DSA) {
					val |= SSHPublicKeyAlgorithm.DSA;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.RSA) {
					val |= SSHPublicKeyAlgorithm.RSA;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.ECDSAsha2Nistp256) {
					val |= SSHPublicKeyAlgorithm.ECDSAsha2Nistp256;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.ECDSAsha2Nistp384) {
					val |= SSHPublicKeyAlgorithm.ECDSAsha2Nistp384;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.ECDSAsha2Nistp521) {
					val |= SSHPublicKeyAlgorithm.ECDSAsha2Nistp521;
				}
			}

			return val;
		}

		internal static EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[] SplitPublicKeyAlgorithms(SSHPublicKeyAlgorithm types)
		{
			System.Collections.ArrayList al = new System.Collections.ArrayList();

			bool preferRSA = false;
			// Only an exact match with AllPreferRSA takes this path. The preferRSA flag then stops
			// the final RSA test from adding RSA a second time, so the result starts with RSA
			// followed by whichever other flags the value holds.
			if (types == SSHPublicKeyAlgorithm.AllPreferRSA) {
				preferRSA = true;
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.RSA);
			}
			if ((types & SSHPublicKeyAlgorithm.ECDSAsha2Nistp256) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.ECDSAsha2Nistp256);
			}
			if ((types & SSHPublicKeyAlgorithm.ECDSAsha2Nistp384) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.ECDSAsha2Nistp384);
			}
			if ((types & SSHPublicKeyAlgorithm.ECDSAsha2Nistp521) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.ECDSAsha2Nistp521);
			}
			if ((types & SSHPublicKeyAlgorithm.DSA) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.DSA);
			}
			if (((types & SSHPublicKeyAlgorithm.RSA) != 0)&&(!preferRSA)) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.RSA);
			}

			return (EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm[]) al.ToArray(typeof(EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm));
		}
	}
}
